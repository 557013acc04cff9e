// What the list updater engine asks of 018's metadata updater (_x64updater) for its own list item (ListManagement.ListItem):
// writing an item's values with or without a new version and then its system values (TaskRunnerCore.11's
// UpdateListItem/AddListItem, TaskRunner.Sharepoint.Core's UpdateSystemMetadataForListItem) and removing an
// attachment (TaskRunnerCore.5). 018 can't see the engine's item, so these stand here as extension methods; the values
// go through the item's own update, the system values through the updater. Missing from the first commit.
using System;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Csom = Microsoft.SharePoint.Client;
using EngineItem = Pelvera.Dockit.AllList.Updating.ListManagement.ListItem;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal static class SPMetadataRemoteUpdaterEngine
    {
        /// <summary>Writes the item's changed values; with suppressVersion the current version is overwritten.</summary>
        public static void UpdateListItem(this SPMetadataRemoteUpdater updater, EngineItem item, bool suppressVersion)
        {
            item.SetSPMetadataVersionMode(suppressVersion);
            item.Update();
            item.ResetSPMetadataVersionMode();
        }

        /// <summary>Writes the item's values, then the system values (dates, users, approval) the details select.</summary>
        public static void UpdateListItem(this SPMetadataRemoteUpdater updater, EngineItem item, bool suppressVersion, SPMetadataUpdateDetails details)
        {
            updater.UpdateListItem(item, suppressVersion);
            updater.UpdateSystemMetadataForListItem(item, details, suppressVersion);
        }

        /// <summary>The new item is written as a whole, then its system values.</summary>
        public static void AddListItem(this SPMetadataRemoteUpdater updater, EngineItem item, bool suppressVersion, SPMetadataUpdateDetails details)
        {
            updater.UpdateListItem(item, suppressVersion, details);
        }

        public static bool UpdateSystemMetadataForListItem(this SPMetadataRemoteUpdater updater, EngineItem item, SPMetadataUpdateDetails details, bool suppressVersion)
        {
            details.SuppressVersion = suppressVersion;
            updater.UpdateSystemMetadata(item.BaseUrl(), details);
            return true;
        }

        /// <summary>Removes the named attachment of the item; empty when done, else the error.</summary>
        public static string RemoveAttachment(this SPMetadataRemoteUpdater updater, EngineItem item, string fileName)
        {
            try
            {
                Csom.List list = item.GetParentList();
                Csom.AttachmentCollection attachments = list.GetItemById(item.ID).AttachmentFiles;
                list.Context.Load(attachments);
                list.Context.ExecuteQuery();
                Csom.Attachment attachment = attachments.GetByFileName(fileName);
                if (attachment == null)
                {
                    return fileName;
                }
                attachment.DeleteObject();
                list.Context.ExecuteQuery();
                return string.Empty;
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }
    }
}
