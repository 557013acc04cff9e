// The document-set version capture under the call forms of the runner (missing from the first commit): TaskRunner.ImportProcess
// hands the server service's client the folder's document set and its library id, TaskRunner.FolderProcess the library and its id
// (as 018's runners hand it the list and its id). The server service (SPMetadataUpdaterService.CaptureDocumentSetVersion
// of parts 036/037) takes the library id and the folder's URL; the first argument only names the document set.
using System;
using Pelvera.SharePoint.Lists;
using Pelvera.XPlica.Exporting.SOM;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public static class DocumentSetVersionExtensions
    {
        public static void CaptureDocumentSetVersion(this SPMetadataRemoteUpdater updater, DocumentSetDetails documentSet, Guid listId, string relativeFolderUrl, bool isMajor, string comment, ref string errorDescription)
        {
            updater.CaptureDocumentSetVersion(listId, relativeFolderUrl, isMajor, comment, ref errorDescription);
        }

        public static void CaptureDocumentSetVersion(this SPMetadataRemoteUpdater updater, List list, Guid listId, string relativeFolderUrl, bool isMajor, string comment, ref string errorDescription)
        {
            updater.CaptureDocumentSetVersion(listId, relativeFolderUrl, isMajor, comment, ref errorDescription);
        }
    }
}
