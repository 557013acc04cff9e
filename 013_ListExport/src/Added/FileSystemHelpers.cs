// Missing file helpers of the list exporter's metadata writers (FileSystemHelpers): files and folders of the
// export location, opened for writing.
using System.IO;
using System.Text;

namespace FileSystemHelpers
{
    internal static class FileHelper
    {
        /// <summary>The data file stream a writer keeps open between rows; closed by the writer that ends the file.</summary>
        internal static Stream CloseIndividualDataFileStream;

        /// <summary>The stream OpenFile last opened (the same shared stream as CloseIndividualDataFileStream).</summary>
        internal static Stream CurrentStream
        {
            get { return CloseIndividualDataFileStream; }
            set { CloseIndividualDataFileStream = value; }
        }

        /// <summary>Opens a file for writing and keeps it as the current stream.</summary>
        internal static FileStream OpenFile(string path, FileMode mode)
        {
            FileStream stream = OpenAsFileStream(path, mode);
            CurrentStream = stream;
            return stream;
        }

        internal static StreamWriter CreateFileWriter(string path, bool append, Encoding encoding)
        {
            return OpenAsStreamWriter(path, append, encoding);
        }

        internal static void DeleteFile(string path)
        {
            File.Delete(path);
        }

        internal static void SetCreationTime(string path, System.DateTime time)
        {
            File.SetCreationTime(path, time);
        }

        internal static void SetLastWriteTime(string path, System.DateTime time)
        {
            File.SetLastWriteTime(path, time);
        }

        internal static bool FileExists(string path)
        {
            return File.Exists(path);
        }

        internal static bool DirectoryExists(string path)
        {
            return Directory.Exists(path);
        }

        internal static bool Exists(string path)
        {
            return File.Exists(path);
        }

        internal static bool wf(string path)
        {
            return File.Exists(path);
        }

        internal static void Delete(string path)
        {
            File.Delete(path);
        }

        internal static void JDuol(string path)
        {
            File.Delete(path);
        }

        internal static string GetFullPath(string path)
        {
            return Path.GetFullPath(path);
        }

        internal static string vx(string path)
        {
            return Path.GetFullPath(path);
        }

        /// <summary>The size of a file in bytes.</summary>
        internal static double GetFileSize(string path)
        {
            return new FileInfo(path).Length;
        }

        internal static StreamWriter OpenAsStreamWriter(string path, bool append, Encoding encoding)
        {
            return new StreamWriter(path, append, encoding);
        }

        /// <summary>A writer on the file; with checkForFile an existing file is appended to, else it is replaced.</summary>
        internal static StreamWriter CreateSreamWriter(string path, bool checkForFile, Encoding encoding)
        {
            return new StreamWriter(path, checkForFile && File.Exists(path), encoding);
        }

        internal static FileStream OpenFileStream(string path, FileMode mode)
        {
            return OpenAsFileStream(path, mode);
        }

        internal static FileStream OpenAsFileStream(string path, FileMode mode)
        {
            return new FileStream(path, mode, mode == FileMode.Append ? FileAccess.Write : FileAccess.ReadWrite);
        }
    }

    internal static class DirectoryHelper
    {
        internal static bool DirectoryExists(string path)
        {
            return Directory.Exists(path);
        }

        internal static void CreateDirectory(string path)
        {
            Directory.CreateDirectory(path);
        }

        internal static bool Exists(string path)
        {
            return Directory.Exists(path);
        }

        internal static bool wl(string path)
        {
            return Directory.Exists(path);
        }

        internal static void Create(string path)
        {
            Directory.CreateDirectory(path);
        }

        internal static void EnsureDirectory(string path)
        {
            Directory.CreateDirectory(path);
        }

        internal static void SetCreationTime(string path, System.DateTime time)
        {
            Directory.SetCreationTime(path, time);
        }

        internal static void wn(string path, System.DateTime time)
        {
            Directory.SetCreationTime(path, time);
        }

        internal static void wo(string path, System.DateTime time)
        {
            Directory.SetLastWriteTime(path, time);
        }
    }
}
