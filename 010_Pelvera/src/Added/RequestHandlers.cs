// Contracts of the runner's list-item request handlers (missing from the first commit), written from their
// implementers, TaskRunner's FileRequestHandler and FolderRequestHandler (TaskRunner.RequestHandlers). The plain request
// members are the remote object model's own (032, RequestManagement): a handler is a collect request.
using System;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>A request whose results come back one by one through OnCollect.</summary>
    public interface IRequestHandler : ICollectRequest
    {
    }

    /// <summary>A request against one list.</summary>
    public interface IListRequestHandler : IRequestHandler, IViewCollectRequest
    {
    }

    /// <summary>Collects the items below one folder of a list through a view query.</summary>
    public interface IListItemCollector : IListRequestHandler
    {
        string RelativeUrl { get; }
        Guid ViewGuid { get; }
        RemoteQuery ViewQuery { get; }
        bool CollectFolderOnly { get; }
        RequestResultType CollectResultType { get; }
        int ItemCount { get; }
        void OnIgnore(RequestResult result);
    }

    /// <summary>Told when a collect pass starts and how it ends.</summary>
    public interface ICollectStateHandler
    {
        void OnPrepareCollect();
        void OnEndCollect(ListItemCollectState state);
    }

    /// <summary>Told of paging, throttling and idle checks while a request runs.</summary>
    public interface INotificationHandler
    {
        void OnNotify(NotificationEventType notificationEventType);
    }
}
