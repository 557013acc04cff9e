/*
 * Holds a read-only summary of an item: its context, ID, server-relative URL, length and folder
 * flag, set once by the constructors.
 */
namespace Pelvera.SharePoint.Core
{
    public sealed class SPItemLite
    {
        private readonly string id;

        private readonly bool isFolder;

        private readonly string serverRelativeUrl;

        private readonly long length;

        private readonly SPClaimsContext context;

        public SPClaimsContext Context
        {
            get { return this.context; }
        }

        public string ID
        {
            get { return this.id; }
        }

        public bool IsFolder
        {
            get { return this.isFolder; }
        }

        public string ServerRelativeUrl
        {
            get { return this.serverRelativeUrl; }
        }

        public long Length
        {
            get { return this.length; }
        }

        internal SPItemLite(SPClaimsContext context, string id, string url, string objType, long length)
        {
            this.context = context;
            this.id = id;
            this.serverRelativeUrl = url;
            this.length = length;
            // "1" sets IsFolder to true; any other value, including "0", leaves it false.
            if (objType == "1")
            {
                this.isFolder = true;
            }
            else if (objType == "0")
            {
                this.isFolder = false;
            }
        }

        /// <summary>
        /// Builds the summary from a folder cache, taking the context, ID and object type from the
        /// folder's item, with length 0.
        /// </summary>
        internal SPItemLite(SPFolderCache folder)
            : this(folder.Item.Context, folder.Item.ID, folder.ServerRelativeUrl, folder.Item.FSObjType, 0L)
        {
        }
    }
}
