// The upload checks TaskRunner.FileImportConditions (and TaskRunner.ImportProcess, which restores the limit) asks the server service client
// (_x64updater, 018's SPMetadataRemoteUpdater) for, missing from the first commit: the web application's blocked file
// types and maximum upload size, and raising that size for a large file. No operation of the program's server services
// (036/037) serves them, and SharePoint's client library tells neither, so the answers are the ones the callers take
// as "nothing to do": no type is blocked, no limit is known (0 skips the size check), and the limit is not changed
// (a message, not the empty answer the caller takes as done). A file the server refuses fails its upload, which the
// upload step logs.
using Pelvera.XPlica.Exporting.SOM;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    internal static class UploadLimitExtensions
    {
        /// <summary>The file extensions (without the dot) the server refuses: none known.</summary>
        internal static string[] BlockedFileTypeList(this SPMetadataRemoteUpdater updater)
        {
            return new string[0];
        }

        /// <summary>The web application's maximum upload size in MB; 0 when not known.</summary>
        internal static int MaximumFileUploadLimit(this SPMetadataRemoteUpdater updater)
        {
            return 0;
        }

        /// <summary>Sets the web application's maximum upload size; empty when done, else why not.</summary>
        internal static string SetMaximumFileUploadLimit(this SPMetadataRemoteUpdater updater, int limit)
        {
            return ApplicationStringConstants.SetUploadLimitFailed;
        }
    }
}
