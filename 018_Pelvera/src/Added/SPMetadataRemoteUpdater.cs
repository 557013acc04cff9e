// The client of the program's own server service (SPMetadataUpdaterService, parts 036/037) as the engines hold it
// (_x64updater): written from its callers in 018 (TaskRunnerCore), 010 and 023, after its older edition
// Encryption/SharePointListClient (same handshake: Verify with the service header, then every call with the updater
// header that carries the ticket Verify handed back). The service's address and the header values come from the
// string table App.Migration.Strings, as in the older edition.
using System;
using System.Collections.Generic;
using System.Web.Services.Protocols;
using Microsoft.SharePoint.Client;
using App.Migration;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using XPlicaListManagement12 = Pelvera.XPlica.Exporting.XPlicaListManagement12;
using XPlicaListManagement14 = Pelvera.XPlica.Exporting.XPlicaListManagement14;

namespace Pelvera.XPlica.Exporting.SOM
{
    public partial class SPMetadataRemoteUpdater : IDisposable
    {
        private SPMetadataUpdaterService _service;
        private XPlicaListManagement14.SPMetadataUpdaterService _service14;
        private readonly HttpRequestManager _requestManager;
        private readonly string _webUrl;
        private readonly string _webName;
        private readonly int _major;
        private readonly string _requestParity;
        private readonly string _fetchRequestParity;
        private string _ticket = string.Empty;
        private bool _verified;

        /// <param name="url">Url of the web the service is called under.</param>
        /// <param name="name">The name the caller knows the web by (kept only for the log).</param>
        /// <param name="requestManager">The connection whose credentials and sign-in cookies the calls take along.</param>
        /// <param name="version">The server's version: 12, 14 and 15 choose the service's edition; no version, no connection.</param>
        public SPMetadataRemoteUpdater(string url, string name, HttpRequestManager requestManager, SPVersion version)
            : this(url, name, requestManager, version != null ? version.Major : 0)
        {
        }

        /// <param name="family">The server's version family (2007: 12, 2010: 14, 2013: 15).</param>
        public SPMetadataRemoteUpdater(string url, string name, HttpRequestManager requestManager, SPVersionFamily family)
            : this(url, name, requestManager, family == SPVersionFamily.SharePoint2013 ? 15 : (family == SPVersionFamily.SharePoint2010 ? 14 : (family == SPVersionFamily.SharePoint2007 ? 12 : 0)))
        {
        }

        private SPMetadataRemoteUpdater(string url, string name, HttpRequestManager requestManager, int major)
        {
            _webUrl = (url ?? string.Empty).TrimEnd('/');
            _webName = name;
            _requestManager = requestManager;
            _major = major;
            _requestParity = Encryption.PasswordEncryption.Encrypt(Strings.ªг());
            // The fetch parity is sent as it stands (as in the older edition).
            _fetchRequestParity = Strings.ªд();
            if (_major >= 12)
            {
                Connect();
            }
        }

        private void Connect()
        {
            string path = _major >= 15 ? Strings.ªЦ() : (_major == 14 ? Strings.ªЩ() : Strings.ªЬ());
            string serviceVersion = _major >= 15 ? Strings.dzu() : (_major == 14 ? Strings.ªЪ() : Strings.ªЭ());
            try
            {
                _service = Prepare(new SPMetadataUpdaterService(), string.Concat(_webUrl, path));
                SPServiceHeader header = new SPServiceHeader();
                header.ServiceParity = Encryption.PasswordEncryption.Encrypt(Strings.ªв());
                header.ServiceVersion = serviceVersion;
                _service.SPServiceHeaderValue = header;
                // The ticket comes back in the header that Verify fills in.
                _verified = _service.Verify();
                _ticket = _service.SPServiceHeaderValue.ServiceTicket;
                if (_verified && _major >= 14)
                {
                    _service14 = Prepare(new XPlicaListManagement14.SPMetadataUpdaterService(), _service.Url);
                }
            }
            catch (SoapHeaderException soapHeaderException)
            {
                _verified = false;
                throw new ApplicationException(soapHeaderException.Message);
            }
            catch (Exception ex)
            {
                _verified = false;
                global::Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЮ(), _webName, ex.Message);
            }
        }

        private T Prepare<T>(T proxy, string url) where T : SoapHttpClientProtocol
        {
            proxy.Url = url;
            if (_requestManager != null)
            {
                proxy.Credentials = _requestManager.Credentials;
                _requestManager.AssociateCredentialConfiguration(proxy, _webUrl);
            }
            return proxy;
        }

