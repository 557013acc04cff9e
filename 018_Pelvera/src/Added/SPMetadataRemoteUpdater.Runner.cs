// The calls of the server-service client that the main TaskRunnerCore partials make and that its first edition does not
// hold (missing from the first commit): .ExportWeb (solution packages), .ListWebParts (the constructor with its arguments in another order), .ItemPermissions (an item's own permissions), .BusinessDataValues (external-data
// identifiers), .FolderImport (a document set's version), .MigratePermissions (a list's own permissions), .MetadataValues (an item saved by its id), .PersistMetadata (a
// list item's system values). Each hands on to the service's operation (parts 036/037) that does it; where none does
// (the solution packages, an external-data record by a column's filter value), it gives the answer its caller takes as
// "nothing to do" / "not known".
using System;
using System.Collections.Generic;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace Pelvera.XPlica.Exporting.SOM
{
    public partial class SPMetadataRemoteUpdater
    {
        /// <summary>The form .ListWebParts opens the client in: the web's URL, its server version, its connection and its name.</summary>
        public SPMetadataRemoteUpdater(string url, SPVersion version, HttpRequestManager requestManager, string name)
            : this(url, name, requestManager, version)
        {
        }

        /// <summary>The features whose solution packages are copied to the destination. No operation of the service reads
        /// or writes a solution package, so there are none (.ExportWeb then copies nothing).</summary>
        public List<string> GetFeaturesList()
        {
            return new List<string>();
        }

        /// <summary>A feature's solution package: no operation of the service reads one (null).</summary>
        public byte[] GetWSP(string feature)
        {
            return null;
        }

        /// <summary>Saves a feature's solution package: no operation of the service writes one, so nothing is saved.</summary>
        public void SaveWSP(byte[] package, string feature)
        {
        }

        /// <summary>True when the item (or file, folder) at that URL has its own permissions, as the service reads it with the
        /// item's permissions (GetAssociatedPermissionForItem).</summary>
        public bool DoesItemHasUniqueRoleAssignment(string itemUrl)
        {
            bool hasUniqueRoleAssignment = false;
            int index = 0;
            bool completed = false;
            GetAssociatedPermissionBindings(itemUrl, ref hasUniqueRoleAssignment, ref index, ref completed);
            return hasUniqueRoleAssignment;
        }

        /// <summary>True when the web's list with that id has its own permissions (the service finds the list by its URL).</summary>
        public bool HasUniqueRoleAssignments(Guid listId)
        {
            ClientContext context = _requestManager.CreateClientContext(_webUrl);
            Folder rootFolder = context.Web.Lists.GetById(listId).RootFolder;
            context.Load(rootFolder);
            context.ExecuteQuery();
            return _service.HasUniqueRoleAssignments(rootFolder.ServerRelativeUrl);
        }

        /// <summary>Saves the item's changed values (the service's UpdateListItem; the item carries its own URL and id).</summary>
        public void UpdateListItemByID(SPListItem item, bool suppressVersion)
        {
            UpdateListItem(item, suppressVersion);
        }

        /// <summary>Writes the system values (dates, users, approval) of a list item.</summary>
        public void UpdateSystemMetadataForListItem(SPListItem item, SPMetadataUpdateDetails details)
        {
            Updater().UpdateListItemSystemMetadata(item.AbsoluteUrl, details);
        }

        /// <summary>Captures a version of the document set at that folder of the list (the list is given with its id).</summary>
        public void CaptureDocumentSetVersion(SPList list, Guid listId, string relativeFolderUrl, bool isMajor, string comment, ref string errorDescription)
        {
            CaptureDocumentSetVersion(listId, relativeFolderUrl, isMajor, comment, ref errorDescription);
        }

        /// <summary>The external-data record of the list's business data column whose identifier is propertyId (encoded by the
        /// service, then read with GetLobRecordByID); null, with the reason in message, when there is none.</summary>
        public LobSystemDetails GetPropertyID(string webUrl, string listId, string fieldName, string propertyId, out string message)
        {
            message = string.Empty;
            try
            {
                string encodedId = Fetcher().GetEncodedPropertyID(propertyId);
                return Fetcher().GetLobRecordByID(webUrl, new Guid(listId), fieldName, encodedId);
            }
            catch (Exception ex)
            {
                message = ex.Message;
                return null;
            }
        }

        /// <summary>A record by a filter of the entity and its value: the service only reads a record by its identifier
        /// (GetLobRecordByID), so none is found (null, with the reason in message).</summary>
        public LobSystemDetails GetPropertyID(string webUrl, string listId, string fieldName, string filter, string queryValue, out string message)
        {
            message = "The server service does not look up external-data records by a filter value.";
            return null;
        }
    }
}
