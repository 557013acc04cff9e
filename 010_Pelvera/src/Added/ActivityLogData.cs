// Records of the importer's activity logs (missing from the first commit), written from TaskRunner, which fills one
// per processed entry and writes it as a row of the activity log, the error activity log and the move log.
using System;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>One row of the run's activity log (TaskRunner.ActivityTracking TrackProcess writes its fields in this order).</summary>
    public class ActivityLogData
    {
        public DateTime ActivtyDate { get; set; } = DateTime.Now;
        /// <summary>The position of the entry in the task's source list.</summary>
        public int EntryIndex { get; set; }
        /// <summary>True for an entry of the task itself, false for a file or folder found below one.</summary>
        public bool IsEntry { get; set; }
        public string SourcePath { get; set; } = string.Empty;
        public string DestinationPath { get; set; } = string.Empty;
        public string Version { get; set; } = string.Empty;
        public string FileVersion { get; set; } = string.Empty;
        /// <summary>The size of the file in bytes.</summary>
        public double Size { get; set; }
        /// <summary>The size of an entry with all the files below it.</summary>
        public double SourceSize { get; set; }
        public int FilesCount { get; set; }
        public int FoldersCount { get; set; }
        public FolderTraversalOption FolderImportOption { get; set; }
        /// <summary>The code of the result (an ActivityResult, FileTransferStatusCode or XPlicaErrorType value).</summary>
        public int Result { get; set; }
        public string Status { get; set; } = string.Empty;
        public string Remarks { get; set; } = string.Empty;
        public string Info { get; set; } = string.Empty;
    }

    /// <summary>One row of an earlier run's activity log, read back to move the files it names (TaskRunner.MoveProcess).</summary>
    public class ItemActivityDetails
    {
        public int EntryIndex { get; set; }
        public string SourcePath { get; set; } = string.Empty;
        public int Result { get; set; }
        public string Status { get; set; } = string.Empty;
        public string Remarks { get; set; } = string.Empty;
        public string Info { get; set; } = string.Empty;
    }

    /// <summary>Which part of a source folder is imported. The whole tree is the default (TaskRunner.ImportProcess traverses a
    /// folder's files and subfolders for the default value).</summary>
    public enum FolderTraversalOption
    {
        AllFilesAndFolders,
        None,
        TopFolderOnly,
        TopLevelFilesOnly,
        FilesOnly,
        FoldersOnly
    }
}
