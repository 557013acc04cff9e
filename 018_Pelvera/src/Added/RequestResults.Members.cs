// What the engine's request handlers (TaskRunnerCore.cs's inventory, area, web and item handlers, .ExportControllers's folder and item
// export handlers) read of 032's request results under their names (missing from the first commit): the project file
// joins their argument types (InventoryCollectCompleteArg, ItemResult, ...) onto 032's request results.
using System.Collections.Generic;
using System.Xml;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class RequestResultMembers
    {
        extension(InventoryRequestResult result)
        {
            /// <summary>The kind of node the result stands for (a list, library, publishing library or site).</summary>
            public int GetNodeType() => result.ObjectType;
            public string GetText() => result.ItemName;
            public string GetUrl() => result.SourceURL;
            public bool HasUrl() => !string.IsNullOrEmpty(result.SourceURL);
            /// <summary>The location the node stands under (its parent's URL).</summary>
            public string GetPreText() => result.ParentURL;
            public int GetItemsCount() => result.ItemCount;
        }

        extension(AreaRequestResult result)
        {
            /// <summary>The URL of the web the portal area stands for.</summary>
            public string GetWebUrl() => result.AreaUrl;
        }

        extension(WebRequestResult result)
        {
            public string GetWebUrl() => result.Url;
        }

        extension(ListItemRequestResult result)
        {
            /// <summary>The item's row as the Lists web service returns it (on-premises servers).</summary>
            public XmlElement XmlNode => result.ListItemNode;
            // .ExportControllers reads the next three as the hashed version named them: the folder handler skips the results for which
            // HasAttachment is false and the item handler refuses them as "item folder", then hands them to ExportFolder,
            // whose source path argument is ContentBytes: so they are the result's folder flag and its server-relative URL.
            public bool HasAttachment => result.IsFolder;
            public string ContentBytes => result.ItemUrl;
            /// <summary>The item's field values as text, and as the client object model returns them (CSOM servers): what 032
            /// builds a list item or folder from together with its id and URL.</summary>
            public Dictionary<string, string> AttachmentList => result.ListItemAllFieldsText;
            public Dictionary<string, object> DataTable => result.ListItemAllFields;
            public XmlElement GetListItem() => result.ListItemNode;
            /// <summary>The number of items the request collects in all (the client object model reports it as ItemCount,
            /// the web service per batch), as 010's runner reads it.</summary>
            public int TotalItemsCount => result.ItemCount > 0 ? result.ItemCount : (result.Count > 0 ? result.Count : result.BatchItemCount);
            /// <summary>The folder the item stands in (the part of its URL before its name), which the log names when the
            /// item itself can't be.</summary>
            public string GetParentFolderId()
                => string.IsNullOrEmpty(result.ItemUrl) || result.ItemUrl.LastIndexOf('/') < 0
                    ? result.ListUrl
                    : result.ItemUrl.Substring(0, result.ItemUrl.LastIndexOf('/'));
        }
    }
}
