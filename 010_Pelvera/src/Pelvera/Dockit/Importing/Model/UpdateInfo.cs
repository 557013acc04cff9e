namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// Holds the file count, folder count and total size of an item, plus an update flag kept as
    /// text. Nothing here checks the values, so negative counts are stored as given.
    /// </summary>
    public class UpdateInfo
    {
        private int _files;
        private int _folders;
        private long contentsize;
        private string updated;
        /// <summary>Gets or set whether the process is updated.
        /// </summary>
        public string Updated
        {
            get { return updated; }
            set { updated = value; }
        }
        /// <summary>Gets or set the total size of the contents.
        /// </summary>
        public long Contentsize
        {
            get { return contentsize; }
            set { contentsize = value; }
        }
        /// <summary>Gets or set the total number of folders.
        /// </summary>
        public int folders
        {
            get { return _folders; }
            set { _folders = value; }
        }
        /// <summary>Gets or set the total number of files.
        /// </summary>
        public int files
        {
            get { return _files; }
            set { _files = value; }
        }
    }
}
