// Members of the run's list (IXPlicaList, over 032's SPList) that the main version's TaskRunnerCore partials call and no
// file of the first commit holds: .ImportFolderItem (UserOption), .ExportFolder (MajorVersion_Plus_1), .ProcessList (GetListSchema/SetListSchema, over
// ListSchemaObject = 032's Schema.ListUpdateSchema, csproj alias). The list settings are read and written through 032's
// definition service (ServiceManagement.SPDefinitionManager.UpdateList), as 032's own list copy does.
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.Schema;
using Pelvera.SharePoint.Remoting.ServiceManagement;

namespace Pelvera.XPlica.Exporting
{
    internal static class ListSettingsMembers
    {
        /// <summary>How the list's user values are resolved (.ImportFolderItem sets it on a routed destination list, as .EnumerateList/.ProcessList do with
        /// SetNTNameQueryType).</summary>
        public static void UserOption(this IXPlicaList list, UserIDQueryType queryType) => list.List.UserValueType = queryType;

        /// <summary>
        /// The list's current settings (.ProcessList reads them for a portal library and writes them back). The one model's list
        /// schema carries the settings 032's definition service updates; the property name the caller passes (the
        /// document template URL) has no place in it, so the schema is the list's settings as they stand.
        /// </summary>
        public static ListUpdateSchema GetListSchema(this IXPlicaList list, string propertyName)
        {
            return list.List.GetUpdateSchema(list.List, RemoteObjectCopyType.Equivalent);
        }

        /// <summary>Writes the settings back to the list (true when the service took them).</summary>
        public static bool SetListSchema(this IXPlicaList list, ListUpdateSchema schema)
        {
            if (schema == null)
            {
                return false;
            }
            using (SPDefinitionManager manager = new SPDefinitionManager(list.List.ParentWeb))
            {
                return manager.UpdateList(list.List.ID, schema);
            }
        }

        /// <summary>
        /// Raises the list's major version limit by one (.ExportFolder: the pages libraries of a web this run created, whose
        /// template pages already hold a version, so the migrated versions all stay). An unlimited list (limit 0) keeps
        /// every version already and is left as it is.
        /// </summary>
        public static bool MajorVersion_Plus_1(this IXPlicaList list)
        {
            ListUpdateSchema schema = list.List.GetUpdateSchema(list.List, RemoteObjectCopyType.Equivalent);
            if (schema.MajorVersionLimit <= 0)
            {
                return false;
            }
            schema.MajorVersionLimit += 1;
            return list.SetListSchema(schema);
        }
    }
}
