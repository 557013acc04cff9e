// The object wrappers another version's runner takes its list, folder, file and item in (TaskRunnerCore.RuleChecks's rule checks,
// Pelvera.XPlica.Exporting.SPObjectModelWrapper; missing from the first commit): each wraps the program's own object
// (032's SPList, SPFolder, SPFile, SPListItem), which converts into it, so the main set's callers hand their objects on.
using R = Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting.SPObjectModelWrapper
{
    public sealed class SPList
    {
        private SPList(R.SPList list) { List = list; }
        internal R.SPList List { get; }
        public static implicit operator SPList(R.SPList list) { return list == null ? null : new SPList(list); }

        public string GetDefaultViewUrl() { return List.DefaultViewUrl; }
        public SPFolder GetRootFolder() { return List.Root; }
    }

    public sealed class SPFolder
    {
        private SPFolder(R.SPFolder folder) { Folder = folder; }
        internal R.SPFolder Folder { get; }
        public static implicit operator SPFolder(R.SPFolder folder) { return folder == null ? null : new SPFolder(folder); }

        public string GetName() { return Folder.Name; }
        public string GetServerRelativeUrl() { return Folder.FolderUrl; }
    }

    public sealed class SPFile
    {
        private SPFile(R.SPFile file) { File = file; }
        internal R.SPFile File { get; }
        public static implicit operator SPFile(R.SPFile file) { return file == null ? null : new SPFile(file); }
    }

    public sealed class SPListItem
    {
        private SPListItem(R.SPListItem item) { Item = item; }
        internal R.SPListItem Item { get; }
        public static implicit operator SPListItem(R.SPListItem item) { return item == null ? null : new SPListItem(item); }
    }
}
