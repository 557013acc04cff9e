namespace App.Importing
{
    public partial class FolderQuery
    {
        ///<summary>
        /// Initializes a new instance of the FolderQuery class. 
        ///</summary>
        public FolderQuery()
        {
            // All text fields start empty so readers see no nulls unless a setter assigns one.
            title = string.Empty;
            folder = string.Empty;
            filter = string.Empty;
            pattern = string.Empty;
            prefix = string.Empty;
            suffix = string.Empty;
            sortField = string.Empty;
            summary = string.Empty;
            // Folder mode defaults to updating the top folder only; traversal has no default set
            // here.
            folderMode = DocumentExporter.FolderOption.UpdateTopFolderOnly;
        }


        public string Title
        {
            get { return title; }
            set { title = value; }
        }
        public string Folder
        {
            get { return folder; }
            set { folder = value; }
        }
        public string Filter
        {
            get { return filter; }
            set { filter = value; }
        }
        public string Pattern
        {
            get { return pattern; }
            set { pattern = value; }
        }
        public string Prefix
        {
            get { return prefix; }
            set { prefix = value; }
        }
        public string Suffix
        {
            get { return suffix; }
            set { suffix = value; }
        }
        public string SortField
        {
            get { return sortField; }
            set { sortField = value; }
        }
        /// <summary>
        /// Max items defaults to zero, and nothing here gives zero a meaning, so check the consumer
        /// before relying on it.
        /// </summary>
        public int MaxItems
        {
            get { return maxItems; }
            set { maxItems = value; }
        }
        public string Summary
        {
            get { return summary; }
            set { summary = value; }
        }
        string title;
        string folder;
        string filter;
        string pattern;
        string prefix;
        string suffix;
        string sortField;
        int maxItems;
        string summary;
        /// <summary>
        /// Hidden items and recursion are both off unless enabled.
        /// </summary>
        bool includeHidden;
        bool isRecursive;

        public bool IsRecursive
        {
            get { return isRecursive; }
            set { isRecursive = value; }
        }
        public bool IncludeHidden
        {
            get { return includeHidden; }
            set { includeHidden = value; }
        }
        public RemoteSiteModel.ContentItem Options
        {
            get { return options; }
            set { options = value; }
        }
        /// <summary>
        /// Traversal uses a field declared in another part of this partial class and keeps that
        /// field's default value.
        /// </summary>
        public Pelvera.Dockit.Importing.ProcessManagement.FolderTraversalOption Traversal
        {
            get { return traversal; }
            set { traversal = value; }
        }
        public DocumentExporter.FolderOption FolderMode
        {
            get { return folderMode; }
            set { folderMode = value; }
        }
    }
}
