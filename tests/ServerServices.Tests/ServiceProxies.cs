// SOAP client proxies of the server services, in the form that wsdl.exe generates and that the engines' own proxies
// (XPlicaListManagement*, SPMetadataUpdaterService) take: SoapHttpClientProtocol, SOAP headers as public fields.
using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml;
using System.Xml.Serialization;

namespace ServerServices.Tests
{
    internal static class Soap
    {
        internal const string Ns = "http://schemas.microsoft.com/sharepoint/soap/";
    }

    [XmlType(Namespace = Soap.Ns)]
    [XmlRoot(Namespace = Soap.Ns, IsNullable = false)]
    public class SPServiceHeader : SoapHeader
    {
        public string ServiceTicket;
        public string ServiceParity;
        public string ServiceVersion;
    }

    [XmlType(Namespace = Soap.Ns)]
    [XmlRoot(Namespace = Soap.Ns, IsNullable = false)]
    public class SPMetadataUpdaterHeader : SoapHeader
    {
        public string ServiceTicket;
        public string RequestToken;
        public string RequestParity;
    }

    [Flags]
    [XmlType(Namespace = Soap.Ns)]
    public enum SPMetadataUpdateType { UpdateNone = 1, UpdateSystemDates = 2, UpdateSystemUsers = 4, PersistSystemUsers = 8, UpdateApprovalStatus = 16 }

    [Flags]
    [XmlType(Namespace = Soap.Ns)]
    public enum SPSystemDateUpdateType { UpdateCreated = 1, UpdateLastModified = 2, DiscussionLastUpdated = 4 }

    [Flags]
    [XmlType(Namespace = Soap.Ns)]
    public enum SPSystemUserUpdateType { UpdateCreatedBy = 1, UpdateLastModifiedBy = 2 }

    [XmlType(Namespace = Soap.Ns)]
    public enum SPContentApprovalStatusType { Approved, Denied, Pending, Draft, Scheduled }

    [XmlType(Namespace = Soap.Ns)]
    public enum SPSystemDateTimeKind { Unspecified, Utc, Local, ListItem }

    [XmlType(Namespace = Soap.Ns)]
    public class SPMetadataUpdateDetails
    {
        public SPMetadataUpdateType UpdateType;
        public SPSystemDateUpdateType SystemDateUpdateType;
        public SPSystemUserUpdateType SystemUserUpdateType;
        public SPContentApprovalStatusType ApprovalStatusType;
        [XmlAttribute] public DateTime Created;
        [XmlAttribute] public DateTime Modified;
        [XmlAttribute] public string CreatedBy;
        [XmlAttribute] public string ModifiedBy;
        [XmlAttribute] public DateTime DiscussionLastUpdated;
        [XmlAttribute] public string Comment;
        [XmlAttribute] public bool IsFolder;
        [XmlAttribute] public bool SuppressVersion;
        [XmlAttribute] public bool AllowUnsafeUpdates;
        [XmlAttribute] public bool IsFilePublishNeeded;
        [XmlAttribute] public SPSystemDateTimeKind CreatedKind = SPSystemDateTimeKind.Utc;
        [XmlAttribute] public SPSystemDateTimeKind ModifiedKind = SPSystemDateTimeKind.Utc;
        [XmlAttribute] public SPSystemDateTimeKind DiscussionLastUpdatedKind = SPSystemDateTimeKind.Utc;
    }

    [XmlType(Namespace = Soap.Ns)]
    public class TermDetails
    {
        public string TermGUID;
        public string TermLabel;
        public string TermPath;
        public string TermWssID;
    }

    [XmlType(Namespace = Soap.Ns)]
    public class ListCreationDetails
    {
        [XmlAttribute] public string Description;
        [XmlAttribute] public int TemplateID;
        [XmlAttribute] public bool QuickLaunch;
        [XmlAttribute] public string TemplateFeatureID;
        [XmlAttribute] public string ListUrl;
        [XmlAttribute] public bool EnableVersioning;
        [XmlAttribute] public bool RequireModeration;
        [XmlAttribute] public bool EnableContentTypes;
        [XmlAttribute] public bool EnableFolderCreation;
    }

    [XmlType(Namespace = Soap.Ns)]
    public class ColumnDetails
    {
        public XmlElement FieldSchema;
        public string DefaultView;
        public string ContentType;
    }

    [XmlType(Namespace = Soap.Ns)]
    public class ViewDetails
    {
        public string[] ViewFields;
        public string Title;
        public string ContentTypeID;
        public string ViewData;
        public string ViewQuery;
        public string ViewType;
        public uint RowLimit;
        public bool Paged;
        public bool DefaultView;
        public bool Scope;
        public bool PersonalView;
        public bool MobileView;
        public bool MobileDefaultView;
    }

