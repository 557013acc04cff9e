/*
 * Sends file operations down one of two routes by path length: paths at or above
 * NativeFileMethods.LongPathLength (MaxDirectoryLength for the timestamp setters and GetFullPath)
 * go to native Win32 calls on the prefixed form built by ToExtendedPath, and shorter paths use the
 * managed System.IO calls. Most methods catch exceptions, log the message to the active diagnostic
 * log writer, and then fall back to the managed call or a default result. The stream openers store
 * each native handle in the shared static FileHandle property, so every long-path open replaces
 * the previous one. The timestamp setters share three static file-time fields. Native failures are
 * reported by reading Marshal.GetLastWin32Error straight after the call and logging the
 * Win32Exception text.
 */
using Microsoft.Win32.SafeHandles;
using System;
using System.ComponentModel;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using App.Resources;
using d;

namespace FileSystem
{
    /// <summary>
    /// Provides API methods to support long path
    /// </summary>
    internal static class LongPathFile
    {
        /// <summary>
        /// Move method for SetFilePointer: an offset of 0 is counted from the end of the file, so
        /// the pointer lands after the last byte.
        /// </summary>
        private const UInt32 FILE_END = 2u;
        #region Public methods
        /// <summary>
        /// For a long path, a missing file is created with CreateNew and an existing one is opened
        /// with Append or Create, so append false truncates it. If the native route throws, the
        /// error is logged and the managed StreamWriter below is used instead. A null stream from
        /// an invalid native handle makes the StreamWriter constructor throw, which takes the same
        /// logged fallback.
        /// </summary>
        internal static StreamWriter OpenStreamWriter(string filepath, bool append, Encoding encoding)
        {
            try
            {
                if (filepath.Length >= NativeFileMethods.LongPathLength)
                {
                    if (!FileExists(filepath))
                    {
                        return new StreamWriter(OpenFileStream(filepath, System.IO.FileMode.CreateNew), encoding);
                    }
                    else
                    {
                        System.IO.FileMode filemode;
                        // Example: append true on an existing file keeps its content and writes at
                        // the end; false recreates it empty.
                        if (append)
                            filemode = System.IO.FileMode.Append;
                        else
                            filemode = System.IO.FileMode.Create;
                        return new StreamWriter(OpenFileStream(filepath, filemode, System.IO.FileAccess.Write), encoding);
                    }
                }
            }
            catch (Exception ex)
            {
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt8810Length24(),
                    new string[] { ex.Message });
            }
            // Reached for short paths and after a logged failure on the long route; the managed
            // constructor handles append itself.
            return new StreamWriter(filepath, append, encoding);
        }

