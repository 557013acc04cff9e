// The capture of a video set's version under the call form TaskRunner.FileImportProcess (CaptureVideoSet) uses, missing from the first
// commit: the runner hands the library and its web, the server service's client (018's SPMetadataRemoteUpdater) takes
// the library's id; the server service's CaptureDocumentSetVersion (037) takes a version of the document set (a video
// set is one) at the folder's URL.
using Pelvera.SharePoint.Lists;
using Pelvera.XPlica.Exporting.SOM;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    internal static class VideoSetVersionExtensions
    {
        /// <param name="list">The library that holds the set.</param>
        /// <param name="web">The library's web (the service's client is already bound to it).</param>
        /// <param name="relativeFolderUrl">The set's folder (server-relative).</param>
        /// <param name="isMajor">Whether the version taken is a major one.</param>
        /// <param name="errorDescription">Why no version was taken, when the service fails.</param>
        internal static void CaptureDocumentSetVersion(this SPMetadataRemoteUpdater updater, List list, TargetWeb web, string relativeFolderUrl, bool isMajor, string comment, ref string errorDescription)
        {
            updater.CaptureDocumentSetVersion(list.Id, relativeFolderUrl, isMajor, comment, ref errorDescription);
        }
    }
}
