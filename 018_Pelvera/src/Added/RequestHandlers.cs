// The contracts of the engine's request handlers (missing from the first commit), written from the handlers that
// TaskRunnerCore.cs and .ExportControllers nest in the runner and from the calls that hand them to the request manager (.ExportWeb, .FolderItemsAndAttachments, .ExportFolder, .MigrateList, .EnumerateList, .ProcessList,
// .MigratePermissions, .ItemPermissions, .ObjectPermissions). Where a handler answers the same callbacks as one of 032's request contracts, its contract extends that
// one, so the handler can be handed to 032's HttpRequestManager as it is.
using System.Threading;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>A handler that logs the exceptions of its own callbacks (each handler catches and logs in OnCollect).</summary>
    public interface IExceptionHandler
    {
    }

    /// <summary>A handler whose exported objects carry their permissions to the target.</summary>
    public interface IPermissionsExportCheck
    {
    }

    /// <summary>A handler whose item query is narrowed by the task's CAML conditions.</summary>
    public interface ICAMLListItemExportCheck
    {
    }

    /// <summary>A collecting handler that is told when a collection starts (with its size) and ends.</summary>
    public interface IListItemExportHandler : ICollectRequest
    {
        void OnPrepareCollect(int total);
        void OnEndCollect();
    }

    /// <summary>Migrates each area (MOSS 2007 source) the request manager collects.</summary>
    public interface IAreaExportHandler : IAreaCollectRequest
    {
    }

    /// <summary>Migrates the attachments of one list item.</summary>
    public interface IAttachmentExportHandler : ICollectRequest
    {
        string ListGuid { get; }
        string ListItemID { get; }
        IXPlicaList ParentList { get; }
    }

    /// <summary>Migrates each list of a web the request manager collects.</summary>
    public interface IListExportHandler : ICollectRequest
    {
    }

    /// <summary>Which lists a list collection takes.</summary>
    public interface IListCollectSettings
    {
        bool CollectLibrariesOnly { get; }
        string Query { get; }
    }

    /// <summary>A list export that runs asynchronously and can be cancelled.</summary>
    public interface IAsyncListExportHandler
    {
        CancellationToken CancellationToken { get; }
    }

    /// <summary>Exports the items of a list view: 032's list item request with the number of items collected.</summary>
    public interface IGenericRequestHandler : IListItemCollectRequest
    {
        int ItemCount { get; }
    }

    /// <summary>Writes one inventory entry per collected node.</summary>
    public interface IInventoryRequestHandler
    {
        string Url { get; }
        void OnCollect(InventoryCollectCompleteArg result);
    }

    /// <summary>Creates on the target the content types the source uses and the target lacks.</summary>
    public interface IContentTypeRequestHandler
    {
        void OnCreateUnavailable(SPContentType contentType);
    }

    /// <summary>Creates on the target the groups, users and roles of the source's permissions, and assigns the roles.</summary>
    public interface IPermissionsRequestHandler
    {
        void OnCreateUnavailableGroup(SPGroup group);
        void OnCreateUnavailableUser(SPUser user);
        void OnCreateUnavailableRole(SPRoleDefinition role);
        void OnAssignRole(RoleAssignment role, int objectType);
        bool CanProceed { get; }
    }

    /// <summary>Hands each collected item to the export handler (the default or the safe CAML controller, .ExportControllers).</summary>
    public interface IExportController
    {
        void OnExport(ItemResult itemResult);
    }
}
