using App.Helpers;
using Microsoft.SharePoint.Client;

namespace App.Principals
{
    /// <summary>
    /// An immutable snapshot of a folder's client, identifier, relative address, publish flag and
    /// size.
    /// </summary>
    public sealed class FolderItem
    {
        private readonly string id;

        private readonly bool isPublished;

        private readonly string relativeUrl;

        private readonly long size;

        private readonly SharePointClient client;

        internal FolderItem(SharePointClient client, string id, string relativeUrl, string publishedFlag, long size)
        {
            this.client = client;
            this.id = id;
            this.relativeUrl = relativeUrl;
            this.size = size;
            // Only the two recognised flag strings are read. Any other value, including null,
            // leaves IsPublished false.
            if (publishedFlag == ResourceStrings.Қ())
                isPublished = true;
            else if (publishedFlag == ResourceStrings.dzk()) isPublished = false;
        }

        /// <summary>
        /// This overload builds the folder from a loader's context. Size is always 0 here because
        /// the loader does not supply it.
        /// </summary>
        internal FolderItem(SiteMetadataLoader loader) : this(loader.Context.ftk, loader.Context.Id, loader.RelativeUrl, loader.Context.ftf, 0L)
        {
        }

        public SharePointClient Client => client;

        public string Id => id;

        public bool IsPublished => isPublished;

        public string RelativeUrl => relativeUrl;

        public long Size => size;
    }
}
