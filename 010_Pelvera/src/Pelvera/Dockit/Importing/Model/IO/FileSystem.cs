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
    }
}
