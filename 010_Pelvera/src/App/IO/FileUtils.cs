/*
 * Wraps file-system queries for a Windows application. Paths at or beyond
 * NativeMethods.MaxDirectoryPath characters go through Win32 calls in NativeMethods on paths made
 * by LongPathNative.ToExtendedPath, and shorter paths use System.IO. Many public methods catch
 * exceptions, write them to ErrorLog.ActiveErrorLogWriter and return a default such as 0, an empty
 * string, an empty list or the input path instead of throwing. GetNormalizedPath relies on
 * GetParentPath and, for network shares, ConcateNetworkShortPath to swap a long folder path for
 * its GetShortPathName form. The ListFiles overloads wrap LongPathNative.EnumerateDirectory and,
 * for AllDirectories, walk the folders returned by FileSystemHelper. DirectoryProperties carries
 * the dates, names and size that GetFileDetails copies from one FindFirstFile result.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using g;

namespace App.IO
{
    /// <summary>
    /// Holds no fields, so calls share no state and can come in any order. In most methods a length
    /// test against NativeMethods.MaxDirectoryPath decides whether the native or the System.IO
    /// route is taken.
    /// </summary>
    public static class FileHelper
    {
        public static string FormatByteSize(long FileSize)
        {
            // The 11-character capacity is passed as the buffer size, so StrFormatByteSize must
            // fit its text, terminator included, into that buffer, and the builder returns what it
            // wrote.
            System.Text.StringBuilder StrBuilder = new System.Text.StringBuilder(11);
            NativeMethods.StrFormatByteSize(FileSize, StrBuilder, StrBuilder.Capacity);
            return StrBuilder.ToString();
        }

        /// <summary>
        /// Divides by 1024 and returns 0 for zero or negative input, e.g. 1536 gives 1.5 and -10
        /// gives 0.
        /// </summary>
        public static double BytesToKilobytes(long FileSize)
        {
            double FileDoubleSize;
            FileDoubleSize = Convert.ToDouble(FileSize);
            if (FileDoubleSize <= 0)
            {
                return 0;
            }
            return FileDoubleSize / 1024;
        }

        /// <summary>
        /// Determines whether the specified file path is system file or not.
        /// </summary>
        /// <param name="FilePath">The file path.</param>         
        /// <returns>
        /// 	<c>true</c> if specified file path is system file; otherwise, <c>false</c>.
        /// </returns>
        public static bool IsSystemFile(string FilePath)
        {

            // Long paths read attributes with the native GetFileAttributes on the extended path
            // and return at once, so this branch never reaches the logging below.
            if (FilePath.Length >= NativeMethods.MaxDirectoryPath)
            {
                FileAttributes Fa;
                Fa = NativeMethods.GetFileAttributes(LongPathNative.ToExtendedPath(FilePath));
                return Fa.HasFlag(System.IO.FileAttributes.System);
            }

            bool IsSystem = false;

            // An empty or whitespace-only path leaves IsSystem false, so it is reported as not a
            // system file and nothing is logged.
            if (FilePath != null && FilePath.Trim() != string.Empty)
            {
                System.IO.FileInfo FileDetails = null;
                try
                {
                    FileDetails = new System.IO.FileInfo(FilePath);
                    IsSystem = (FileDetails.Attributes & System.IO.FileAttributes.System) == System.IO.FileAttributes.System;
                }
                catch (Exception)
                {
                    // Any exception while building FileInfo or reading its attributes counts as a
                    // system file, so an unreadable path returns true.
                    IsSystem = true;
                }
                finally
                {
                    FileDetails = null;
                }
            }

            // Each path reported true here, whether from its System attribute or from a failure,
            // is logged together with the path.
            if (IsSystem)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.bot(), FilePath);
            }

            return IsSystem;
        }

        /// <summary>
        /// Gets the name of the file.
        /// </summary>
        /// <param name="FilePath">The file path.</param>
        /// <param name="WithExtension">if set to <c>true</c> [with extension].</param>
        /// <returns>Returns the file name</returns>
        public static string GetFileNameOnly(string FilePath, bool WithExtension)
        {
            // Stays empty if an exception occurs, for example on a null FilePath, so callers get
            // an empty string, not an exception.
            string FileName = string.Empty;
            try
            {
                if (WithExtension)
                {
                    // Takes the text after the last backslash. With no backslash LastIndexOf gives
                    // -1 and +1 makes it 0, so "report.txt" is kept whole. Only '\\' counts as a
                    // separator, so a path written with '/' comes back whole.
                    FileName = FilePath.Substring(FilePath.LastIndexOf('\\') + 1);
                }
                else
                {
                    FileName = FilePath.Substring(FilePath.LastIndexOf('\\') + 1);
                    // A name with no dot is returned whole; for "a\b.c.txt" the result
                    // is "b.c".
                    FileName = FileName.LastIndexOf('.') >= 0 ? FileName.Substring(0, FileName.LastIndexOf('.')) : FileName;
                }
            }
            catch (Exception)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.љ(), FilePath);
            }
            return FileName;
        }

        /// <summary>
        /// Gets the name of the folder.
        /// </summary>
        /// <param name="FilePath">The file path.</param>
        /// <returns>
        /// Returns the folder name
        /// </returns>
        public static string GetFolderName(string FilePath)
        {
            string ParentName = string.Empty;
            try
            {
                // Keeps the text after the last backslash, so "C:\\a\\b" gives "b", and a path
                // ending in a backslash gives an empty string.
                ParentName = FilePath.Substring(FilePath.LastIndexOf('\\') + 1);
                ParentName = ParentName.Substring(ParentName.LastIndexOf('\\') + 1);
            }
            catch (Exception Ex)
            {
                // The log gets both the path and the exception message. ParentName keeps its last
                // assigned value, empty for a null path.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.dbg(), new object[] { FilePath, Ex.Message });
            }

            return ParentName;
        }

        /// <summary>
        /// Gets the normalized path.
        /// </summary>
        /// <param name="LongPath">The long path.</param>
        /// <returns>Returns normalized file path</returns>
        public static string GetNormalizedPath(string LongPath)
        {
            try
            {
                // Paths shorter than NativeMethods.MaxDirectoryPath are returned unchanged. Only
                // longer ones are shortened.
                if (LongPath.Length >= NativeMethods.MaxDirectoryPath)
                {
                    string ShortPath = string.Empty;
                    string Buffer = string.Empty;
                    string LastFolder = string.Empty;
                    // Uri decides whether the path is a network share. A string Uri cannot parse
                    // throws here, goes to the catch below, and LongPath is returned.
                    bool IsUnc = new System.Uri(LongPath).IsUnc;

                    if (IsUnc)
                    {

                        // For UNC paths only the folder part, from GetParentPath, is handed to
                        // ConcateNetworkShortPath. The file name is added back later.
                        ShortPath = ConcateNetworkShortPath(GetParentPath(LongPath), Buffer);
                    }
                    else
                    {
                        // Local folders are converted with LongPathNative.ToExtendedPath before
                        // shortening. The result is trimmed by four characters further down, which
                        // expects that form to begin with a four-character prefix.
                        ShortPath = LongPathNative.ToExtendedPath(GetParentPath(LongPath));
                    }

                    // The file name is kept in its long form and appended after the shortened
                    // folder.
                    string FileName = Path.GetFileName(LongPath);

                    // Called first with a null buffer and size 0 to learn the needed length, then
                    // again with a buffer of that size. A 0 result means failure and leads to the
                    // error branch.
                    uint ShortPathLength = NativeMethods.GetShortPathName(ShortPath, null, 0);
                    if (ShortPathLength > 0)
                    {
                        char[] CharShortPath = new char[ShortPathLength];
                        NativeMethods.GetShortPathName(ShortPath, CharShortPath, CharShortPath.Length);
                        ShortPath = new string(CharShortPath);
                        // The buffer was sized to include the terminating null, so the last null
                        // character is cut off before the name is appended.
                        int nullId = ShortPath.LastIndexOf('\0');
                        if (nullId > -1)
                        {
                            ShortPath = ShortPath.Remove(nullId);
                        }
                        if (!IsUnc)
                        {
                            // Drops the four leading characters of the shortened extended folder.
                            // GetParentPath keeps the trailing separator, so FileName is joined
                            // without adding one.
                            LastFolder = ShortPath.Substring(4) + FileName;
                        }
                        else
                        {
                            LastFolder = ShortPath + FileName;
                        }
                        return LastFolder;
                    }
                    else
                    {
                        // The last Win32 error is read straight after the failed call so that the
                        // log shows its cause. Control then falls through and LongPath is returned
                        // unchanged.
                        int ErrorCode = Marshal.GetLastWin32Error();
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.dag(), Resources.Messages.dbf(), new Win32Exception(ErrorCode).Message);
                    }
                }
                else
                {
                    return LongPath;
                }
            }
            catch (Exception Ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.dag(), Resources.Messages.dal(), Ex.Message);
            }
            // Reached after a failed short-name lookup or any exception, so the caller gets the
            // original long path back.
            return LongPath;
        }

        /// <summary>
        /// Gets the size of the file.
        /// </summary>
        /// <param name="FilePath">The file path.</param>
        /// <returns>Returns file size</returns>
        public static long GetFileSize(string FilePath)
        {
            long Len = 0;
            try
            {
                // Long paths query FindFirstFile on the extended path. Shorter paths use FileInfo
                // and switch to the same native query if FileInfo throws PathTooLongException.
                if (FilePath.Length >= NativeMethods.MaxDirectoryPath)
                {
                    NativeMethods.FileInformation Wfad;
                    using (NativeMethods.NativeFileHandle Handle = NativeMethods.FindFirstFile(LongPathNative.ToExtendedPath(FilePath), out Wfad))
                    {
                        // The last error is captured before anything else runs so that an invalid
                        // handle can be logged with its cause. The method then returns 0.
                        int ErrorCode = Marshal.GetLastWin32Error();
                        if (Handle.IsInvalid)
                        {
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.dbd(), new object[] { Resources.Messages.dbc(), new Win32Exception(ErrorCode).Message });
                            return 0;
                        }
                    }
                    {
                        // Wfad was filled through the out parameter, so its fields stay readable
                        // after the using block has closed the search handle. LargeFileVal takes
                        // the low part and SmallFileVal the high part.
                        long LargeFileVal = Wfad.nFileSizeLow;
                        long SmallFileVal = Wfad.nFileSizeHigh;

                        if (LargeFileVal < 0)
                        {
                            // A negative low part means the unsigned 32-bit value went negative as
                            // a long, so adding SizeHighMultiplier brings it back into range; the high part is
                            // scaled by SizeHighMultiplier.
                            Len = NativeMethods.SizeHighMultiplier * SmallFileVal + (NativeMethods.SizeHighMultiplier + LargeFileVal);
                        }
                        else
                        {
                            // The high part is shifted into the upper 32 bits. For example, high 1
                            // and low 5 give 4294967296 + 5 = 4294967301.
                            Len = (SmallFileVal << 32) + LargeFileVal;
                        }
                        return Len;
                    }
                }
                else
                {
                    System.IO.FileInfo Info;
                    try
                    {
                        // FileInfo.Length throws for a missing file or a directory. Such errors
                        // reach the generic catch below, are logged, and the method returns 0.
                        Info = new System.IO.FileInfo(FilePath);
                        Len = Info.Length;
                        return Len;
                    }
                    catch (System.IO.PathTooLongException)
                    {
                        // Same native fallback as the long-path branch, used when FileInfo rejects
                        // a path shorter than MaxDirectoryPath as too long.
                        NativeMethods.FileInformation Wfad;
                        NativeMethods.NativeFileHandle Handle;
                        using (Handle = NativeMethods.FindFirstFile(LongPathNative.ToExtendedPath(FilePath), out Wfad))
                        {
                            int ErrorCode = Marshal.GetLastWin32Error();
                            if (Handle.IsInvalid)
                            {
                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.dbd(), new object[] { Resources.Messages.dbc(), new Win32Exception(ErrorCode).Message });
                                return 0;
                            }
                        }

                        long LargeFileVal = Wfad.nFileSizeLow;
                        long SmallFileVal = Wfad.nFileSizeHigh;

                        if (LargeFileVal < 0)
                        {
                            // Same rule as the long-path branch. For instance, a low part read
                            // back as -1 with high 0 gives SizeHighMultiplier - 1.
                            Len = NativeMethods.SizeHighMultiplier * SmallFileVal + (NativeMethods.SizeHighMultiplier + LargeFileVal);
                        }
                        else
                        {
                            Len = (SmallFileVal << 32) + LargeFileVal;
                        }
                        return Len;
                    }
                    catch (Exception Ex)
                    {
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.dbe(), Ex.Message);
                    }
                }
            }
            catch (Exception Ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.dbd(), Ex.Message);
            }
            // Reached only after a logged failure, with Len still 0, the same value an empty file
            // returns.
            return Len;
        }

        /// <summary>
        /// Gets the date and size details.
        /// </summary>
        /// <param name="FilePath">The file path.</param>
        /// <returns>Returns the file date details</returns>
        public static DirectoryProperties GetFileDetails(string FilePath)
        {
            // Starts with DateTime.MinValue dates, empty strings and size 0. These remain if the
            // native query throws before they are set.
            DirectoryProperties FileDate = new DirectoryProperties();
            try
            {
                NativeMethods.FileInformation Wfad;
                // Always queries the extended path, whatever its length, unlike the methods above
                // that branch on MaxDirectoryPath.
                using (NativeMethods.NativeFileHandle Handle = NativeMethods.FindFirstFile(LongPathNative.ToExtendedPath(FilePath), out Wfad))
                {
                    int ErrorCode = Marshal.GetLastWin32Error();
                    if (Handle.IsInvalid)
                    {
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.dbb(), new object[] { Resources.Messages.dbc(), new Win32Exception(ErrorCode).Message });
                    }
                }

                long LargeFileVal = Wfad.nFileSizeLow;
                long SmallFileVal = Wfad.nFileSizeHigh;

                // Each FILETIME is rebuilt as one 64-bit value, the high word shifted up 32 bits
                // plus the low word, and DateTime.FromFileTime turns it into local time.
                FileDate.CreationTime = DateTime.FromFileTime(((long)Wfad.ftCreationTime.dwHighDateTime << 32) + Wfad.ftCreationTime.dwLowDateTime);
                FileDate.LastAccessTime = DateTime.FromFileTime(((long)Wfad.ftLastAccessTime.dwHighDateTime << 32) + Wfad.ftLastAccessTime.dwLowDateTime);
                FileDate.ModifyTime = DateTime.FromFileTime(((long)Wfad.ftLastWriteTime.dwHighDateTime << 32) + Wfad.ftLastWriteTime.dwLowDateTime);
                // FileAttributes is given cFileName and FileSharingStatus is given
                // cAlternateFileName from the find data.
                FileDate.FileAttributes = Wfad.cFileName;
                FileDate.FileSharingStatus = Wfad.cAlternateFileName;

                long Len = 0;
                // Size is assembled exactly as in GetFileSize and stored in FileSize.
                if (LargeFileVal < 0)
                {
                    Len = NativeMethods.SizeHighMultiplier * SmallFileVal + (NativeMethods.SizeHighMultiplier + LargeFileVal);
                }
                else
                {
                    Len = (SmallFileVal << 32) + LargeFileVal;
                }
                FileDate.FileSize = Len;
            }
            catch (Exception Ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.dbb(), new object[] { Resources.Messages.dbc(), Ex.Message });
            }
            return FileDate;
        }



        public static System.Collections.Generic.Dictionary<string, string> GetShellProperties(string FilePath)
        {
            // Trims spaces and trailing backslashes so that the last segment is the item name. For
            // example, "C:\\data\\docs\\" gives FolderName "docs" and parent "C:\\data". The path
            // must contain a backslash, or Substring(0, -1) throws to the caller.
            FilePath = FilePath.Trim().TrimEnd('\\');
            string FolderName = FilePath.Substring((FilePath.LastIndexOf('\\') + 1));
            string ParentFolderPath = FilePath.Substring(0, FilePath.LastIndexOf('\\'));
            // Creates the Shell COM object from a CLSID string kept in resources and opens the
            // parent folder as a Shell32 namespace.
            Shell32.Shell Shl = (Shell32.Shell)Activator.CreateInstance(Type.GetTypeFromCLSID(new Guid(Resources.Messages.daz())));
            Shell32.Folder Fldr = Shl.NameSpace(ParentFolderPath);

            System.Collections.Generic.Dictionary<string, string> FileProperties = new System.Collections.Generic.Dictionary<string, string>();
            int i = 0;
            // GetDetailsOf with a null item returns column headers. Headers are read by index
            // until the first empty one, capped at 32767, so i ends as the column count that
            // bounds the detail loop below.
            for (i = 0; i < 32767; i++)
            {
                string name = Fldr.GetDetailsOf(null, i);
                if (string.IsNullOrEmpty(name))
                {
                    break;
                }
                // Header names must be distinct, because Dictionary.Add throws on a repeat and
                // this loop has no catch.
                FileProperties.Add(name, string.Empty);
            }
            foreach (Shell32.FolderItem2 item in Fldr.Items())
            {
                // Items are matched by exact, case-sensitive name. If none matches, the dictionary
                // is returned with every value empty.
                if (FolderName == item.Name)
                {
                    for (int j = 0; j < i; j++)
                    {
                        try
                        {
                            // ElementAt(j) relies on the keys enumerating in the order they were
                            // added, so that key j lines up with column j.
                            string ColumnName = FileProperties.Keys.ElementAt(j);
                            FileProperties[ColumnName] = Fldr.GetDetailsOf(item, j);
                        }
                        catch (Exception Ex)
                        {
                            // A failing column is logged with its index and left empty, and the
                            // loop goes on to the next column.
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.dba(), new object[] { j, Ex.Message });
                        }
                    }
                    break;
                }
            }
            return FileProperties;
        }

        /// <summary>
        /// Lists the files.
        /// </summary>
        /// <param name="DirectoryPath">The directory path.</param>
        /// <returns>Returns the file collection</returns>
        public static System.Collections.Generic.List<string> ListFiles(string DirectoryPath)
        {
            // The fifth EnumerateDirectory argument is the include-file-size flag, as the overload
            // taking IncludeFileSize shows. This overload passes true and discards the count.
            System.Collections.Generic.List<string> FileCollection = new System.Collections.Generic.List<string>();
            long SearchCount = 0;
            try
            {
                FileCollection = LongPathNative.EnumerateDirectory(DirectoryPath, string.Empty, false, true, true, out SearchCount);
            }
            catch (Exception Ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.day(), Ex.Message);
            }
            return FileCollection;
        }

        /// <summary>
        /// Lists the files.
        /// </summary>
        /// <param name="DirectoryPath">The directory path.</param>
        /// <param name="SearchCount">The search count.</param>
        /// <returns>Returns the file collection</returns>
        public static System.Collections.Generic.List<string> ListFiles(string DirectoryPath, out long SearchCount)
        {
            // Same as the one-argument overload but with the size flag off. The count comes back
            // through SearchCount, which stays 0 if enumeration throws.
            System.Collections.Generic.List<string> FileCollection = new System.Collections.Generic.List<string>();
            SearchCount = 0;
            try
            {
                FileCollection = LongPathNative.EnumerateDirectory(DirectoryPath, string.Empty, false, true, false, out SearchCount);
            }
            catch (Exception Ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.day(), Ex.Message);
            }
            return FileCollection;
        }

        /// <summary>
        /// Lists the files.
        /// </summary>
        /// <param name="DirectoryPath">The directory path.</param>
        /// <param name="SearchQuery">The search query.</param>
        /// <param name="IncludeFileSize">if set to <c>true</c> [include file size].</param>
        /// <param name="SearchCount">The search count.</param>
        /// <returns>Returns the file collection</returns>
        public static System.Collections.Generic.List<string> ListFiles(string DirectoryPath, string SearchQuery, bool IncludeFileSize, out long SearchCount)
        {
            // SearchQuery and IncludeFileSize are passed straight through. On failure the list is
            // empty, SearchCount is 0, and the log records the directory with the message.
            System.Collections.Generic.List<string> FileCollection = new System.Collections.Generic.List<string>();
            SearchCount = 0;
            try
            {
                FileCollection = LongPathNative.EnumerateDirectory(DirectoryPath, SearchQuery, false, true, IncludeFileSize, out SearchCount);
            }
            catch (Exception Ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.day(), new object[] { DirectoryPath, Ex.Message });
            }
            return FileCollection;
        }

        /// <summary>
        /// Lists the files.
        /// </summary>
        /// <param name="DirectoryPath">The directory path.</param>
        /// <param name="SearchReturnType">Type of the search return.</param>
        /// <param name="IncludeFileSize">if set to <c>true</c> [include file size].</param>
        /// <param name="SearchCount">The search count.</param>
        /// <returns>Returns the file collection</returns>
        public static System.Collections.Generic.List<string> ListFiles(string DirectoryPath, System.IO.SearchOption SearchReturnType, bool IncludeFileSize, out long SearchCount)
        {
            // TopDirectoryOnly lists just DirectoryPath. AllDirectories also gets the folders from
            // FileSystemHelper.ListFiles and lists each one, adding their files after the
            // top-level ones.
            System.Collections.Generic.List<string> FileCollection = new System.Collections.Generic.List<string>();
            SearchCount = 0;
            try
            {
                long Count = 0;
                FileCollection.AddRange(LongPathNative.EnumerateDirectory(DirectoryPath, string.Empty, false, true, IncludeFileSize, out Count));
                if (SearchReturnType == System.IO.SearchOption.AllDirectories)
                {
                    System.Collections.Generic.List<string> CollectionFiles = new System.Collections.Generic.List<string>();
                    System.Collections.Generic.List<string> Subdirs = new System.Collections.Generic.List<string>();
                    long subCount = 0;
                    Subdirs = FileSystemHelper.ListFiles(DirectoryPath, string.Empty, System.IO.SearchOption.AllDirectories);
                    foreach (string subdir in Subdirs)
                    {
                        try
                        {
                            long cnt = 0;
                            // Each folder is listed with the four-argument overload. An error in
                            // one folder is logged there or here, and the remaining folders are
                            // still listed.
                            CollectionFiles.AddRange(ListFiles(subdir, string.Empty, IncludeFileSize, out cnt));
                            subCount = subCount + cnt;
                        }
                        catch (Exception Ex)
                        {
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.dax(), Ex.Message);
                        }
                    }
                    FileCollection.AddRange(CollectionFiles);
                    // The total is the top-level count plus the sum of the per-folder counts. For
                    // example, 3 top-level hits and folders with 2 and 4 give 9.
                    SearchCount = subCount = Count + subCount;
                }
                else
                {
                    SearchCount = Count;
                }

            }
            catch (Exception Ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.day(), Ex.Message);
            }
            return FileCollection;
        }

        /// <summary>
        /// Lists the files.
        /// </summary>
        /// <param name="DirectoryPath">The directory path.</param>
        /// <param name="SearchQuery">The search query.</param>
        /// <param name="SearchCount">The search count.</param>
        /// <returns>Returns the file collection</returns>
        public static System.Collections.Generic.List<string> ListFiles(string DirectoryPath, string SearchQuery, out long SearchCount)
        {
            System.Collections.Generic.List<string> FileCollection = new System.Collections.Generic.List<string>();
            SearchCount = 0;
            try
            {
                FileCollection = LongPathNative.EnumerateDirectory(DirectoryPath, SearchQuery, false, true, false, out SearchCount);
            }
            catch (Exception Ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.day(), Ex.Message);
            }
            return FileCollection;
        }

        /// <summary>
        /// Lists the files.
        /// </summary>
        /// <param name="DirectoryPath">The directory path.</param>
        /// <param name="SearchReturnType">Type of the search return.</param>
        /// <param name="SearchCount">The search count.</param>
        /// <returns>Returns the file collection</returns>
        public static System.Collections.Generic.List<string> ListFiles(string DirectoryPath, System.IO.SearchOption SearchReturnType, out long SearchCount)
        {
            // Mirrors the SearchOption overload above with file sizes off. Each folder is listed
            // through the three-argument query overload, and counts are summed the same way.
            System.Collections.Generic.List<string> FileCollection = new System.Collections.Generic.List<string>();
            SearchCount = 0;
            try
            {
                long Count = 0;
                FileCollection.AddRange(LongPathNative.EnumerateDirectory(DirectoryPath, string.Empty, false, true, false, out Count));
                if (SearchReturnType == System.IO.SearchOption.AllDirectories)
                {
                    System.Collections.Generic.List<string> CollectionFiles = new System.Collections.Generic.List<string>();
                    System.Collections.Generic.List<string> Subdirs = new System.Collections.Generic.List<string>();
                    long subCount = 0;
                    Subdirs = FileSystemHelper.ListFiles(DirectoryPath, string.Empty, System.IO.SearchOption.AllDirectories);
                    foreach (string subdir in Subdirs)
                    {
                        try
                        {
                            long cnt = 0;
                            CollectionFiles.AddRange(ListFiles(subdir, string.Empty, out cnt));
                            subCount = subCount + cnt;
                        }
                        catch (Exception Ex)
                        {
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.dax(), new object[] { DirectoryPath, Ex.Message });
                        }
                    }
                    FileCollection.AddRange(CollectionFiles);
                    SearchCount = subCount = Count + subCount;
                }
                else
                {
                    SearchCount = Count;
                }
            }
            catch (Exception Ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.day(), new object[] { DirectoryPath, Ex.Message });
            }
            return FileCollection;
        }
        #region Important

        /// <summary>
        /// Gets the parent folder path.
        /// </summary>
        /// <param name="FilePath">The file path.</param>
        /// <returns>Returns the folder path</returns>
        internal static string GetParentPath(string FilePath)
        {
            string strFolderPath = string.Empty;
            try
            {
                // Path.GetFileName gives the last segment, and the parent is everything before its
                // last occurrence, so the trailing separator is kept. For example, "C:\\a\\b.txt"
                // gives "C:\\a\\".
                string FileName = Path.GetFileName(FilePath);
                // A path ending in a separator has an empty file name, so an empty string is
                // returned.
                if (string.Empty != FileName)
                {
                    int Index = FilePath.LastIndexOf(FileName);
                    strFolderPath = FilePath.Substring(0, Index);
                }
            }
            catch (Exception Ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.dag(), Resources.Messages.dau(), Ex.Message);
            }
            return strFolderPath;
        }

        /// <summary>
        /// Shortens a network folder path. The head up to the last occurrence of the resource
        /// marker goes to GetShortPathName, and the tail from that marker on is appended unchanged.
        /// On any exception ConvertedPath is returned as given.
        /// </summary>
        static string ConcateNetworkShortPath(string ConvertedPath, string ExtensnPath)
        {
            string NetworkLongPath = string.Empty;
            string AbsPath = string.Empty;
            ExtensnPath = string.Empty;
            try
            {
                // Only the first MaxPath characters are shortened; the rest is put back unchanged after
                // the short part.
                if (ConvertedPath.Length >= NativeMethods.MaxPath)
                {
                    // A path at or over MaxPath is split, with the part past MaxPath held back to
                    // be appended after the shortened part.
                    AbsPath = ConvertedPath.Substring(0, NativeMethods.MaxPath);
                    ExtensnPath = ConvertedPath.Substring(NativeMethods.MaxPath);
                }
                else
                {
                    AbsPath = ConvertedPath;
                }
                // If the marker is absent, Added is -1, Substring throws, and the catch returns
                // ConvertedPath.
                int Added = AbsPath.LastIndexOf(Resources.Messages.bfd());
                NetworkLongPath = AbsPath.Substring(0, Added);
                ExtensnPath = AbsPath.Substring(Added) + ExtensnPath;
                // Same two-call pattern as GetNormalizedPath: a size query with a null buffer,
                // then the call that fills a buffer of that size.
                uint ConvertedBufferStringLength = NativeMethods.GetShortPathName(NetworkLongPath, null, 0);
                char[] LongPathBuffer = new char[ConvertedBufferStringLength];
                NativeMethods.GetShortPathName(NetworkLongPath, LongPathBuffer, LongPathBuffer.Length);
                NetworkLongPath = new string(LongPathBuffer);
                // The buffer includes room for the terminating null, so the last null character is
                // removed before the tail is joined.
                int intNullCaharacterIndex = NetworkLongPath.LastIndexOf('\0');
                if (intNullCaharacterIndex > -1)
                {
                    NetworkLongPath = NetworkLongPath.Remove(intNullCaharacterIndex);
                }
                NetworkLongPath = NetworkLongPath + ExtensnPath;
                return NetworkLongPath;
            }
            catch (Exception Ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.dag(), Resources.Messages.dak(), Ex.Message);
            }
            return ConvertedPath;
        }

        /// <summary>
        /// Determines whether the length of the specified file path reaches the long path limit.
        /// </summary>
        /// <param name="FilePath">The file path.</param>
        /// <returns>
        /// 	<c>true</c> if the path length reaches the limit; otherwise, <c>false</c>.
        /// </returns>
        internal static bool HasMinimumLength(string FilePath)
        {
            try
            {
                // Returns true when the length reaches NativeMethods.MaxDirectoryPath, the
                // threshold the other methods use to choose the native route. A null path throws
                // here, is logged, and also yields true.
                long FileValue = FilePath.Length;
                if (FileValue < NativeMethods.MaxDirectoryPath)
                {
                    return false;
                }
                else
                {
                    return true;
                }
            }
            catch (Exception Ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.dau(), Ex.Message);
            }
            return true;
        }

        /// <summary>
        /// Long paths are deleted with the native DeleteFile on the extended path, and shorter ones
        /// with File.Delete. Failures are logged, not rethrown, and nothing is returned.
        /// </summary>
        internal static void DeleteFile(string FilePath)
        {
            try
            {
                if (FilePath.Length >= NativeMethods.MaxDirectoryPath)
                {
                    if (!NativeMethods.DeleteFile(LongPathNative.ToExtendedPath(FilePath)))
                    {
                        // The native call signals failure only by returning false, so the cause
                        // comes from the last Win32 error.
                        int ErrorCode = Marshal.GetLastWin32Error();
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.daw(), new Win32Exception(ErrorCode).Message);
                    }
                }
                else
                {
                    File.Delete(FilePath);
                }
            }
            catch (Exception Ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.daw(), Ex.Message);
            }
        }

        public static bool FileExists(string FilePath)
        {
            bool IsFileSystemFile = false;
            try
            {
                // For long paths the result is true only when LongPathNative.TryIsDirectory
                // succeeds and reports no directory, so an existing folder gives false.
                if (FilePath.Length >= NativeMethods.MaxDirectoryPath)
                {
                    bool blnDir = false;
                    IsFileSystemFile = LongPathNative.TryIsDirectory(FilePath, out blnDir);
                    int iCheck;
                    if ((!IsFileSystemFile) || (blnDir))
                    {
                        iCheck = 0;
                    }
                    else
                    {
                        iCheck = 1;
                    }
                    IsFileSystemFile = (iCheck != 0);
                    return (IsFileSystemFile);
                }
            }
            catch (Exception Ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.bpe(), Resources.Messages.ғ(), Ex.Message);
            }
            // Short paths, and long paths whose check threw, fall through to File.Exists, which
            // returns false for folders and for null.
            return File.Exists(FilePath);
        }

        #endregion

        /// <summary>
        /// Gets the full path of the given path.
        /// </summary>
        /// <param name="FilePath">The file path</param>
        /// <returns>string</returns>
        public static string GetFullPathSafe(string FilePath)
        {
            try
            {
                // Paths at or over MaxPath are returned as given, because GetFullPath may reject them
                // as too long.
                if (FilePath.Length >= NativeMethods.MaxPath)
                {
                    return FilePath;
                }
            }
            catch (Exception Ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.dag(), Resources.Messages.dav(), Ex.Message);
            }
            // Shorter paths are expanded against the current directory by Path.GetFullPath, which
            // is outside the try, so its exceptions reach the caller.
            return System.IO.Path.GetFullPath(FilePath);
        }
    }

    /// <summary>
    /// Holder filled by FileHelper.GetFileDetails. An instance that is never filled reports
    /// DateTime.MinValue dates, empty strings and size 0.
    /// </summary>
    public class DirectoryProperties
    {
        private long mFileSize;
        public DateTime CreationTime
        {
            get { return mCreationTime; }
            set { mCreationTime = value; }
        }
        public DateTime LastAccessTime
        {
            get { return mLastAccessTime; }
            set { mLastAccessTime = value; }
        }
        public DateTime ModifyTime
        {
            get { return mModifyTime; }
            set { mModifyTime = value; }
        }
        public long FileSize
        {
            get { return mFileSize; }
            set { mFileSize = value; }
        }
        public string FileAttributes
        {
            get { return mFileAttributes; }
            set { mFileAttributes = value; }
        }
        public string FileSharingStatus
        {
            get { return mFileSharingStatus; }
            set { mFileSharingStatus = value; }
        }
        private DateTime mCreationTime = DateTime.MinValue;
        private DateTime mLastAccessTime = DateTime.MinValue;
        private DateTime mModifyTime = DateTime.MinValue;
        private string mFileAttributes = string.Empty;
        private string mFileSharingStatus = string.Empty;
    }
}
