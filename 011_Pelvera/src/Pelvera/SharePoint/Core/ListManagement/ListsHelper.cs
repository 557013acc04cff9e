using System.Threading.Tasks;
using System.Xml;
using Pelvera.SharePoint.Core.Extensions;

namespace Pelvera.SharePoint.Core.ListManagement {
  public static partial class ListsHelper {
    /// <summary>
    /// [Pure SHAREPOINT]
    /// This method will return the list information for the specified list.
    /// </summary>
    /// <param name="service"><see cref="Lists"/> service client proxy.</param>
    /// <param name="listName">The name of the list.</param>
    /// <returns>A <see cref="System.Xml.XmlNode"/> that contains schema information for the specified list.</returns>
    public static Task<XmlNode> GetListAsync(this Lists service, string listName) {
      var tcs = SoapExtension.CreateSource<XmlNode>();
      // Declared null first so the lambda can name itself and detach from the event when it runs.
      GetListCompletedEventHandler handler = null;
      // The handler forwards the result, fault or cancellation to tcs and then detaches itself, so
      // each call's handler runs at most once.
      handler = (sender, e) => SoapExtension.TransferCompletion(tcs, e, () => e.Result,
        () => service.GetListCompleted -= handler);
      try {
        service.GetListCompleted += handler;
        service.GetListAsync(listName, tcs);
      }
      catch {
        // If starting the request throws, no completion event will arrive, so the handler is
        // detached here and the task is cancelled rather than left pending forever before the
        // exception is rethrown.
        service.GetListCompleted -= handler;
        tcs.TrySetCanceled();
        throw;
      }

      return tcs.Task;
    }

    /// <summary>
    /// [Pure SHAREPOINT]
    /// This method is used to return list items from the specified list using a query. 
    /// </summary>
    /// <param name="service"><see cref="Lists"/> service client proxy.</param>
    /// <param name="listId">The list ID of the list containing the items to be returned.</param>
    /// <param name="viewId">An identifier for the list view to use when generating the query.</param>
    /// <param name="query">Data structure that contains XML element Query, which describes the query, sorts and groups the rows returned, and filters the returned rows.</param>
    /// <param name="viewFields">Data structure that contains XML element ViewFields, which defines the scheme of the returned data.</param>
    /// <param name="queryOptions">Data structure that contains XML element QueryOptions.</param>
    /// <returns>A <see cref="System.Xml.XmlNode"/> that contains
    /// <code>&lt;listitems&gt;
    ///   &lt;rs:data&gt;&lt;/rs:data&gt;
    ///   &lt;rs:data&gt;&lt;/rs:data&gt;
    /// &lt;/listitems&gt;
    /// </code>
    /// </returns>
    public static Task<XmlNode> GetListItemsAsync(this Lists service, string listId, string viewId, XmlElement query,
      XmlElement viewFields, XmlElement queryOptions) {
      var tcs = SoapExtension.CreateSource<XmlNode>();
      GetListItemsCompletedEventHandler handler = null;
      handler = (sender, e) => SoapExtension.TransferCompletion(tcs, e, () => e.Result,
        () => service.GetListItemsCompleted -= handler);
      try {
        service.GetListItemsCompleted += handler;
        // The two null arguments are left unset; tcs is passed as the user state, which lets the
        // shared completed event tell this call's completion apart from others on the same proxy.
        service.GetListItemsAsync(listId, viewId, query, viewFields, null, queryOptions, null, tcs);
      }
      catch {
        service.GetListItemsCompleted -= handler;
        tcs.TrySetCanceled();
        throw;
      }

      return tcs.Task;
    }
  }
}