        /// <summary>Sets the updater header with the ticket on the proxy and hands it back.</summary>
        private SPMetadataUpdaterService Updater()
        {
            SPMetadataUpdaterHeader header = new SPMetadataUpdaterHeader();
            header.ServiceTicket = _ticket;
            header.RequestToken = Strings.ªЉ();
            header.RequestParity = _requestParity;
            _service.SPMetadataUpdaterHeaderValue = header;
            return _service;
        }

        /// <summary>Sets the fetcher header (ticket and fetch parity) on the proxy: the reading and permission calls.</summary>
        private SPMetadataUpdaterService Fetcher()
        {
            SPMetadataFetcherHeader header = new SPMetadataFetcherHeader();
            header.ServiceTicket = _ticket;
            header.FetchRequestParity = _fetchRequestParity;
            _service.SPMetadataFetcherHeaderValue = header;
            return _service;
        }

        private XPlicaListManagement14.SPMetadataUpdaterService Fetcher14()
        {
            XPlicaListManagement14.SPMetadataFetcherHeader header = new XPlicaListManagement14.SPMetadataFetcherHeader();
            header.ServiceTicket = _ticket;
            header.FetchRequestParity = _fetchRequestParity;
            Service14().SPMetadataFetcherHeaderValue = header;
            return _service14;
        }

        /// <summary>The 2010 edition's proxy; the operations it adds are not on a 2007 server.</summary>
        private XPlicaListManagement14.SPMetadataUpdaterService Service14()
        {
            if (_service14 == null)
            {
                throw new NotSupportedException(_webUrl);
            }
            return _service14;
        }

        private XPlicaListManagement14.SPMetadataUpdaterService Updater14()
        {
            Service14();
            XPlicaListManagement14.SPMetadataUpdaterHeader header = new XPlicaListManagement14.SPMetadataUpdaterHeader();
            header.ServiceTicket = _ticket;
            header.RequestToken = Strings.ªЉ();
            header.RequestParity = _requestParity;
            _service14.SPMetadataUpdaterHeaderValue = header;
            return _service14;
        }

        /// <summary>The service answered Verify: system dates, users and approval can be written through it.</summary>
        public bool CanUpdateSystemMetadata
        {
            get { return _verified; }
        }

        /// <summary>
        /// Without the service, a 2013 or later server connected through the client object model still takes the
        /// system values through it (UpdateSystemMetadata then writes them by CSOM).
        /// </summary>
        public bool CanUpdateSystemMetadataByCsom
        {
            get { return !_verified && _major >= 15 && _requestManager != null && _requestManager.UseCsomApi; }
        }

        public void UpdateSystemMetadata(string itemUrl, SPMetadataUpdateDetails details)
        {
            if (!_verified && CanUpdateSystemMetadataByCsom)
            {
                UpdateSystemMetadataByCsom(itemUrl, details);
                return;
            }
            Updater().UpdateSystemMetadata(itemUrl, details);
        }

        public void UpdateSystemMetadataForFolder(string folderUrl, SPMetadataUpdateDetails details)
        {
            details.IsFolder = true;
            UpdateSystemMetadata(folderUrl, details);
        }

