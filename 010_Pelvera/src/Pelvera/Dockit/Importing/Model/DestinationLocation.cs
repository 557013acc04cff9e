using System.Data;
using Pelvera.DMS;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// Wraps a folder DataRow and exposes its destination column as URL. Writes go straight to the
    /// shared row, so every holder of that row sees them.
    /// </summary>
    public class DestinationLocation
    {
        /// <summary>
        /// Constructor. Initializes a new instance of the class.
        /// </summary>
        public DestinationLocation(DataRow folderRow)
        {
            this.FolderRow = folderRow;
        }

        /// <summary>
        /// Gets or sets the destination URL in an existing task.
        /// </summary>
        public string URL
        {
            get
            {
                // A DBNull destination reads back as an empty string.
                return FolderRow[LocalizableString.Destination].ToString();
            }
            set
            {
                FolderRow[LocalizableString.Destination] = value;
            }
        }
        private DataRow FolderRow;
    }
}
