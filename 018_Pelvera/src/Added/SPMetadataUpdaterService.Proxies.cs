// Client proxies of the program's own server service SPMetadataUpdaterService (parts 036: 2007, 037: 2010), in the form
// wsdl.exe generates: SoapHttpClientProtocol, the SOAP headers as public fields, one method per operation that the
// client SOM.SPMetadataRemoteUpdater (and 023's TermSetEnumerator) calls (a 2013 server answers the same operations at its own address). The proxies
// are not in the first commit; their data types are (Added/XPlicaListManagement12.cs, Reference14/15.cs).
using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml;
using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.XPlicaListManagement12
{
    [XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    [XmlRoot(Namespace = "http://schemas.microsoft.com/sharepoint/soap/", IsNullable = false)]
    public class SPServiceHeader : SoapHeader
    {
        public string ServiceTicket;
        public string ServiceParity;
        public string ServiceVersion;
    }

    [XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    [XmlRoot(Namespace = "http://schemas.microsoft.com/sharepoint/soap/", IsNullable = false)]
    public class SPMetadataFetcherHeader : SoapHeader
    {
        public string ServiceTicket;
        public string FetchRequestParity;
    }

    [XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    [XmlRoot(Namespace = "http://schemas.microsoft.com/sharepoint/soap/", IsNullable = false)]
    public class SPMetadataUpdaterHeader : SoapHeader
    {
        public string ServiceTicket;
        public string RequestToken;
        public string RequestParity;
    }

    [Serializable]
    [XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class AlertDetail
    {
        [XmlAttribute] public string Title;
        [XmlAttribute] public string UserName;
        [XmlAttribute] public string ListName;
        [XmlAttribute] public int ItemID;
        [XmlAttribute] public string MatchID;
        [XmlAttribute] public string AlertTemplate;
        [XmlAttribute] public string AlertTime;
        [XmlAttribute] public string DynamicRecipients;
        [XmlAttribute] public int AlertFrequency;
        [XmlAttribute] public int AlertType;
        [XmlAttribute] public int AlertStatus;
        [XmlAttribute] public int EventType;
        [XmlAttribute] public int DeliveryChannel;
        [XmlAttribute] public bool AlwaysNotify;
        [XmlAttribute] public string Filter;
        [XmlAttribute] public ConflictType Conflict = ConflictType.Skip;
    }

    /// <summary>Proxy of the 2007 edition of the service (part 036).</summary>
    [WebServiceBinding(Name = "SPMetadataUpdaterServiceSoap", Namespace = Ns)]
    public class SPMetadataUpdaterService : SoapHttpClientProtocol
    {
        internal const string Ns = "http://schemas.microsoft.com/sharepoint/soap/";
        public SPServiceHeader SPServiceHeaderValue;
        public SPMetadataUpdaterHeader SPMetadataUpdaterHeaderValue;
        public SPMetadataFetcherHeader SPMetadataFetcherHeaderValue;

        [SoapHeader("SPServiceHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod(Ns + "Verify", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool Verify() { return (bool)Invoke("Verify", new object[0])[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "UpdateSystemMetadata", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public void UpdateSystemMetadata(string itemUrl, SPMetadataUpdateDetails details) { Invoke("UpdateSystemMetadata", new object[] { itemUrl, details }); }

        // Creates site columns from their schemas on the service's site; answers the errors of the columns that failed.
        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "CreateSiteColumn", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] CreateSiteColumn(ColumnDetails[] fieldDetails) { return (string[])Invoke("CreateSiteColumn", new object[] { fieldDetails })[0]; }

        // Creates content types on the service's web (TaskRunnerCore.CreateContentTypes, through SPMetadataRemoteUpdater.ContentTypes.cs).
        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "CreateContentTypes", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] CreateContentTypes(ContentTypeDetails[] details) { return (string[])Invoke("CreateContentTypes", new object[] { details })[0]; }

        // Whether the list at that URL has its own permissions (TaskRunnerCore.MigratePermissions, through SPMetadataRemoteUpdater.Runner.cs).
        [SoapHeader("SPServiceHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod(Ns + "HasUniqueRoleAssignments", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool HasUniqueRoleAssignments(string listUrl) { return (bool)Invoke("HasUniqueRoleAssignments", new object[] { listUrl })[0]; }

        // The finder filters of a business data column's entity (the service's GetBdcFilters; 022's BDC record picker,
        // through 023's BdcRecordEnumerator).
        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "GetBdcFilters", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] GetBdcFilters(string url, Guid listGuid, string fieldName) { return (string[])Invoke("GetBdcFilters", new object[] { url, listGuid, fieldName })[0]; }

        // An external-data record by its encoded identifier (TaskRunnerCore.BusinessDataValues).
        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "GetLobRecordByID", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public LobSystemDetails GetLobRecordByID(string url, Guid listGuid, string fieldName, string encodedIdentifier) { return (LobSystemDetails)Invoke("GetLobRecordByID", new object[] { url, listGuid, fieldName, encodedIdentifier })[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "UpdateListItemSystemMetadata", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public void UpdateListItemSystemMetadata(string itemUrl, SPMetadataUpdateDetails details) { Invoke("UpdateListItemSystemMetadata", new object[] { itemUrl, details }); }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "UpdateListItem", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public void UpdateListItem(string itemUrl, bool doesVersionSupressRequired, XmlElement updateXml) { Invoke("UpdateListItem", new object[] { itemUrl, doesVersionSupressRequired, updateXml }); }

        [SoapDocumentMethod(Ns + "OverwriteCheckIn", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool OverwriteCheckIn(string itemUrl, string comments) { return (bool)Invoke("OverwriteCheckIn", new object[] { itemUrl, comments })[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "AddAttachment", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public void AddAttachment(string itemUrl, string fileName, [XmlElement(DataType = "base64Binary")] byte[] content) { Invoke("AddAttachment", new object[] { itemUrl, fileName, content }); }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "GetADsPath", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetADsPath(string accountName) { return (string)Invoke("GetADsPath", new object[] { accountName })[0]; }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "GetGlobalAudiences", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public SPGlobalAudience[] GetGlobalAudiences() { return (SPGlobalAudience[])Invoke("GetGlobalAudiences", new object[0])[0]; }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "GetEncodedPropertyID", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetEncodedPropertyID(string propertyID) { return (string)Invoke("GetEncodedPropertyID", new object[] { propertyID })[0]; }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "GetAlerts", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public AlertDetail[] GetAlerts(out string errorMessage) { object[] r = Invoke("GetAlerts", new object[0]); errorMessage = (string)r[1]; return (AlertDetail[])r[0]; }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "GetContentTypeWorkflows", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public WorkflowDetails[] GetContentTypeWorkflows(out string errors) { object[] r = Invoke("GetContentTypeWorkflows", new object[0]); errors = (string)r[1]; return (WorkflowDetails[])r[0]; }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "GetListWorkflows", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public WorkflowDetails[] GetListWorkflows(string[] lists, out string errorMessage) { object[] r = Invoke("GetListWorkflows", new object[] { lists }); errorMessage = (string)r[1]; return (WorkflowDetails[])r[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "CreateAlerts", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] CreateAlerts(AlertDetail[] details, out string logMessage, out string[] status) { object[] r = Invoke("CreateAlerts", new object[] { details }); logMessage = (string)r[1]; status = (string[])r[2]; return (string[])r[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "AssociateWorkflows", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] AssociateWorkflows(WorkflowDetails[] details, out string logMessage) { object[] r = Invoke("AssociateWorkflows", new object[] { details }); logMessage = (string)r[1]; return (string[])r[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "PauseWorkflows", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] PauseWorkflows(string listName, out string errorMessage) { object[] r = Invoke("PauseWorkflows", new object[] { listName }); errorMessage = (string)r[1]; return (string[])r[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "ResumeWorkflows", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string ResumeWorkflows(string[] pausedWorkflows, string listName) { return (string)Invoke("ResumeWorkflows", new object[] { pausedWorkflows, listName })[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "ActivateSiteCollectionFeature", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string ActivateSiteCollectionFeature(string guid) { return (string)Invoke("ActivateSiteCollectionFeature", new object[] { guid })[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "ActivateSiteFeature", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string ActivateSiteFeature(string guid) { return (string)Invoke("ActivateSiteFeature", new object[] { guid })[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "AssociateContentTypes", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] AssociateContentTypes(string[] contentTypeNames, string listName) { return (string[])Invoke("AssociateContentTypes", new object[] { contentTypeNames, listName })[0]; }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "GetAssociatedPermissionForItem", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RoleAssignment[] GetAssociatedPermissionForItem(string itemUrl, ref bool hasUniqueRoleAssignment, ref int index, ref bool hasCompleted)
        {
            object[] r = Invoke("GetAssociatedPermissionForItem", new object[] { itemUrl, hasUniqueRoleAssignment, index, hasCompleted });
            hasUniqueRoleAssignment = (bool)r[1];
            index = (int)r[2];
            hasCompleted = (bool)r[3];
            return (RoleAssignment[])r[0];
        }

        // The list's role assignments in portions of 100 (036's GetAssociatedPermissionForList; the list by its URL).
        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "GetAssociatedPermissionForList", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RoleAssignment[] GetAssociatedPermissionForList(string listUrl, ref int index, ref bool hasCompleted)
        {
            object[] r = Invoke("GetAssociatedPermissionForList", new object[] { listUrl, index, hasCompleted });
            index = (int)r[1];
            hasCompleted = (bool)r[2];
            return (RoleAssignment[])r[0];
        }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "BreakRoleInheritanceOfList", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public void BreakRoleInheritanceOfList(string listUrl, int memberId, string userGroupExistance, string[] roles) { Invoke("BreakRoleInheritanceOfList", new object[] { listUrl, memberId, userGroupExistance, roles }); }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "BreakRoleInheritanceOfListItem", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public void BreakRoleInheritanceOfListItem(string itemUrl, int memberId, string userGroupExistance, string[] roles) { Invoke("BreakRoleInheritanceOfListItem", new object[] { itemUrl, memberId, userGroupExistance, roles }); }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "CanAssociateWorkflow", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool CanAssociateWorkflow(Guid templateId, out string logMessage, out string workflowTemplateName) { object[] r = Invoke("CanAssociateWorkflow", new object[] { templateId }); logMessage = (string)r[1]; workflowTemplateName = (string)r[2]; return (bool)r[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "GetHostName", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetHostName(out string errorMessage) { object[] r = Invoke("GetHostName", new object[0]); errorMessage = (string)r[1]; return (string)r[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "CreateList", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string CreateList(string listname, ListCreationDetails listDetails, out string errorMessage) { object[] r = Invoke("CreateList", new object[] { listname, listDetails }); errorMessage = (string)r[1]; return (string)r[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "CreateWeb", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string CreateWeb(string targetWebId, SiteCreationDetails details, out string errorMessage) { object[] r = Invoke("CreateWeb", new object[] { targetWebId, details }); errorMessage = (string)r[1]; return (string)r[0]; }
    }
}

namespace Pelvera.XPlica.Exporting.XPlicaListManagement14
{
    [XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    [XmlRoot(Namespace = "http://schemas.microsoft.com/sharepoint/soap/", IsNullable = false)]
    public class SPServiceHeader : SoapHeader
    {
        public string ServiceTicket;
        public string ServiceParity;
        public string ServiceVersion;
    }

    [XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    [XmlRoot(Namespace = "http://schemas.microsoft.com/sharepoint/soap/", IsNullable = false)]
    public class SPMetadataFetcherHeader : SoapHeader
    {
        public string ServiceTicket;
        public string FetchRequestParity;
    }

    [XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    [XmlRoot(Namespace = "http://schemas.microsoft.com/sharepoint/soap/", IsNullable = false)]
    public class SPMetadataUpdaterHeader : SoapHeader
    {
        public string ServiceTicket;
        public string RequestToken;
        public string RequestParity;
    }

    [Serializable]
    [XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class TermDetails
    {
        public string TermGUID;
        public string TermLabel;
        public string TermPath;
        public string TermWssID;
    }

    /// <summary>Proxy of the 2010 edition of the service (part 037): the operations the 2007 edition lacks.</summary>
    [WebServiceBinding(Name = "SPMetadataUpdaterServiceSoap", Namespace = Ns)]
    public class SPMetadataUpdaterService : SoapHttpClientProtocol
    {
        internal const string Ns = "http://schemas.microsoft.com/sharepoint/soap/";
        public SPServiceHeader SPServiceHeaderValue;
        public SPMetadataUpdaterHeader SPMetadataUpdaterHeaderValue;
        public SPMetadataFetcherHeader SPMetadataFetcherHeaderValue;

        [SoapHeader("SPServiceHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod(Ns + "Verify", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool Verify() { return (bool)Invoke("Verify", new object[0])[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "ReplaceWebPageLinks", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string ReplaceWebPageLinks(string sourceWebUrl, string fileUrl) { return (string)Invoke("ReplaceWebPageLinks", new object[] { sourceWebUrl, fileUrl })[0]; }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "GetTermsByLabel", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public TermDetails[] GetTermsByLabel(Guid listGuid, string fieldName, string termLabel, bool exactMatch, int resultCollectionSize) { return (TermDetails[])Invoke("GetTermsByLabel", new object[] { listGuid, fieldName, termLabel, exactMatch, resultCollectionSize })[0]; }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "GetWssIdOfTerm", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public int GetWssIdOfTerm(Guid sspId, Guid termSetId, Guid termId) { return (int)Invoke("GetWssIdOfTerm", new object[] { sspId, termSetId, termId })[0]; }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "AddTerms", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public TermDetails AddTerms(Guid listGuid, string fieldName, Guid parentID, string termsHierarchy) { return (TermDetails)Invoke("AddTerms", new object[] { listGuid, fieldName, parentID, termsHierarchy })[0]; }

        [SoapHeader("SPMetadataUpdaterHeaderValue")]
        [SoapDocumentMethod(Ns + "GetWebTemplate", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetWebTemplate(string url, out string errorMessage) { object[] r = Invoke("GetWebTemplate", new object[] { url }); errorMessage = (string)r[1]; return (string)r[0]; }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "GetDropOffLibraryUrl", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetDropOffLibraryUrl(string webURL) { return (string)Invoke("GetDropOffLibraryUrl", new object[] { webURL })[0]; }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "GetFinalRoutingDestinationFolderUrl", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetFinalRoutingDestinationFolderUrl(string webURL, string fileURL) { return (string)Invoke("GetFinalRoutingDestinationFolderUrl", new object[] { webURL, fileURL })[0]; }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "CreateDocumentSet", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool CreateDocumentSet(string parentFolderURL, string documentSetID, string documentSetName, bool defaultProvisioning) { return (bool)Invoke("CreateDocumentSet", new object[] { parentFolderURL, documentSetID, documentSetName, defaultProvisioning })[0]; }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "FindUrlsById", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] FindUrlsById(string siteURL, string documentID) { return (string[])Invoke("FindUrlsById", new object[] { siteURL, documentID })[0]; }

        [SoapHeader("SPMetadataFetcherHeaderValue")]
        [SoapDocumentMethod(Ns + "CaptureDocumentSetVersion", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public void CaptureDocumentSetVersion(Guid listID, string relativeFolderUrl, bool isMajor, string comments) { Invoke("CaptureDocumentSetVersion", new object[] { listID, relativeFolderUrl, isMajor, comments }); }
    }
}
