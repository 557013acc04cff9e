using System;
using System.IO;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.DocKIT.AllList.Updating
{
    /// <summary>
    /// The import-documents route of UpdateRunner (missing from the first commit): each row of the lookup
    /// file, which doubles as batch file, names a file on disk that is copied into the library and then
    /// given the row's metadata. Carried over from TaskRunnerCore.4 (the route) and ImportManager (the copy);
    /// each member names its source.
    /// </summary>
    public partial class UpdateRunner
    {
        /// <summary>
        /// The task type of a document import (TaskRunnerCore.4 Localization.ImportDocuments; string-table
        /// placeholder per BUILD.md).
        /// </summary>
        public const string ImportDocuments = nameof(ImportDocuments);

        /// <summary>
        /// The lookup file's column that holds the disk path of the row's file (ImportManager
        /// FileOrFolderPath; string-table placeholder per BUILD.md).
        /// </summary>
        public const string FileOrFolderPath = nameof(FileOrFolderPath);

        /// <summary>
        /// A document import whose rows come from the lookup file (TaskRunnerCore.4 UpdateProcess:
        /// _taskType == ImportDocuments &amp;&amp; IsBatchFileUsedAsLookupFile), or a folder task, whose rows are
        /// the files of its source folder (UpdateRunner.FolderActions).
        /// </summary>
        private bool IsDocumentImport
        {
            get { return (_taskType == ImportDocuments && _taskSettings.IsBatchFileUsedAsLookupFile) || IsFolderAction; }
        }

        /// <summary>
        /// Copies the row's disk file into the library as the item's file (ImportManager.UploadSingleFile):
        /// empty on success, with fileSize the file's length, else the failure text naming the file. A missing
        /// file returns its quoted path.
        /// </summary>
        private string UploadSourceFile(RemoteItem lookupFile, out double fileSize)
        {
            string retValString = string.Empty;
            fileSize = 0;
            FileInfo oFile = null;
            try
            {
                oFile = new FileInfo(_currentRow[FileOrFolderPath].ToString().Trim());
                if (oFile.Exists)
                {
                    using (FileStream fs = System.IO.File.Open(oFile.FullName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                    {
                        fileSize = fs.Length;
                        retValString = lookupFile.UploadFile(oFile.Name, fs);
                    }
                    if (!string.IsNullOrEmpty(retValString))
                    {
                        // The file name is appended so that the remarks show which file failed.
                        retValString = string.Concat(retValString, " (", oFile.Name, ")");
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.FromClientIDBatchUpdatingErrorLog, MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.UpdatingFile, new object[] { retValString, oFile.FullName });
                    }
                }
                else
                {
                    retValString = string.Concat("\"", oFile.FullName, "\"");
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.FromClientIDBatchUpdatingErrorLog, MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.UpdatingFile, oFile.FullName);
                }
            }
            catch (Exception ex)
            {
                retValString = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.FromClientIDBatchUpdatingErrorLog, MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.UpdatingFile, ex.Message);
            }
            return retValString;
        }
    }
}
