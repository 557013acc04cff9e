// The file-system properties of a source file read into a property bag (missing from the first commit): the runner's
// (TaskRunner.FileOperations FetchFileOwnerValue) fallback for a path that the FileInfo route does not open, which reads the owner
// from the bag under Names.NT_FSO_FILE_OWNER.
using System.Collections.Generic;
using System.Security.AccessControl;
using System.Security.Principal;
using Pelvera.Dockit.Importing.ProcessManagement;

namespace Pelvera.Dockit.Importing.Model.IO
{
    public static partial class File
    {
        /// <summary>The properties of a file or folder that the runner reads by name: its owner's account.</summary>
        public static Dictionary<string, string> GetSpecificFileProperties(string path)
        {
            FileSystemSecurity security = System.IO.Directory.Exists(path)
                ? System.IO.Directory.GetAccessControl(path, AccessControlSections.Owner)
                : System.IO.File.GetAccessControl(path, AccessControlSections.Owner);
            var properties = new Dictionary<string, string>();
            properties[Names.NT_FSO_FILE_OWNER] = security.GetOwner(typeof(NTAccount)).Value;
            return properties;
        }
    }
}
