using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Pelvera.Dockit.Importing.Model.IO
{
    /// <summary>
    /// File helpers of the importer model (counting and sizing a source for the inventory); missing from the
    /// first commit, written from their callers (ItemsToImport).
    /// </summary>
    public static class File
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

        /// <summary>The folder that holds the file.</summary>
        public static string GetDirectoryName(string path)
        {
            return System.IO.Path.GetDirectoryName(path);
        }
    }

    /// <summary>
    /// Folder helpers of the importer model; missing from the first commit, written from their callers.
    /// </summary>
    public static class Directory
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
    }
}
