using System.Linq;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>Represents the source folder structure in the local file system and destination folder structure in SharePoint.
    /// </summary>
    public class keyRole
    {
        private string _sourcepath;
        private string _destinationpath;       
        /// <summary>Gets or set the destination folder structure in SharePoint.
        /// </summary>
        /// <returns>A string containing the destination folder structure.</returns>
        public string Destinationpath
        {
            get { return _destinationpath; }
            set { _destinationpath = value; }
        }
        /// <summary>Gets or set the source folder structure in the local file system from where the files and folders are imported.
        /// </summary>
        /// <returns>A string containing the source folder structure.</returns>
        public string Sourcepath
        {
            get { return _sourcepath; }
            set { _sourcepath = value; }
        }
    }
}