        /// <summary>
        /// Writes the system values of a file's or folder's item through the client object model: the dates, the
        /// users and the approval status that the details select, without a new version.
        /// </summary>
        private void UpdateSystemMetadataByCsom(string itemUrl, SPMetadataUpdateDetails details)
        {
            ClientContext context = _requestManager.CreateClientContext(_webUrl);
            ListItem item = details.IsFolder
                ? context.Web.GetFolderByServerRelativeUrl(itemUrl).ListItemAllFields
                : context.Web.GetFileByServerRelativeUrl(itemUrl).ListItemAllFields;
            if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) != 0)
            {
                if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) != 0)
                {
                    item["Created"] = WithKind(details.Created, details.CreatedKind);
                }
                if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) != 0)
                {
                    item["Modified"] = WithKind(details.Modified, details.ModifiedKind);
                }
            }
            if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) != 0)
            {
                if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) != 0)
                {
                    item["Author"] = FieldUserValue.FromUser(details.CreatedBy);
                }
                if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) != 0)
                {
                    item["Editor"] = FieldUserValue.FromUser(details.ModifiedBy);
                }
            }
            if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) != 0)
            {
                // The status types stand in SharePoint's moderation order (approved 0 ... scheduled 4).
                item["_ModerationStatus"] = (int)details.ApprovalStatusType;
                item["_ModerationComments"] = details.Comment;
            }
            item.UpdateOverwriteVersion();
            context.ExecuteQuery();
        }

        private static DateTime WithKind(DateTime value, SPSystemDateTimeKind kind)
        {
            if (kind == SPSystemDateTimeKind.Utc)
            {
                return DateTime.SpecifyKind(value, DateTimeKind.Utc);
            }
            return kind == SPSystemDateTimeKind.Local ? DateTime.SpecifyKind(value, DateTimeKind.Local) : value;
        }

        /// <summary>Writes the item's changed field values in one call; with suppressVersion no new version is made.</summary>
        public void UpdateListItem(SPListItem item, bool suppressVersion)
        {
            Updater().UpdateListItem(item.AbsoluteUrl, suppressVersion, item.GetUpdateXml("Batch"));
        }

        public string AddAttachment(SPListItem item, string fileName, byte[] content)
        {
            Updater().AddAttachment(item.AbsoluteUrl, fileName, content);
            return string.Empty;
        }

        public string GetADsPath(string accountName)
        {
            return Fetcher().GetADsPath(accountName);
        }

        public SPGlobalAudience[] LoadGlobalAudience()
        {
            return Fetcher().GetGlobalAudiences();
        }

        public string GetEncodedPropertyID(string propertyID)
        {
            return Fetcher().GetEncodedPropertyID(propertyID);
        }

        public AlertDetail[] GetAlerts()
        {
            string errorMessage;
            return Fetcher().GetAlerts(out errorMessage);
        }

        public string[] CreateAlerts(AlertDetail[] alerts, out string logMessage, out string[] status)
        {
            return Updater().CreateAlerts(alerts, out logMessage, out status);
        }

        /// <summary>The workflow associations of the web's content types.</summary>
        public WorkflowDetails[] GetContentTypeWorkflows(out string errors)
        {
            return Fetcher().GetContentTypeWorkflows(out errors);
        }

        /// <summary>The workflow associations of the named lists.</summary>
        public WorkflowDetails[] GetListWorkflows(string[] listNames, out string errorMessage)
        {
            return Fetcher().GetListWorkflows(listNames, out errorMessage);
        }

        public string[] AssociateWorkflows(List<WorkflowDetails> workflows, out string logMessage)
        {
            return Updater().AssociateWorkflows(workflows.ToArray(), out logMessage);
        }

        public string[] PauseWorkflows(string listName, out string errorMessage)
        {
            return Updater().PauseWorkflows(listName, out errorMessage);
        }

        public string ResumeWorkflows(List<string> pausedWorkflows, string listName)
        {
            return Updater().ResumeWorkflows(pausedWorkflows.ToArray(), listName);
        }

        /// <summary>The service answers an empty text when the feature was activated, else the reason.</summary>
        public bool ActivateSiteCollectionFeature(string featureId)
        {
            return string.IsNullOrEmpty(Updater().ActivateSiteCollectionFeature(featureId));
        }

        public bool ActivateWebFeature(string featureId, out string error)
        {
            error = Updater().ActivateSiteFeature(featureId);
            return string.IsNullOrEmpty(error);
        }

        public string[] AssociateContentTypes(string[] contentTypeNames, string listName)
        {
            return Updater().AssociateContentTypes(contentTypeNames, listName);
        }

        /// <summary>
        /// The item's role assignments, read in portions: index tells where the next call goes on, completed that all are
        /// read; hasUniqueRoleAssignment tells whether the item has its own permissions.
        /// </summary>
        public XPlicaListManagement12.RoleAssignment[] GetAssociatedPermissionBindings(string itemUrl, ref bool hasUniqueRoleAssignment, ref int index, ref bool completed)
        {
            return Fetcher().GetAssociatedPermissionForItem(itemUrl, ref hasUniqueRoleAssignment, ref index, ref completed);
        }

        /// <summary>Gives the user or group the roles on the item (its inheritance broken first, by the service).</summary>
        public void AssignPermissionsToListItem(string itemUrl, int memberId, string userGroupExistance, string[] roles)
        {
            Fetcher().BreakRoleInheritanceOfListItem(itemUrl, memberId, userGroupExistance, roles);
        }

        public string CreateList(string listName, ListCreationDetails details, out string errorMessage)
        {
            return Updater().CreateList(listName, details, out errorMessage);
        }

        public string CreateWeb(string targetWebId, SiteCreationDetails details, out string errorMessage)
        {
            return Updater().CreateWeb(targetWebId, details, out errorMessage);
        }

        /// <summary>
        /// Whether the destination web has the workflow template (its name then comes back); a message tells that the
        /// lookup failed.
        /// </summary>
        public bool CreateUnavailableWorkflows(Guid templateId, out string message, out string templateName)
        {
            return Fetcher().CanAssociateWorkflow(templateId, out message, out templateName);
        }

        /// <summary>The name of the server the service runs on.</summary>
        public string GetHostName()
        {
            string errorMessage;
            return Updater().GetHostName(out errorMessage);
        }

        public string GetWebTemplate(string url, out string errorMessage)
        {
            return Updater14().GetWebTemplate(url, out errorMessage);
        }

        public void ReplaceLinks(string sourceUrl, string fileUrl)
        {
            Updater14().ReplaceWebPageLinks(sourceUrl, fileUrl);
        }

        public XPlicaListManagement14.TermDetails[] GetTermsByLabel(Guid listGuid, string fieldName, string label, int count)
        {
            return Fetcher14().GetTermsByLabel(listGuid, fieldName, label, true, count);
        }

        /// <summary>The terms of the term store whose label is the label, in the language (023's engine: a keyword column's
        /// terms by label, TaskRunnerCore.TaxonomyAndReferenceQuery), read through the client library on the connection's web.</summary>
        public XPlicaListManagement14.TermDetails[] GetTermsByLabel(Guid termStoreId, int lcid, string label, int count)
        {
            ClientContext context = _requestManager.CreateClientContext(_webUrl);
            Microsoft.SharePoint.Client.Taxonomy.TermStore store = Microsoft.SharePoint.Client.Taxonomy.TaxonomySession.GetTaxonomySession(context).TermStores.GetById(termStoreId);
            List<XPlicaListManagement14.TermDetails> found = new List<XPlicaListManagement14.TermDetails>();
            foreach (Microsoft.SharePoint.Client.Taxonomy.TermGroup group in store.Groups)
            {
                foreach (Microsoft.SharePoint.Client.Taxonomy.TermSet termSet in group.TermSets)
                {
                    Microsoft.SharePoint.Client.Taxonomy.LabelMatchInformation match = new Microsoft.SharePoint.Client.Taxonomy.LabelMatchInformation(context) { TermLabel = label, Lcid = lcid, ResultCollectionSize = count };
                    foreach (Microsoft.SharePoint.Client.Taxonomy.Term term in termSet.GetTerms(match))
                    {
                        if (found.Count < count)
                        {
                            found.Add(new XPlicaListManagement14.TermDetails { TermGUID = term.Id.ToString(), TermLabel = term.Name, TermPath = term.PathOfTerm });
                        }
                    }
                }
            }
            return found.ToArray();
        }

        /// <summary>Creates the terms of the hierarchy below the parent term of the list's column (2010 service).</summary>
        public XPlicaListManagement14.TermDetails AddTerms(Guid listGuid, string fieldName, Guid parentId, string termsHierarchy)
        {
            return Fetcher14().AddTerms(listGuid, fieldName, parentId, termsHierarchy);
        }

        public string GetDropOffLibraryUrl(string webUrl)
        {
            return Fetcher14().GetDropOffLibraryUrl(webUrl);
        }

        public string GetFinalRoutingDestinationFolderUrl(string webUrl, string fileUrl)
        {
            return Fetcher14().GetFinalRoutingDestinationFolderUrl(webUrl, fileUrl);
        }

        /// <summary>Checks the item in over its current version; a failure comes back in the message.</summary>
        public bool OverwriteCheckIn(string itemUrl, string comments, ref string errorMessage)
        {
            try
            {
                return _service.OverwriteCheckIn(itemUrl, comments);
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                return false;
            }
        }

        /// <summary>Creates a document set of the content type in the parent folder; a failure comes back in the message.</summary>
        public bool CreateDocumentSet(string parentFolderUrl, string contentTypeId, string name, bool defaultProvisioning, ref string errorMessage)
        {
            try
            {
                return Fetcher14().CreateDocumentSet(parentFolderUrl, contentTypeId, name, defaultProvisioning);
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                return false;
            }
        }

        /// <summary>The addresses of the documents that carry the document id.</summary>
        public string[] FindUrlsById(string siteUrl, string documentId)
        {
            return Fetcher14().FindUrlsById(siteUrl, documentId);
        }

        public void CaptureDocumentSetVersion(Guid listId, string relativeFolderUrl, bool isMajor, string comment, ref string errorDescription)
        {
            try
            {
                Fetcher14().CaptureDocumentSetVersion(listId, relativeFolderUrl, isMajor, comment);
            }
            catch (Exception ex)
            {
                errorDescription = ex.Message;
            }
        }

        public void Dispose()
        {
            if (_service != null)
            {
                _service.Dispose();
                _service = null;
            }
            if (_service14 != null)
            {
                _service14.Dispose();
                _service14 = null;
            }
        }
    }
}

namespace Encryption
{
    /// <summary>
    /// How the clients send the parity values of the service headers: Base64 of the text's UTF-16 big-endian bytes,
    /// which the services read back (SPMetadataUpdaterService.ConvertEndianToNormal).
    /// </summary>
    public static class PasswordEncryption
    {
        public static string Encrypt(string text)
        {
            return Convert.ToBase64String(System.Text.Encoding.BigEndianUnicode.GetBytes(text ?? string.Empty));
        }
    }
}
