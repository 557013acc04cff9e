// A target file in the runner's metadata-update pass (missing from the first commit), written from TaskRunner.FileAndUpdateProcess:
// Update writes the field values staged for an uploaded file to its list item (SetProcessMetadata) before it checks the
// file in, and FileProcess names the holder of a file whose upload was blocked (LockedBy). Over SharePoint's client
// library (in this build the stand-in in stubs/Microsoft.SharePoint.Client).
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Lists
{
    public partial class RemoteFile
    {
        /// <summary>Writes the field values staged for the file (SetMetaDataIgnore and its kin) to its list item: as a new
        /// version when <paramref name="createVersion"/>, else over the current version (the task suppresses versions).
        /// The comment (<paramref name="versionTag"/>) goes with the check-in that the caller makes next.</summary>
        public bool SetProcessMetadata(bool createVersion, string versionTag)
        {
            if (_stagedValues.Count == 0)
                return true;
            WriteStagedValues(false, createVersion);
            return true;
        }

        /// <summary>The login name of the user who holds the file (its check-out or lock); empty when no one does.</summary>
        public string LockedBy()
        {
            if (!Exists)
                return string.Empty;
            SP.User user = File.LockedByUser;
            if (user == null)
                return string.Empty;
            ClientContext.Load(user);
            ClientContext.ExecuteQuery();
            return user.LoginName ?? string.Empty;
        }
    }
}