        /// <summary>
        /// The native branch of OpenFileStream catches its own errors, so exceptions seen here come
        /// from its managed fallback. They are logged with an empty operation id and rethrown. A
        /// null result is still possible when the native open returns an invalid handle.
        /// </summary>
        internal static FileStream CreateFileStream(string uri)
        {
            FileStream strmCreation = null;
            try
            {
                strmCreation = OpenFileStream(uri, System.IO.FileMode.Create);
            }
            catch (Exception ex)
            {
                Guid opId = Guid.Empty;
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt224Length8(), StringTable.ReadTextAt432Length20(),
                    new string[] { ex.Message });
                throw;
            }
            return strmCreation;
        }

        /// <summary>
        /// Only this overload trims the path. Long paths are opened natively with no sharing and
        /// the handle is wrapped in a FileStream. An invalid handle gives null with no managed
        /// retry. An exception is logged and the managed FileStream is opened with the trimmed path
        /// and the same mode.
        /// </summary>
        internal static FileStream OpenFileStream(string filepath, System.IO.FileMode filemode)
        {
            FileStream fStream = null;
            try
            {
                // The trimmed value is used for both the length test and the fallback, so leading
                // or trailing spaces don't count toward the threshold.
                filepath = filepath.Trim();
                if (filepath.Length >= NativeFileMethods.LongPathLength)
                {
                    NativeFileMethods.FileAccess fileaccess;
                    // Append gets append-only access; every other mode gets read and write.
                    if (filemode == System.IO.FileMode.Append)
                        fileaccess = NativeFileMethods.FileAccess.FileAppend;
                    else
                        fileaccess = NativeFileMethods.FileAccess.Read | NativeFileMethods.FileAccess.Write;
                    // The FileMode value is cast directly to the native creation disposition, except
                    // Append, which has none: it opens the file or creates it. The opened file is not
                    // shared with any other opener.
                    FileHandle = NativeFileMethods.CreateFile(ToExtendedPath(filepath),
                         fileaccess,
                         NativeFileMethods.FileShare.None,
                         IntPtr.Zero,
                         filemode == System.IO.FileMode.Append ? NativeFileMethods.CreationDisposition.OpenAlways : (NativeFileMethods.CreationDisposition)filemode,
                         NativeFileMethods.FileAttributes.Normal,
                         IntPtr.Zero);
                    // Read at once, before any other call can replace the thread's last error.
                    int lastError = Marshal.GetLastWin32Error();

                    // Callers receive null here, not the managed fallback, so they must check the
                    // result.
                    if (FileHandle.IsInvalid)
                    {
                        Guid opId = Guid.NewGuid();
                        Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteLine(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt33976Length20(),
                            new string[] { new System.ComponentModel.Win32Exception(lastError).Message });
                        return fStream;
                    }
                    // The stream takes the handle stored in the shared FileHandle property;
                    // disposing the stream closes that handle.
                    fStream = new FileStream(FileHandle, System.IO.FileAccess.ReadWrite);
                    // For Append the pointer is moved to the end so writes follow the existing
                    // bytes; for a file OpenAlways just created, the end is offset 0.
                    if (filemode == System.IO.FileMode.Append && !FileHandle.IsInvalid)
                    {
                        NativeFileMethods.SetFilePointer(FileHandle, 0, IntPtr.Zero, FILE_END);
                    }
                    return fStream;
                }
            }
            catch (Exception ex)
            {
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt8810Length12(),
                    new string[] { ex.Message });
            }
            // Used for short paths and after a logged exception on the long route; exceptions from
            // this constructor reach the caller.
            fStream = new FileStream(filepath, filemode);
            return fStream;
        }

        /// <summary>
        /// Works like the two-argument overload but does not trim the path. Append opens with
        /// OpenExisting instead of OpenAlways, so a missing file gives an invalid handle and a null
        /// result. OpenStreamWriter calls this overload only after FileExists returned true.
        /// </summary>
        internal static FileStream OpenFileStream(string filepath, System.IO.FileMode filemode, System.IO.FileAccess fileaccess)
        {
            FileStream fStream = null;
            try
            {
                if (filepath.Length >= NativeFileMethods.LongPathLength)
                {
                    var ofileaccess = (NativeFileMethods.FileAccess)fileaccess;
                    // FileMode values are cast to dispositions by number: for example
                    // FileMode.Create (2) becomes disposition value 2.
                    var ofilemode = (NativeFileMethods.CreationDisposition)filemode;
                    if (filemode == System.IO.FileMode.Append)
                    {
                        ofileaccess = NativeFileMethods.FileAccess.FileAppend;
                        ofilemode = NativeFileMethods.CreationDisposition.OpenExisting;
                    }
                    else
                        ofileaccess = NativeFileMethods.FileAccess.Read | NativeFileMethods.FileAccess.Write;

                    FileHandle = NativeFileMethods.CreateFile(ToExtendedPath(filepath),
                         ofileaccess,
                         NativeFileMethods.FileShare.None,
                         IntPtr.Zero,
                         ofilemode,
                         NativeFileMethods.FileAttributes.Normal,
                         IntPtr.Zero);
                    int lastError = Marshal.GetLastWin32Error();

                    if (FileHandle.IsInvalid)
                    {
                        Guid opId = Guid.NewGuid();
                        Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteLine(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt33976Length20(),
                            new string[] { new System.ComponentModel.Win32Exception(lastError).Message });
                        return fStream;
                    }
                    fStream = new FileStream(FileHandle, System.IO.FileAccess.ReadWrite);
                    if (filemode == System.IO.FileMode.Append && !FileHandle.IsInvalid)
                    {
                        NativeFileMethods.SetFilePointer(FileHandle, 0, IntPtr.Zero, FILE_END);
                    }
                    return fStream;
                }
            }
            catch (Exception ex)
            {
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt8810Length12(),
                    new string[] { ex.Message });
            }
            // Reached for short paths and after a logged exception; the managed constructor gets
            // only the path and mode.
            fStream = new FileStream(filepath, filemode);
            return fStream;
        }

        /// <summary>
        /// Resolves the full path of the given file
        /// </summary>
        /// <param name="filepath"></param>
        /// <returns>full path which includes file name and extension</returns>
        public static string ResolveLongPath(string filepath)
        {
            // A relative path makes the Uri constructor throw; the catch logs it and the input is
            // returned unchanged.
            try
            {
                if (filepath.Length >= NativeFileMethods.LongPathLength)
                {
                    string strFPath = string.Empty;
                    string strDname = string.Empty;
                    string strValue = string.Empty;
                    // UNC paths are shortened through ResolveUncPath, which expands only a leading
                    // part natively; local directories get the extended prefix instead.
                    bool isMediaLocatedOverNetwork = new Uri(filepath).IsUnc;

                    if (isMediaLocatedOverNetwork)
                    {
                        strFPath = ResolveUncPath(GetDirectoryPath(filepath), strDname);
                    }
                    else
                    {
                        strFPath = ToExtendedPath(GetDirectoryPath(filepath));
                    }

                    // Only the directory is shortened; the file name is appended unchanged at the
                    // end.
                    string fileName = System.IO.Path.GetFileName(filepath);

                    // The first call passes no buffer, so its return value is the buffer size
                    // needed, including the terminating null; 0 means failure.
                    uint LenValue = NativeFileMethods.GetShortPathName(strFPath, null, 0);
                    if (LenValue > 0)
                    {
                        char[] outName = new char[(int)LenValue];
                        NativeFileMethods.GetShortPathName(strFPath, outName, outName.Length);
                        strFPath = new string(outName);
                        // Cuts the string at the last null. Example: a size of 20 gives 19 path
                        // characters plus a null at index 19, which Remove(19) strips.
                        int Occurence = strFPath.LastIndexOf('\0');
                        if (Occurence > -1)
                        {
                            strFPath = strFPath.Remove(Occurence);
                        }
                        if (!isMediaLocatedOverNetwork)
                        {
                            // For local paths the first four characters are dropped before the
                            // file name is appended; UNC results keep the form ResolveUncPath
                            // produced.
                            strValue = strFPath.Substring(4) + fileName;
                        }
                        else
                            strValue = strFPath + fileName;

                        return strValue;
                    }

                    // Reached only when the size query returned 0; after logging, control falls
                    // through and the original path is returned.
                    int lastError = Marshal.GetLastWin32Error();
                    Guid opId = Guid.NewGuid();
                    Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteLine(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt33770Length22(),
                        new string[] { new System.ComponentModel.Win32Exception(lastError).Message });
                }
                else
                    return filepath;
            }
            catch (Exception ex)
            {
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt32904Length32(),
                    new string[] { ex.Message });
            }
            return filepath;
        }

        /// <summary>
        /// Long paths read the size from the find data of FindFirstFile; short paths use
        /// FileInfo.Length. A missing short path makes FileInfo.Length throw, which is logged, and
        /// 0 is returned. An invalid find handle also gives 0, so 0 does not tell an empty file
        /// from a failure.
        /// </summary>
        internal static long GetFileSize(string filepath)
        {
            SafeFileHandle fileHandle = null;
            var fileSize = 0L;
            try
            {
                if (filepath.Length >= NativeFileMethods.LongPathLength)
                {
                    NativeFileMethods.WIN32_FIND_DATA ofilesize;
                    fileHandle = NativeFileMethods.FindFirstFile(ToExtendedPath(filepath), out ofilesize);

                    int lastError = Marshal.GetLastWin32Error();

                    if (fileHandle.IsInvalid)
                    {
                        Guid opId = Guid.NewGuid();
                        Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteLine(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt32582Length26(),
                            new string[] { StringTable.ReadTextAt31970Length38(), new System.ComponentModel.Win32Exception(lastError).Message });
                        return 0;
                    }
                    var hi = ofilesize.nFileSizeHigh;
                    var lo = ofilesize.nFileSizeLow;
                    // The two 32-bit halves are joined: high 1 and low 5 give 4294967296 + 5 =
                    // 4294967301.
                    return fileSize = ((long)hi << 32) + lo;
                }
                else
                {
                    FileInfo fi = new FileInfo(filepath);
                    return fileSize = fi.Length;
                }
            }
            catch (Exception ex)
            {
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt32582Length26(),
                    new string[] { ex.Message });
            }
            finally
            {
                // Runs on every exit, including the early returns, so the find handle is released
                // once.
                if (fileHandle != null)
                {
                    fileHandle.Close();
                    fileHandle.Dispose();
                    fileHandle = null;
                }
            }
            return fileSize;
        }

        /// <summary>
        /// Returns the text before the last occurrence of the file name, keeping the trailing
        /// separator: "C:\a\b.txt" gives name "b.txt" at index 5 and returns "C:\a\". A path ending
        /// in a separator has an empty file name and yields an empty string, as does a logged
        /// exception.
        /// </summary>
        internal static string GetDirectoryPath(string filename)
        {
            var path = string.Empty;
            try
            {
                string filname = System.IO.Path.GetFileName(filename);
                if (string.Empty != filname)
                {
                    int ind = filename.LastIndexOf(filname);
                    path = filename.Substring(0, ind);
                }
            }
            catch (Exception ex)
            {
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt29894Length32(),
                    new string[] { ex.Message });
            }
            return path;
        }

        /// <summary>
        /// UNC paths lose their leading characters from NativeFileMethods.SeparatorChars and get the UNC
        /// extended prefix. Every other path, including one Uri cannot parse, gets the plain
        /// prefix.
        /// </summary>
        private static string ToExtendedPath(string longPath)
        {
            // The Uri is built only to test IsUnc; the result is built from the original text, not
            // from the Uri's normalized form.
            try
            {
                bool yes = new Uri(longPath).IsUnc;
                if (yes)
                {
                    longPath = longPath.TrimStart(NativeFileMethods.SeparatorChars);
                    return StringTable.ReadTextAt29958Length16() + longPath;
                }
            }
            catch (Exception ex)
            {
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt29620Length24(), new string[] { ex.Message });
            }
            return StringTable.ReadTextAt29070Length8() + longPath;
        }

        /// <summary>
        /// The uncpath argument is ignored and used only as a local. Only the first MaxDirectoryLength characters
        /// are expanded natively, and the rest is appended unchanged.
        /// </summary>
        private static string ResolveUncPath(string longdir, string uncpath)
        {
            string fInt = string.Empty;
            string sInt = string.Empty;
            uncpath = string.Empty;
            try
            {
                if (longdir.Length >= NativeFileMethods.MaxDirectoryLength)
                {
                    sInt = longdir.Substring(0, NativeFileMethods.MaxDirectoryLength);
                    uncpath = longdir.Substring(NativeFileMethods.MaxDirectoryLength);
                }
                else
                {
                    sInt = longdir;
                }
                // Splits at the last occurrence of the string-table separator: text before it is
                // shortened natively, and text from it onward is placed ahead of any remainder. If
                // the separator is missing, len is -1, Substring throws, and the catch returns
                // longdir unchanged.
                int len = sInt.LastIndexOf(StringTable.д());
                fInt = sInt.Substring(0, len);
                uncpath = sInt.Substring(len) + uncpath;

                // Same two-call pattern as in ResolveLongPath: the size query first, then the fill
                // into a buffer of that size.
                uint LenValue = NativeFileMethods.GetShortPathName(fInt, null, 0);
                char[] outName = new char[(int)LenValue];
                NativeFileMethods.GetShortPathName(fInt, outName, outName.Length);
                fInt = new string(outName);
                int Occurence = fInt.LastIndexOf('\0');
                if (Occurence > -1)
                {
                    fInt = fInt.Remove(Occurence);
                }
                // Example: with the separator at index k, the result is the short form of
                // characters 0..k-1 followed by everything from index k on.
                fInt = fInt + uncpath;
                return fInt;
            }
            catch (Exception ex)
            {
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt29620Length24(), new string[] { ex.Message });
            }
            return longdir;
        }

        /// <summary>
        /// Returns false only for a path shorter than LongPathLength. A null path throws, is
        /// logged, and yields true.
        /// </summary>
        internal static bool IsLongPath(string filepath)
        {
            try
            {
                if (filepath.Length < NativeFileMethods.LongPathLength)
                {
                    return false;
                }
            }
            catch (Exception ex)
            {
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt29894Length32(),
                    new string[] { ex.Message });
            }
            return true;
        }

        /// <summary>
        /// Opens an existing file for read and write while sharing read and write access.
        /// BackupSemantics also lets the Win32 call open a directory. An invalid handle is logged
        /// but still handed back through sHadle, so the caller's next native call on it fails and
        /// is logged too.
        /// </summary>
        private static void OpenExistingHandle(string filepath, ref SafeFileHandle sHadle)
        {
            sHadle = NativeFileMethods.CreateFile(
                ToExtendedPath(filepath),
                NativeFileMethods.FileAccess.Read | NativeFileMethods.FileAccess.Write,
                NativeFileMethods.FileShare.Read | NativeFileMethods.FileShare.Write,
                IntPtr.Zero,
                NativeFileMethods.CreationDisposition.OpenExisting,
                NativeFileMethods.FileAttributes.BackupSemantics,
                IntPtr.Zero);

            int lastError = Marshal.GetLastWin32Error();

            if (sHadle.IsInvalid)
            {
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteLine(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt29206Length34(),
                    new string[] { new System.ComponentModel.Win32Exception(lastError).Message });
            }
        }

        /// <summary>
        /// Uses the MaxDirectoryLength threshold rather than LongPathLength. The other two times passed to the native call come
        /// from shared static fields, which hold the values last set by any call or the class load
        /// time, so those stamps can be overwritten too.
        /// </summary>
        internal static void SetCreationTime(string filepath, DateTime dt)
        {
            try
            {
                // Stored in the shared field before the length test, so even the managed branch
                // changes the value later native calls pass on.
                creationTime = (dt).ToFileTimeUtc();
                SafeFileHandle sHandle = null;

                if (filepath.Length >= NativeFileMethods.MaxDirectoryLength)
                {
                    OpenExistingHandle(filepath, ref sHandle);

                    // A false result from li is logged with the Win32 error read straight after
                    // it; the handle is closed afterwards either way.
                    if (!NativeFileMethods.li(sHandle, ref creationTime, ref lastAccessTime, ref lastWriteTime))
                    {
                        int LastError = Marshal.GetLastWin32Error();
                        Guid opId = Guid.NewGuid();
                        Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteLine(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt28640Length36(),
                            new string[] { new System.ComponentModel.Win32Exception(LastError).Message });
                    }
                    CloseHandle(ref sHandle);
                }
                else
                {
                    // The managed branch passes dt itself, not the stored file time.
                    File.SetCreationTimeUtc(filepath, dt);
                }
            }
            catch (Exception ex)
            {
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt26350Length30(),
                    new string[] { ex.Message });
            }
        }

        internal static void SetLastWriteTime(string filepath, DateTime dt)
        {
            try
            {
                // Same pattern as SetCreationTime, but this one updates lastWriteTime; the current
                // creation and access fields are passed along unchanged.
                lastWriteTime = (dt).ToFileTimeUtc();
                SafeFileHandle sHandle = null;

                if (filepath.Length >= NativeFileMethods.MaxDirectoryLength)
                {
                    OpenExistingHandle(filepath, ref sHandle);

                    if (!NativeFileMethods.li(sHandle, ref creationTime, ref lastAccessTime, ref lastWriteTime))
                    {
                        int LastError = Marshal.GetLastWin32Error();
                        Guid opId = Guid.NewGuid();
                        Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteLine(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt26996Length38(),
                            new string[] { new System.ComponentModel.Win32Exception(LastError).Message });
                    }
                    CloseHandle(ref sHandle);
                }
                else
                {
                    File.SetLastWriteTimeUtc(filepath, dt);
                }
            }
            catch (Exception ex)
            {
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt26996Length38(),
                    new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Copies an existing file to a new file.
        /// </summary>
        internal static bool CopyFile(string srcfilepath, string destfilepath)
        {
            // The paths are passed raw, with no length test or extended prefix. The third argument
            // is false; in Win32 CopyFileW that is bFailIfExists, so an existing destination is
            // overwritten. A false result is returned without reading the Win32 error.
            try
            {
                return NativeFileMethods.CopyFileW(srcfilepath, destfilepath, false);
            }
            catch (Exception ex)
            {
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(),
                    StringTable.ReadTextAt26686Length16(), new string[] { ex.Message });
            }
            return false;
        }

        internal static bool TryMoveFile(string srcfilepath, string destfilepath, out string lpError)
        {
            // After an exception, lpError stays empty even though false is returned; only a native
            // failure fills it.
            lpError = string.Empty;
            try
            {
                // Only the destination gets the extended prefix; the source is passed as given.
                if (NativeFileMethods.MoveFileW(srcfilepath, ToExtendedPath(destfilepath)))
                {
                    return true;
                }
                int LError = Marshal.GetLastWin32Error();
                lpError = new Win32Exception(LError).Message;
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(),
                    StringTable.ReadTextAt26168Length16(), new string[] { LError.ToString(), lpError, srcfilepath, destfilepath });
            }
            catch (Exception ex)
            {
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(),
                    StringTable.ReadTextAt26168Length16(), new string[] { ex.Message, srcfilepath, destfilepath });
            }
            return false;
        }

        /// <summary>
        /// Deletes the specified file (the name the engine calls it by).
        /// </summary>
        internal static void TryDeleteFile(string filepath, out string lpError) => DeleteFile(filepath, out lpError);

        /// <summary>
        /// Deletes the specified file.
        /// </summary>
        internal static void DeleteFile(string filepath, out string lpError)
        {
            // lpError stays empty on success; a native failure sets it to the Win32 message and an
            // exception sets it to the exception message.
            lpError = string.Empty;
            try
            {
                if (filepath.Length >= NativeFileMethods.LongPathLength)
                {
                    if (!NativeFileMethods.DeleteFileW(ToExtendedPath(filepath)))
                    {
                        int ErrCode = Marshal.GetLastWin32Error();
                        Guid opId;
                        lpError = new Win32Exception(ErrCode).Message;
                        opId = Guid.Empty;
                        Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(),
                            StringTable.ReadTextAt8880Length12(), new string[] { lpError });
                    }
                }
                else
                {
                    // The managed call does not throw when the file is missing, so that case also
                    // leaves lpError empty.
                    File.Delete(filepath);
                }
            }
            catch (Exception ex)
            {
                lpError = ex.Message;
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(),
                    StringTable.ReadTextAt8880Length12(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Determines whether the specified file exists.
        /// </summary>
        internal static bool FileExists(string filepath)
        {
            // A null path throws on Length, is logged, and then reaches File.Exists, which returns
            // false for null. For long paths a directory with that name also counts, since any
            // attribute value other than the sentinel passes.
            bool ret = false;
            try
            {
                if (filepath.Length >= NativeFileMethods.LongPathLength)
                {
                    var file = ToExtendedPath(filepath);
                    // A file exists when the attribute query does not return the sentinel value
                    // NoFileAttributes.
                    return ret = NativeFileMethods.GetFileAttributes(file) != NativeFileMethods.NoFileAttributes;
                }
            }
            catch (Exception ex)
            {
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt25736Length12(),
                        new string[] { ex.Message });
            }
            return File.Exists(filepath);
        }

        /// <summary>
        /// Clears the caller's variable through ref, so a second call on the same variable does
        /// nothing.
        /// </summary>
        private static void CloseHandle(ref SafeFileHandle sHandle)
        {
            if (sHandle != null)
            {
                sHandle.Close();
                sHandle.Dispose();
                sHandle = null;
            }
        }

        /// <summary>
        /// Get the full path of the specified file.
        /// </summary>
        /// <param name="filepath"></param>
        /// <returns></returns>
        public static string GetFullPath(string filepath)
        {
            // A null path throws here and is logged, and Path.GetFullPath then throws for null to
            // the caller.
            try
            {
                // Paths at or above MaxDirectoryLength are returned as given, without normalization.
                if (filepath.Length >= NativeFileMethods.MaxDirectoryLength)
                    return filepath;
            }
            catch (Exception ex)
            {
                Guid opId = Guid.NewGuid();
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(opId, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt25384Length22(),
                        new string[] { ex.Message });
            }
            // Short paths are normalized against the current directory.
            return System.IO.Path.GetFullPath(filepath);
        }
        #endregion Public methods

        #region Public Properties
        /// <summary>
        /// Shared by all callers and replaced by each long-path open. The FileStream built on it
        /// owns it, so it must not be closed separately while that stream is in use.
        /// </summary>
        internal static Microsoft.Win32.SafeHandles.SafeFileHandle FileHandle
        {
            get { return sfHandle; }
            set { sfHandle = value; }
        }
        #endregion Public Properties

        #region Private Properties
        private static Microsoft.Win32.SafeHandles.SafeFileHandle sfHandle = null;
        /// <summary>
        /// Start at the class load time as UTC file times; SetCreationTime and SetLastWriteTime
        /// overwrite their own field, and lastAccessTime keeps its load-time value.
        /// </summary>
        private static long creationTime = DateTime.UtcNow.ToFileTimeUtc();
        private static long lastAccessTime = DateTime.UtcNow.ToFileTimeUtc();
        private static long lastWriteTime = DateTime.UtcNow.ToFileTimeUtc();
        #endregion Private Properties
    }
}
