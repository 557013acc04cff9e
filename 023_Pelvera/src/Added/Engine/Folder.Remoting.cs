// What TaskRunnerCore.SystemDataAndTracking's UpdateSystemData asks of the folder it updates (the engine's Folder, handed by
// TaskRunner.Sharepoint.Core): its connection's client context on its web and its server-relative URL; and the root
// folder of a CSOM list (TaskRunnerCore.ProcessFoldersAndItems: an item's parent list). Missing from the first commit.
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class Folder
    {
        internal FolderConnection RemotingObject { get { return new FolderConnection(_context, _webUrl); } }

        public string GetServerRelativeUrl() { return _serverRelativeUrl; }

        /// <summary>The folder's connection: its client context, on the folder's web.</summary>
        internal class FolderConnection
        {
            private readonly Csom.ClientContext _context;
            private readonly string _webUrl;

            internal FolderConnection(Csom.ClientContext context, string webUrl) { _context = context; _webUrl = webUrl; }

            public FolderConnection RequestManager { get { return this; } }

            public string GetSiteUrl() { return _webUrl; }

            /// <summary>The context the folder was read with (it is on the folder's web, the only URL asked for).</summary>
            public Csom.ClientContext GetClientContext(string url) { return _context; }
        }
    }

    internal static class CsomListEngineMembers
    {
        public static Folder GetRootFolder(this Csom.List list)
        {
            Csom.ClientContext context = (Csom.ClientContext)list.Context;
            context.Load(list.RootFolder);
            context.ExecuteQuery();
            return new Folder(context, context.Url, list.RootFolder.ServerRelativeUrl);
        }
    }
}
