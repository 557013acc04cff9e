// Further objects of the engine's object model that its method bodies name: the answers its request handlers collect
// (ListItemResult, DListItem, DListDocument: TaskRunnerCore.RequestHandlers), the user a login name resolves to (UserProperties:
// TaskRunnerCore.FolderUsersAndContentType), the web whose root folder an action starts at (WebBase: .ProcessFoldersAndItems), the folder check of .UpdateProcess
// (IRemoteFolder, which is Folder), and the field and object kinds .CamlCriteriaAndItemInfo/.ItemFunctionValuesAndDates and TaskRunner.Core tell apart. Missing from the first commit.
using System;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    /// <summary>A list item or folder that a list request answered with.</summary>
    public class ListItemResult : ServerResult
    {
        public string FileRef { get { return ServerRelativeUrl; } }
        /// <summary>The folder the entry was found in.</summary>
        public string CurrentFolder { get; set; }
        /// <summary>For a folder, the number of items it holds.</summary>
        public string ContentCount { get; set; }
    }

    /// <summary>A site user found by login name: its id and display name.</summary>
    public class UserProperties
    {
        public int Id { get; set; }
        public string Title { get; set; }
    }

    /// <summary>A web of the destination; an action on it starts at its root folder.</summary>
    public class WebBase
    {
        private readonly Folder _rootFolder;

        public WebBase(Folder rootFolder) { _rootFolder = rootFolder; }

        public Folder GetRootFolder() { return _rootFolder; }
    }

    /// <summary>A destination folder as the document import (TaskRunnerCore.UpdateProcess) looks it up (IRemoteFolder: the project file aliases it to Folder).</summary>
    public partial class Folder
    {
        public bool IsFolderAvailable() { return IsFolder(); }
    }

    /// <summary>The taxonomy values of an item, set column by column (TaskRunner.Core).</summary>
    public class TaxonomyMetadata
    {
        private readonly System.Collections.Generic.Dictionary<string, string> _values = new System.Collections.Generic.Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public System.Collections.Generic.IDictionary<string, string> Values { get { return _values; } }

        public void SetValue(string internalName, string value) { _values[internalName] = value; }
    }
}

namespace Pelvera.DMS.AllList
{
    /// <summary>A list item a request handler ensured in the destination list.</summary>
    public class DListItem
    {
        public string Url { get; set; }
        public bool IsItem { get; set; }

        /// <summary>The destination list's item the request answered with.</summary>
        public Pelvera.Dockit.AllList.Updating.ListManagement.ListItem Item { get; set; }

        /// <summary>The item as the engine processes it (TaskRunnerCore.RequestHandlers hands it to ProcessListItem).</summary>
        public static implicit operator Pelvera.Dockit.AllList.Updating.ListManagement.ListItem(DListItem item)
        {
            return item != null ? item.Item : null;
        }
    }

    /// <summary>A document a request handler ensured in the destination library.</summary>
    public class DListDocument : DListItem
    {
    }
}