    /// <summary>Proxy of the migrator's SharePoint 2007 service (036, Pelvera.XPlica.Services).</summary>
    [WebServiceBinding(Name = "SPMetadataUpdaterServiceSoap", Namespace = Soap.Ns)]
    public class XPlicaService : SoapHttpClientProtocol
    {
        public SPServiceHeader SPServiceHeaderValue;
        public SPMetadataUpdaterHeader SPMetadataUpdaterHeaderValue;

        [SoapHeader("SPServiceHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod(Soap.Ns + "Verify", RequestNamespace = Soap.Ns, ResponseNamespace = Soap.Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool Verify() { return (bool)Invoke("Verify", new object[0])[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Soap.Ns + "UpdateListItemSystemMetadata", RequestNamespace = Soap.Ns, ResponseNamespace = Soap.Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public void UpdateListItemSystemMetadata(string itemUrl, SPMetadataUpdateDetails details) { Invoke("UpdateListItemSystemMetadata", new object[] { itemUrl, details }); }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Soap.Ns + "UpdateSystemMetadata", RequestNamespace = Soap.Ns, ResponseNamespace = Soap.Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public void UpdateSystemMetadata(string itemUrl, SPMetadataUpdateDetails details) { Invoke("UpdateSystemMetadata", new object[] { itemUrl, details }); }

        [SoapDocumentMethod(Soap.Ns + "OverwriteCheckIn", RequestNamespace = Soap.Ns, ResponseNamespace = Soap.Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool OverwriteCheckIn(string itemUrl, string comments) { return (bool)Invoke("OverwriteCheckIn", new object[] { itemUrl, comments })[0]; }

    }

    /// <summary>Proxy of the migrator's SharePoint 2010 service (037, Pelvera.XPlica.Services14).</summary>
    [WebServiceBinding(Name = "SPMetadataUpdaterServiceSoap", Namespace = Soap.Ns)]
    public class XPlicaService14 : SoapHttpClientProtocol
    {
        public SPServiceHeader SPServiceHeaderValue;
        public SPMetadataUpdaterHeader SPMetadataUpdaterHeaderValue;

        [SoapHeader("SPServiceHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod(Soap.Ns + "Verify", RequestNamespace = Soap.Ns, ResponseNamespace = Soap.Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool Verify() { return (bool)Invoke("Verify", new object[0])[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Soap.Ns + "UpdateListItem", RequestNamespace = Soap.Ns, ResponseNamespace = Soap.Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public void UpdateListItem(string itemUrl, bool doesVersionSupressRequired, XmlElement updateXml) { Invoke("UpdateListItem", new object[] { itemUrl, doesVersionSupressRequired, updateXml }); }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Soap.Ns + "AddOrUpdateListItem", RequestNamespace = Soap.Ns, ResponseNamespace = Soap.Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string AddOrUpdateListItem(string listUrl, string folderUrl, string itemUrl, bool doesVersionSupressRequired, XmlElement updateXml, SPMetadataUpdateDetails details) { return (string)Invoke("AddOrUpdateListItem", new object[] { listUrl, folderUrl, itemUrl, doesVersionSupressRequired, updateXml, details })[0]; }

        [SoapDocumentMethod(Soap.Ns + "GetTermsByLabel", RequestNamespace = Soap.Ns, ResponseNamespace = Soap.Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public TermDetails[] GetTermsByLabel(Guid listGuid, string fieldName, string termLabel, bool exactMatch, int resultCollectionSize) { return (TermDetails[])Invoke("GetTermsByLabel", new object[] { listGuid, fieldName, termLabel, exactMatch, resultCollectionSize })[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Soap.Ns + "CreateList", RequestNamespace = Soap.Ns, ResponseNamespace = Soap.Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string CreateList(string listname, ListCreationDetails listDetails, out string errorMessage)
        {
            var r = Invoke("CreateList", new object[] { listname, listDetails });
            errorMessage = (string)r[1];
            return (string)r[0];
        }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Soap.Ns + "CreateListColumn", RequestNamespace = Soap.Ns, ResponseNamespace = Soap.Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] CreateListColumn(ColumnDetails[] fieldDetails, string listName) { return (string[])Invoke("CreateListColumn", new object[] { fieldDetails, listName })[0]; }

        [SoapDocumentMethod(Soap.Ns + "AddView", RequestNamespace = Soap.Ns, ResponseNamespace = Soap.Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string AddView(string listUrl, ViewDetails viewDetails) { return (string)Invoke("AddView", new object[] { listUrl, viewDetails })[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Soap.Ns + "AssociateContentTypes", RequestNamespace = Soap.Ns, ResponseNamespace = Soap.Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] AssociateContentTypes(string[] contentTypeNames, string listName) { return (string[])Invoke("AssociateContentTypes", new object[] { contentTypeNames, listName })[0]; }
    }
}
