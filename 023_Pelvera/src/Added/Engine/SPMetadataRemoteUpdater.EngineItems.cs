// What the list updater engine (TaskRunnerCore.ProcessFoldersAndItems/.ItemMetadataAndAttachments/.ItemMetadataValues, TaskRunner.Sharepoint.Core) asks of part 018's metadata updater
// for its own list item (ListManagement.ListItem, over the client library): the item's values are written through the
// item (with or without a new version), its system values (dates, users, approval) through the updater's
// UpdateSystemMetadata by the item's URL, and its attachments are added and removed through the client library.
// Missing from the first commit.
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using EngineItem = Pelvera.Dockit.AllList.Updating.ListManagement.ListItem;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal static class SPMetadataRemoteUpdaterEngineItems
    {
        extension(SPMetadataRemoteUpdater updater)
        {
            /// <summary>Writes the item's changed values; with suppressVersion no new version is made.</summary>
            public void UpdateListItem(EngineItem item, bool suppressVersion)
            {
                if (suppressVersion)
                {
                    item.SetSPMetadataVersionMode(true);
                }
                try
                {
                    item.Update();
                }
                finally
                {
                    item.ResetSPMetadataVersionMode();
                }
            }

            /// <summary>Writes the item's values, then its system values when the details name any.</summary>
            public void UpdateListItem(EngineItem item, bool suppressVersion, SPMetadataUpdateDetails details)
            {
                updater.UpdateListItem(item, suppressVersion);
                if (details != null && details.UpdateType != SPMetadataUpdateType.UpdateNone)
                {
                    updater.UpdateSystemMetadata(item.BaseUrl(), details);
                }
            }

            /// <summary>Adds the new item to the list with its values, then writes its system values.</summary>
            public void AddListItem(EngineItem item, bool suppressVersion, SPMetadataUpdateDetails details)
            {
                updater.UpdateListItem(item, suppressVersion, details);
            }

            /// <summary>Writes the item's system values; true once they are written.</summary>
            public bool UpdateSystemMetadataForListItem(EngineItem item, SPMetadataUpdateDetails details, bool suppressVersion)
            {
                details.SuppressVersion = suppressVersion;
                updater.UpdateSystemMetadata(item.BaseUrl(), details);
                return true;
            }

            /// <summary>Attaches the file's content to the item; returns the error, empty when it is attached.</summary>
            public string AddAttachment(EngineItem item, string fileName, byte[] content)
            {
                try
                {
                    Csom.ListItem clientItem = item.GetClientItem();
                    clientItem.AttachmentFiles.Add(new Csom.AttachmentCreationInformation { FileName = fileName, ContentStream = new System.IO.MemoryStream(content) });
                    clientItem.Context.ExecuteQuery();
                    return string.Empty;
                }
                catch (System.Exception ex)
                {
                    return ex.Message;
                }
            }

            /// <summary>Removes the named attachment of the item; returns the error, empty when it is removed.</summary>
            public string RemoveAttachment(EngineItem item, string fileName)
            {
                try
                {
                    Csom.ListItem clientItem = item.GetClientItem();
                    clientItem.Context.Load(clientItem.AttachmentFiles);
                    clientItem.Context.ExecuteQuery();
                    Csom.Attachment attachment = clientItem.AttachmentFiles.GetByFileName(fileName);
                    if (attachment == null)
                    {
                        return fileName;
                    }
                    attachment.DeleteObject();
                    clientItem.Context.ExecuteQuery();
                    return string.Empty;
                }
                catch (System.Exception ex)
                {
                    return ex.Message;
                }
            }
        }
    }
}
