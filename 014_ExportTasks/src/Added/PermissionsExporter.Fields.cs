// Field of the permission exporters' base (PermissionExport.PermissionsExporter.PermissionExporterBase) that its
// constructor sets and its methods read, and none declares (missing from the first commit): the signed-in context
// of the web whose permissions are exported.
namespace PermissionExport
{
    internal partial class PermissionsExporter
    {
        internal abstract partial class PermissionExporterBase
        {
            protected readonly ExportApi.ExportHooks versionInfo;
        }
    }
}
