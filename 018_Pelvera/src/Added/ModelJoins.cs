// Where the engine's TaskRunnerCore partials hand one model's object where the other's is taken (032's field and list
// against RemoteObjectModel's field and list, a list id as text where the web takes a Guid): overloads that take the
// caller's model and hand on to the existing member. Missing from the first commit. Callers: .WorkflowFileRewrite (GetListById with the
// id that workflow XML holds as text), .SystemUserMapping, .ContentTypeAndComments (the list cache's system field table read into 032's SPField), .CreateNewItem (an
// item's field set by its internal name, as TaskRunnerCore.SPBuiltInFieldId names it), .WorkflowConfigFiles (a workflow file of the list
// fetched by name and URL), .ObjectPermissions (a source user's id on the destination web), .WriteFile (a version read through a protocol, a
// check-in that reports whether it was done), .AssignPermissions (a role assignment's member id as text), .ExportControllers (the folders and items a client-object-model server hands as field values), .EnumerateList, .ProcessList,
// .ExportProcess, .AssociateWorkflows, .PrepareExport (the client library's web of the same site).
using System;
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting;
using Csom = Microsoft.SharePoint.Client;
using CachedField = RemoteSiteModel.RemoteListField;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class ModelJoins
    {
        /// <summary>The web's list by its id as text (the form workflow XML holds it in, braces aside).</summary>
        public static IXPlicaList GetListById(this SPWeb web, string id) => web.GetListById(new Guid(id.Trim('{', '}')));

        /// <summary>The same site's web as the client library reaches it through the web's own connection (not loaded).</summary>
        public static Csom.Web ToClientWeb(this SPWeb web)
            => web != null && web.RequestManager != null ? web.RequestManager.CreateClientContext(web.Url).Web : null;

        /// <summary>Sets the value of the item's field with that internal name.</summary>
        public static string SetFieldValueWithoutAttach(this SPListItem item, string internalName, string value) => item.SetMetadataValue(internalName, value);

        /// <summary>The list's file of that name at that URL (the form the workflow files are fetched in: as GetFile).</summary>
        public static SPFile UploadFile(this IXPlicaList list, string fileName, string serverRelativeUrl, bool isNew) => list.GetFile(fileName, serverRelativeUrl, isNew);

        /// <summary>The list's folder at that URL, from the field values (as text and as values) the server handed.</summary>
        public static SPFolder CreateNewFolderItem(this IXPlicaList list, string itemId, string folderUrl, Dictionary<string, string> fieldValuesText, Dictionary<string, object> fieldValues)
            => list.List.GetFastFolder(LastSegment(folderUrl), folderUrl, fieldValuesText, fieldValues);

        /// <summary>The list's item at that URL with that id, from the field values the server handed.</summary>
        public static SPListItem CreateNewListItem(this IXPlicaList list, string itemId, string itemUrl, Dictionary<string, string> fieldValuesText, Dictionary<string, object> fieldValues, int id)
            => list.List.GetFastItem(LastSegment(itemUrl), itemUrl, fieldValuesText, fieldValues, id);

        /// <summary>The id the destination web knows the user or group by (its login in loginName), or the marker the web's
        /// lookup answers for a principal it can't place: the web's QueryUserID, for the list's web (.ObjectPermissions).</summary>
        public static string GetLogin(this IXPlicaList list, string user, UserIDQueryType queryType, ref string loginName)
            => list.List.ParentWeb.QueryUserID(user, queryType, ref loginName);

        /// <summary>The version's content through that protocol (the version is read as its file's other reads are).</summary>
        public static System.IO.Stream ReadFile(this SPFileVersion version, Enum protocol) => version.OpenBinary();

        /// <summary>Checks the file in with the comment; checkedIn tells whether the check-in was done (.WriteFile).</summary>
        public static bool CheckIn(this SPFile file, string comment, ref bool checkedIn)
        {
            checkedIn = file.CheckIn(comment);
            return checkedIn;
        }

        /// <summary>The login name of the web's user or group with that id, the id given as text (.AssignPermissions's role assignment).</summary>
        public static string ResolveUserName(this SPWeb web, string memberId) => web.QueryUserName(memberId);

        private static string LastSegment(string url) => url == null ? string.Empty : url.Substring(url.TrimEnd('/').LastIndexOf('/') + 1);

        /// <summary>A field of the list cache's tables (RemoteObjectModel's field) read as the 032 field it wraps.</summary>
        public static bool TryGetValue(this Dictionary<string, CachedField> fields, string key, out SPField field)
        {
            bool found = fields.TryGetValue(key, out CachedField remoteField);
            field = remoteField;
            return found;
        }
    }
}
