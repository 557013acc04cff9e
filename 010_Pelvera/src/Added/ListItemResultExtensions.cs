// What the runner's list-item request handlers (TaskRunner.RequestHandlers FileRequestHandler and FolderRequestHandler) read of a
// collected item (missing from the first commit): the project file names 032's ListItemRequestResult ListItemResult for
// them, and these are its members under the handlers' names: the item's server-relative URL (FileRef), its id and the
// size of the whole result set.
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public static class ListItemResultExtensions
    {
        extension(ListItemRequestResult result)
        {
            /// <summary>The item's server-relative URL.</summary>
            public string FileRef => result.ItemUrl;

            /// <summary>The item's id in its list (0 when the request gave none).</summary>
            public int ItemId => int.TryParse(result.ItemID, out int id) ? id : 0;

            /// <summary>The number of items the request collects in all (the client object model reports it as ItemCount,
            /// the web service per batch).</summary>
            public int TotalCount => result.ItemCount > 0 ? result.ItemCount : (result.Count > 0 ? result.Count : result.BatchItemCount);
        }
    }
}
