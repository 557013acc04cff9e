// What the file metadata rule reads of the file being imported (missing from the first commit): TaskRunner.MetadataRuleTables's
// PrepareMetadataRule (MetadataObject, the project file points that name and FileMetadataObject here; TaskRunner.FileImportConditions
// hands it the RemoteFile it uploads to) asks whether the file is in the library, when it was last changed there and
// under which address the run's imported items keep it.
using System;
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Lists
{
    public partial class RemoteFile
    {
        /// <summary>Whether the file is in the library (a file that is not there gets no last-import bound).</summary>
        public bool IsSharePointMetadataObject()
        {
            return Exists;
        }

        /// <summary>When the file was last written in the library, in universal time.</summary>
        public DateTime LastModifiedDateInUTC()
        {
            return File.TimeLastModified.ToUniversalTime();
        }

        /// <summary>The Modified value of the file's list item (the source's date where the import kept it), else when
        /// the file was last written.</summary>
        public DateTime LastModifiedDate()
        {
            SP.ListItem item = File.ListItemAllFields;
            ClientContext.Load(item);
            ClientContext.ExecuteQuery();
            object modified = item["Modified"];
            return modified is DateTime ? (DateTime)modified : File.TimeLastModified;
        }

        /// <summary>The file's full URL: the destination key of the run's imported items (TaskRunner.FileImportConditions finds them by
        /// DestinationLocation).</summary>
        public string SourcePath()
        {
            return GetUrl();
        }
    }
}
