using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Pelvera.Dockit.Importing.Model.IO
{
    /// <summary>
    /// File helpers of the importer model (counting and sizing a source for the inventory); missing from the
    /// first commit, written from their callers (ItemsToImport).
    /// </summary>
    public static partial class File
    {
        /// <summary>
        /// The files under a folder, with their total size in bytes.
        /// </summary>
        public static List<string> GetFiles(string path, SearchOption searchOption, out long contentSize)
        {
            var files = new DirectoryInfo(path).GetFiles("*", searchOption);
            contentSize = files.Sum(f => f.Length);
            return files.Select(f => f.FullName).ToList();
        }

        /// <summary>
        /// A byte count as text in the largest unit that keeps it at one or more (bytes, KB, MB, GB, TB).
        /// </summary>
        public static string StrFormatByteSize(long size)
        {
            string[] units = { "bytes", "KB", "MB", "GB", "TB" };
            double value = size;
            int unit = 0;
            while (value >= 1024 && unit < units.Length - 1)
            {
                value /= 1024;
                unit++;
            }
            return unit == 0 ? size + " " + units[0] : value.ToString("0.##", System.Globalization.CultureInfo.CurrentCulture) + " " + units[unit];
        }

        public static long GetFileLength(string path)
        {
            return new FileInfo(path).Length;
        }

        // The runner's (TaskRunner) file helpers. The longPath forms list a folder whose path is past the platform's
        // path limit; System.IO lists such paths itself here, so both forms read the folder the same way.
        public static List<string> GetFiles(string path, SearchOption searchOption, bool longPath, out long contentSize)
        {
            return GetFiles(path, searchOption, out contentSize);
        }

        public static bool Exists(string path)
        {
            return System.IO.File.Exists(path);
        }

        /// <summary>A file that the system marks as its own (skipped by the import).</summary>
        public static bool IsSystemFile(string path)
        {
            return (System.IO.File.GetAttributes(path) & FileAttributes.System) == FileAttributes.System;
        }

        /// <summary>The file's name, with or without its extension.</summary>
        public static string Name(string path, bool withExtension)
        {
            return withExtension ? System.IO.Path.GetFileName(path) : System.IO.Path.GetFileNameWithoutExtension(path);
        }

        /// <summary>The file's extension with its dot (TaskRunner.FileImportConditions fills the rule table's extension column with it).</summary>
        public static string Extention(string path)
        {
            return System.IO.Path.GetExtension(path);
        }

        /// <summary>The dates, size and name of a file or folder (TaskRunner.FileImportConditions, FolderImportConditions fill the rule table with them; a folder
        /// has no length).</summary>
        public static FileContentProperties GetFileProperties(string path)
        {
            FileSystemInfo info = System.IO.Directory.Exists(path) ? new DirectoryInfo(path) : new FileInfo(path);
            return new FileContentProperties
            {
                CreationTime = info.CreationTime,
                LastWriteTime = info.LastWriteTime,
                LastAccessTime = info.LastAccessTime,
                FileLength = info is FileInfo file ? file.Length : 0,
                FileName = info.Name
            };
        }

        /// <summary>The folder that holds the file.</summary>
        public static string GetDirectoryName(string path)
        {
            return System.IO.Path.GetDirectoryName(path);
        }
    }

    /// <summary>
    /// Folder helpers of the importer model; missing from the first commit, written from their callers.
    /// </summary>
    public static partial class Directory
    {
        public static List<string> GetFolders(string path, SearchOption searchOption)
        {
            return System.IO.Directory.GetDirectories(path, "*", searchOption).ToList();
        }

        // The runner's (TaskRunner) folder helpers; the longPath form as File.GetFiles'.
        public static List<string> GetFolders(string path, SearchOption searchOption, bool longPath)
        {
            return GetFolders(path, searchOption);
        }

        public static bool Exists(string path)
        {
            return System.IO.Directory.Exists(path);
        }

        public static void CreateDirectory(string path)
        {
            System.IO.Directory.CreateDirectory(path);
        }

        public static void Delete(string path)
        {
            System.IO.Directory.Delete(path);
        }

        // The runner's (TaskRunner.MoveProcess) form with the recursive flag.
        public static void Delete(string path, bool recursive)
        {
            System.IO.Directory.Delete(path, recursive);
        }

        /// <summary>The folder's own name (its last segment): the name it gets at the destination.</summary>
        public static string GetDirectoryName(string path)
        {
            return System.IO.Path.GetFileName(path);
        }

        /// <summary>A folder that the system marks as its own (skipped by the import).</summary>
        public static bool IsSystemDirectory(string path)
        {
            return (new DirectoryInfo(path).Attributes & FileAttributes.System) == FileAttributes.System;
        }

        /// <summary>Whether the path is past the longest path that the Windows file functions take (MAX_PATH).</summary>
        public static bool IsExitsPathMaxLimit(string path)
        {
            return path.Length >= MaxPath;
        }

        private const int MaxPath = 260;

        public static bool IsDirectoryContentsEmpty(string path)
        {
            return !System.IO.Directory.EnumerateFileSystemEntries(path).Any();
        }
    }

    /// <summary>Path parts of the runner (TaskRunner): the separator of the destination's URLs.</summary>
    public static class Path
    {
        public const string Separator2 = "/";
        /// <summary>The separator of the source's local paths (TaskRunner.MoveProcess ends and joins folder paths with it).</summary>
        public const string SeparatorChar = "\\";
    }

    /// <summary>Opening and moving the source's files by their full paths (TaskRunner.FileImportProcess opens the file to upload, TaskRunner.MoveProcess
    /// moves imported files after the run).</summary>
    public static class LongPathReader
    {
        public static FileStream Open(string path, FileMode mode, FileAccess access, FileShare share, int bufferSize, System.IO.FileOptions options)
        {
            return new FileStream(path, mode, access, share, bufferSize > 0 ? bufferSize : 4096, options);
        }

        public static void Move(string sourcePath, string destinationPath)
        {
            System.IO.File.Move(sourcePath, destinationPath);
        }
    }

    /// <summary>What GetFileProperties reads of a file or folder.</summary>
    public class FileContentProperties
    {
        public DateTime CreationTime { get; set; }
        public DateTime LastWriteTime { get; set; }
        public DateTime LastAccessTime { get; set; }
        public long FileLength { get; set; }
        public string FileName { get; set; }
    }
}
