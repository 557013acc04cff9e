// The posts and replies of a site newsfeed list (list feature 544) as .ExportListItem (ExportListItem) migrates them, which no file of
// the first commit holds (missing from the first commit), written from their caller onto the one model: a post or a
// reply is an item of the destination feed list. GetPostNoteData creates the destination post and hands back its thread
// id, whose second-to-last '.' part is the post's item id (.ExportListItem reads it so and then writes the post's values through the
// item of that id); PostChildItem creates a reply under that post (.ExportListItem takes the next item id for it).
using System;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class NewsFeedMembers
    {
        private const string ItemTypeField = "ItemType";
        private const string RootPostIdField = "RootPostID";
        private const string PostItemType = "1";
        private const string ReplyItemType = "2";

        /// <summary>Creates the post of the source item in the destination feed list: its thread id
        /// ("destination list id.post item id.source item id"), empty when the post could not be created.</summary>
        public static string GetPostNoteData(this IXPlicaList sourceList, SPListItem sourceItem, IXPlicaList destinationList)
        {
            SPListItem post = CreateFeedItem(destinationList, PostItemType, null);
            return post != null ? string.Format("{0}.{1}.{2}", destinationList.List.ID, post.ID, sourceItem.ID) : string.Empty;
        }

        /// <summary>Creates the reply of the source item under the post of the thread id in the destination feed list.</summary>
        public static void PostChildItem(this IXPlicaList sourceList, SPListItem sourceItem, IXPlicaList destinationList, string feedId)
        {
            string[] parts = (feedId ?? string.Empty).Split('.');
            CreateFeedItem(destinationList, ReplyItemType, parts.Length >= 2 ? parts[parts.Length - 2] : null);
        }

        private static SPListItem CreateFeedItem(IXPlicaList destinationList, string itemType, string rootPostId)
        {
            try
            {
                SPListItem item = destinationList.List.Root.CreateNewItem();
                item.SetMetadataValue(ItemTypeField, itemType);
                if (!string.IsNullOrEmpty(rootPostId))
                {
                    item.SetMetadataValue(RootPostIdField, rootPostId);
                }
                return item.UpdateMetadata() && item.ID > 0 ? item : null;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("NewsFeed", "CreateFeedItem", itemType, ex.Message);
                return null;
            }
        }
    }
}
