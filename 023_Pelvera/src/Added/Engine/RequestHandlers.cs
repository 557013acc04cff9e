// Contracts of the list updater engine's request handlers (TaskRunnerCore.RequestHandlers: CommonRequestHandler, ItemRequestHandler,
// FolderRequestHandler, which TaskRunner.Core and TaskRunnerCore.Formulas hand to the destination's request manager),
// missing from the first commit and written from the members all three handlers hold. The members typed by the
// engine's object model (ViewQuery, OnCollect, OnIgnore) stand in RequestHandlers.Model.cs.
using System;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    /// <summary>A request against the items below one folder of a list, through a view.</summary>
    public partial interface ITaskFolderRequestHandler : IRequest
    {
        Guid ListGuid { get; }
        string RelativeUrl { get; }
        Guid ViewGuid { get; }
        bool CollectFolderOnly { get; }
        void OnPrepareCollect(int index);
        void OnEndCollect();
    }

    /// <summary>Takes the items a request collects, and those it leaves out.</summary>
    public partial interface IListItemCollectHandler
    {
    }

    /// <summary>Told when a collect pass starts and how it ends.</summary>
    public interface IListItemCollectStateHandler
    {
        void OnPrepareCollect();
        void OnEndCollect(ListItemCollectState state);
    }

    /// <summary>Says which results (items, folders or both) a request collects.</summary>
    public interface ICollectResultTypeProvider
    {
        RequestResultType CollectResultType { get; }
    }

    /// <summary>Told of paging, throttling and idle checks while a request runs.</summary>
    public interface IRequestNotificationHandler
    {
        void OnNotify(NotificationEventType notificationEventType);
    }
}
