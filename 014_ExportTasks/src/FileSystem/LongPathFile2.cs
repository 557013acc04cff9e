/*
 * Carries out directory and file-time operations that switch to native wide-character Win32 calls
 * once a path reaches a length threshold, and use System.IO below it. Before any native call,
 * PrependLongPathPrefix adds a string-table prefix to the path, choosing a separate prefix for UNC
 * paths. Native failures are turned into Win32Exception messages and sent to the operation logger.
 * Directory creation rethrows these errors, while the existence, short-name and time-setting
 * methods log them and return a fallback. One static flag is shared by every caller and records
 * whether the parent of a long path has already been ensured. The time setters open a native
 * handle, use it, and close it in the same call.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using Microsoft.Win32.SafeHandles;
using System.Security.Cryptography;
using System.ComponentModel;
using Microsoft.Win32;
using App.Resources;
using d;

namespace FileSystem
{
    internal static class LongPathFile2
    {
        /// <summary>
        /// Static handle slot, read and written only through CurrentHandle and shared by every
        /// caller of this class.
        /// </summary>
        static SafeFileHandle source = null;
        /// <summary>
        /// Set once CreateParentDirectory has ensured the parent of a long path. After that, later
        /// calls skip the parent step for the rest of the process, whichever path they pass.
        /// </summary>
        static bool isLongPathTurned = false;

        /// <summary>
        /// For long paths, a native failure is logged and thrown as Win32Exception. Short paths go
        /// to Directory.CreateDirectory, which creates every missing ancestor; CreateDirectoryW
        /// creates only the last segment.
        /// </summary>
        internal static void CreateDirectory(string sPath)
        {
            if (sPath.Length >= NativeFileMethods.MinLengthToUseLongPath)
            {
                try
                {
                    // Trimming happens only on the long-path branch, so a short path with padding
                    // reaches Directory.Exists unchanged.
                    sPath = sPath.Trim();

                    // Because of short-circuit evaluation, CreateDirectoryW runs only when
                    // DirectoryExists returns false.
                    if (!DirectoryExists(sPath) && !NativeFileMethods.CreateDirectoryW(PrependLongPathPrefix(sPath), IntPtr.Zero))
                    {
                        // The error code is read right after the failing call, before logging can
                        // run other API calls that would overwrite the last Win32 error.
                        Win32Exception Win32Exp = new Win32Exception(Marshal.GetLastWin32Error());
                        string sMessage = Win32Exp.Message;

                        Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt24936Length30(), new string[] { sPath, sMessage });

                        throw Win32Exp;
                    }
                }
                catch (Exception Exp)
                {
                    // The Win32Exception thrown just above is also caught here. As a result, a
                    // native failure is logged twice (once with a new Guid, once with Guid.Empty)
                    // before it is rethrown.
                    Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.Empty, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt24936Length30(), new string[] { sPath, Exp.Message });
                    throw;
                }
            }
            else
            {
                if (!Directory.Exists(sPath))
                {
                    Directory.CreateDirectory(sPath);
                }
            }
        }

        /// <summary>
        /// The string before the last sSplitter is treated as the parent directory. For example,
        /// path C:\a\b with splitter \ gives parent C:\a. That parent is created if missing, and
        /// then the path itself is created.
        /// </summary>
        internal static void CreateParentDirectory(string sPath, string sSplitter)
        {
            if (sPath.Length >= NativeFileMethods.MinLengthToUseLongPath)
            {
                if (!isLongPathTurned)
                {
                    string sBasePath = sPath;

                    int nSplitterIndex = sBasePath.LastIndexOf(sSplitter);
                    // When sSplitter does not occur, the whole path is used as the base, so the
                    // same directory is checked and possibly created before the call below.
                    if (nSplitterIndex > -1)
                    {
                        sBasePath = sBasePath.Remove(nSplitterIndex);
                    }

                    // The parent is created with CreateDirectoryW, which creates only one level,
                    // so the grandparent must already exist.
                    if (!DirectoryExists(sBasePath) && !NativeFileMethods.CreateDirectoryW(PrependLongPathPrefix(sBasePath), IntPtr.Zero))
                    {
                        try
                        {
                            Win32Exception Win32Exp = new Win32Exception(Marshal.GetLastWin32Error());
                            Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt24936Length30(), new string[] { StringTable.ReadTextAt23484Length32(), sBasePath, Win32Exp.Message });

                            throw Win32Exp;
                        }
                        catch (Exception Exp)
                        {
                            Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt24936Length30(), new string[] { StringTable.ReadTextAt23484Length32(), sBasePath, Exp.Message });
                            throw;
                        }
                    }

                    // Set only after the parent exists or has been created. If creation fails, the
                    // throw above leaves the flag false, so the next call tries again.
                    isLongPathTurned = true;
                }

                // There is no existence check here. If the directory is already there,
                // CreateDirectoryW fails and the call logs and throws.
                if (!NativeFileMethods.CreateDirectoryW(PrependLongPathPrefix(sPath), IntPtr.Zero))
                {
                    try
                    {
                        Win32Exception Win32Exp = new Win32Exception(Marshal.GetLastWin32Error());
                        Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.Empty, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt24936Length30(), new string[] { sPath, Win32Exp.Message });

                        throw Win32Exp;
                    }
                    catch (Exception Exp)
                    {
                        Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.Empty, StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt24936Length30(), new string[] { sPath, Exp.Message });
                        throw;
                    }
                }
            }
            else
            {
                // On this branch a missing parent is created along with the path, because
                // Directory.CreateDirectory builds the whole chain.
                Directory.CreateDirectory(sPath);
            }
        }

        /// <summary>Deletes the folder (the name the list exporter calls it by).</summary>
        internal static void DeleteDirectory(string sPath, bool bRecursive) => DirectoryDelete(sPath, bRecursive);

        /// <summary>
        /// This method switches on SafeLengthForMaxFileNameLength, not on MinLengthToUseLongPath,
        /// so its long/short cut-off can differ from the other methods. On the native branch
        /// bRecursive is not passed on.
        /// </summary>
        internal static void DirectoryDelete(string sPath, bool bRecursive)
        {
            if (sPath.Length >= NativeFileMethods.SafeLengthForMaxFileNameLength)
            {
                // RemoveDirectoryW removes only one directory and fails if it still has entries;
                // the error is logged twice and rethrown.
                if (!NativeFileMethods.RemoveDirectoryW(PrependLongPathPrefix(sPath)))
                {
                    try
                    {
                        Win32Exception Win32Exp = new Win32Exception(Marshal.GetLastWin32Error());
                        Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt23454Length30(), new string[] { Win32Exp.Message });

                        throw Win32Exp;
                    }
                    catch (Exception Exp)
                    {
                        Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt23454Length30(), new string[] { Exp.Message });
                        throw;
                    }
                }
            }
            else
            {
                // For short paths bRecursive decides whether the directory's contents are deleted
                // with it.
                Directory.Delete(sPath, bRecursive);
            }
        }

        /// <summary>
        /// Uses System.IO at any length: true only when the folder has no files and no subfolders.
        /// A missing folder throws DirectoryNotFoundException instead of returning a value.
        /// </summary>
        internal static bool IsDirectoryEmpty(string sFolderPath)
        {
            bool bIsEmpty = false;

            if (Directory.GetFiles(sFolderPath).Length == 0 && Directory.GetDirectories(sFolderPath).Length == 0)
            {
                bIsEmpty = true;
            }

            return bIsEmpty;
        }

        /// <summary>
        /// Plain get/set over the static source field, so every caller sees the same handle.
        /// </summary>
        internal static SafeFileHandle CurrentHandle
        {
            get { return source; }
            set { source = value; }
        }

        /// <summary>
        /// Returns the Win32 short (8.3-style) form of a long path. Short paths, and any failure,
        /// return sFullName unchanged, so callers always get a string back.
        /// </summary>
        internal static string GetShortPath(string sFullName)
        {
            string sShortName;

            char[] LongNameBuffer;
            string sNonNullTerminatedName;
            int nNullIndex;

            try
            {
                if (sFullName.Length >= NativeFileMethods.MinLengthToUseLongPath)
                {
                    // Here the string-table prefix is added directly. Unlike the other methods,
                    // PrependLongPathPrefix is not used, so UNC paths get no special handling.
                    string sLongFullName = StringTable.ReadTextAt29070Length8() + sFullName;

                    // Two-call pattern: a null buffer of size 0 asks for the required length
                    // including the terminating null. A return of 0 means failure.
                    uint cchBufferLength = NativeFileMethods.GetShortPathNameW(sLongFullName, null, 0);
                    if (cchBufferLength > 0)
                    {
                        LongNameBuffer = new char[cchBufferLength];

                        NativeFileMethods.GetShortPathNameW(sLongFullName, LongNameBuffer, LongNameBuffer.Length);
                        // The first four characters of the returned name are dropped before the
                        // string is used.
                        sNonNullTerminatedName = (new string(LongNameBuffer)).Substring(4);

                        // The buffer ends with a null terminator. Cutting at the last null gives
                        // the usable name; for example, a buffer of length 10 holding 9 characters
                        // plus a null gives 9 characters.
                        nNullIndex = sNonNullTerminatedName.LastIndexOf('\0');
                        if (nNullIndex > -1)
                        {
                            sShortName = sNonNullTerminatedName.Remove(nNullIndex);
                        }
                        else
                        {
                            sShortName = (new string(LongNameBuffer));
                        }

                        return sShortName;
                    }
                    else
                    {
                        // The failure is only logged, and control falls through to return
                        // sFullName.
                        int nErrorCode = Marshal.GetLastWin32Error();
                        Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt32904Length32(), new string[] { (new Win32Exception(nErrorCode)).Message });
                    }
                }
                else
                {
                    sShortName = sFullName;
                    return sShortName;
                }
            }
            catch (Exception Exp)
            {
                Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt32904Length32(), new string[] { Exp.Message });
            }

            return sFullName;
        }

        /// <summary>
        /// Decides long or short on the length of the name after the conflict-resolver text,
        /// separator and extension are added. A long result is the short form plus those three
        /// parts; otherwise it is string.Format(sFormat, sFullName, sSeparator).
        /// </summary>
        internal static string GetShortPathWithSuffix(string sFormat, string sFullName, string sSeparator, string sFileExension)
        {
            string sShortName;

            char[] LongNameBuffer;
            string sNonNullTerminatedName;
            int nNullIndex;

            try
            {
                if ((sFullName + StringTable.NameConflictResolver() + sSeparator + sFileExension).Length >= NativeFileMethods.MinLengthToUseLongPath)
                {
                    // Unlike GetShortPath, this goes through PrependLongPathPrefix, so UNC paths
                    // get their own prefix before the four-character cut below.
                    string sLongFullName = PrependLongPathPrefix(sFullName);

                    uint cchBufferLength = NativeFileMethods.GetShortPathNameW(sLongFullName, null, 0);
                    if (cchBufferLength > 0)
                    {
                        LongNameBuffer = new char[cchBufferLength];

                        NativeFileMethods.GetShortPathNameW(sLongFullName, LongNameBuffer, LongNameBuffer.Length);
                        sNonNullTerminatedName = (new string(LongNameBuffer)).Substring(4);

                        nNullIndex = sNonNullTerminatedName.LastIndexOf('\0');
                        if (nNullIndex > -1)
                        {
                            sShortName = sNonNullTerminatedName.Remove(nNullIndex) + StringTable.NameConflictResolver() + sSeparator + sFileExension;
                        }
                        else
                        {
                            sShortName = new string(LongNameBuffer) + StringTable.NameConflictResolver() + sSeparator + sFileExension;
                        }

                        return sShortName;
                    }
                    else
                    {
                        int nErrorCode = Marshal.GetLastWin32Error();
                        Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt32904Length32(), new string[] { (new Win32Exception(nErrorCode)).Message });
                    }
                }
            }
            catch (Exception Exp)
            {
                Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt32904Length32(), new string[] { Exp.Message });
            }

            // Reached when the full name is short enough, and also after any logged failure, so
            // sFormat must accept at least two arguments.
            return string.Format(sFormat, sFullName, sSeparator);
        }

        /// <summary>
        /// For long paths, existence is judged from native attributes. Any readable attributes
        /// count as existing, whether the path is a file or a directory.
        /// </summary>
        internal static bool DirectoryExists(string sDirectory)
        {
            bool bExists = false;

            try
            {
                if (sDirectory.Length >= NativeFileMethods.MinLengthToUseLongPath)
                {
                    uint nFileAttributes = NativeFileMethods.GetFileAttributesW(PrependLongPathPrefix(sDirectory));

                    // GetFileAttributesW returns the invalid-attributes value when the path cannot
                    // be found or read; here that gives false.
                    if (nFileAttributes == NativeFileMethods.InvalidFileAttributes)
                        return bExists;

                    return bExists = true;
                }
                else
                {
                    return Directory.Exists(sDirectory);
                }
            }
            catch (Exception Exp)
            {
                Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt25736Length12(), new string[] { Exp.Message });
            }

            // Reached only after an exception, which is logged. The check is then repeated with
            // Directory.Exists.
            return Directory.Exists(sDirectory);
        }

        /// <summary>
        /// UNC paths have their leading separators stripped and get a UNC-specific string-table
        /// prefix. Every other path, including one whose Uri cannot be parsed, gets the plain
        /// prefix.
        /// </summary>
        private static string PrependLongPathPrefix(string sPath)
        {
            try
            {
                // new Uri throws for relative or malformed paths. The catch logs the error and
                // falls through to the plain prefix.
                if (new Uri(sPath).IsUnc)
                {
                    sPath = sPath.TrimStart(NativeFileMethods.PathSeparators);
                    return StringTable.ReadTextAt29958Length16() + sPath;
                }
            }
            catch (Exception Exp)
            {
                Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt29620Length24(), new string[] { Exp.Message });
            }

            return StringTable.ReadTextAt29070Length8() + sPath;
        }

        /// <summary>
        /// Sets a creation time that is converted to UTC FILETIME. Long paths use a native handle;
        /// short ones use Directory.SetCreationTimeUtc, which also works for files. Errors are
        /// logged, never thrown.
        /// </summary>
        internal static void SetCreationTime(string sPath, DateTime dtCreationTime)
        {
            try
            {
                // Only the creation time is set here; a zero time leaves the file's last-access
                // and last-write times unchanged.
                long creationTime = dtCreationTime.ToFileTimeUtc(), unchangedTime = 0;
                SafeFileHandle handle = null;

                if (sPath.Length >= NativeFileMethods.MinLengthToUseLongPath)
                {
                    // The path is opened as an existing entry with BackupSemantics, which Win32
                    // needs to get a handle to a directory.
                    GetLongPathSourceFile(sPath, ref handle);

                    if (!NativeFileMethods.SetFileTime(handle, ref creationTime, ref unchangedTime, ref unchangedTime))
                    {
                        int nErrorCode = Marshal.GetLastWin32Error();
                        Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt28640Length36(), new string[] { (new Win32Exception(nErrorCode)).Message });
                    }

                    // The handle is closed right after use, so the file is not kept open between
                    // calls.
                    DisposeHandle(ref handle);
                }
                else
                {
                    Directory.SetCreationTimeUtc(sPath, dtCreationTime);
                }
            }
            catch (Exception Exp)
            {
                Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt26350Length30(), new string[] { Exp.Message });
            }
        }

        /// <summary>
        /// Mirrors SetCreationTime, but only the last-write time is written.
        /// </summary>
        internal static void SetLastWriteTime(string sPath, DateTime dtLastWriteTime)
        {
            try
            {
                // Only the last-write time is set here; a zero time leaves the file's creation and
                // last-access times unchanged.
                long lastWriteTime = dtLastWriteTime.ToFileTimeUtc(), unchangedTime = 0;
                SafeFileHandle handle = null;

                if (sPath.Length >= NativeFileMethods.MinLengthToUseLongPath)
                {
                    GetLongPathSourceFile(sPath, ref handle);

                    if (!NativeFileMethods.SetFileTime(handle, ref unchangedTime, ref unchangedTime, ref lastWriteTime))
                    {
                        int nErrorCode = Marshal.GetLastWin32Error();
                        Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt26996Length38(), new string[] { (new Win32Exception(nErrorCode)).Message });
                    }

                    DisposeHandle(ref handle);
                }
                else
                {
                    Directory.SetLastWriteTimeUtc(sPath, dtLastWriteTime);
                }
            }
            catch (Exception Exp)
            {
                Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt26996Length38(), new string[] { Exp.Message });
            }
        }

        /// <summary>
        /// FileMode is cast to CreationDisposition by numeric value, so this depends on the two
        /// enums sharing the same numbers.
        /// </summary>
        private static void GetLongPathSourceFile(string sPath, FileMode fileMode, ref SafeFileHandle handle)
        {
            handle = NativeFileMethods.CreateFileW(PrependLongPathPrefix(sPath), NativeFileMethods.FileAccess.GenericRead | NativeFileMethods.FileAccess.GenericWrite, NativeFileMethods.FileShare.Read | NativeFileMethods.FileShare.Write, IntPtr.Zero, (NativeFileMethods.CreationDisposition)fileMode, NativeFileMethods.FileAttributes.BackupSemantics, IntPtr.Zero);

            // The error code is read straight after CreateFileW, while it still belongs to that
            // call.
            int nErrorCode = Marshal.GetLastWin32Error();

            // An invalid handle is logged but still returned through the ref parameter; the caller
            // decides what to do with it.
            if (handle.IsInvalid)
            {
                Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt29206Length34(), new string[] { (new Win32Exception(nErrorCode)).Message });
            }
        }

        /// <summary>
        /// Same as the overload above, but always opens an existing entry; used by the time
        /// setters.
        /// </summary>
        private static void GetLongPathSourceFile(string sPath, ref SafeFileHandle handle)
        {
            handle = NativeFileMethods.CreateFileW(PrependLongPathPrefix(sPath), NativeFileMethods.FileAccess.GenericRead | NativeFileMethods.FileAccess.GenericWrite, NativeFileMethods.FileShare.Read | NativeFileMethods.FileShare.Write, IntPtr.Zero, NativeFileMethods.CreationDisposition.OpenExisting, NativeFileMethods.FileAttributes.BackupSemantics, IntPtr.Zero);

            int nErrorCode = Marshal.GetLastWin32Error();

            if (handle.IsInvalid)
            {
                Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.NewGuid(), StringTable.ReadTextAt328Length28(), StringTable.ReadTextAt29206Length34(), new string[] { (new Win32Exception(nErrorCode)).Message });
            }
        }

        /// <summary>
        /// Sets the caller's variable to null after closing, so calling this again on the same
        /// variable does nothing.
        /// </summary>
        private static void DisposeHandle(ref SafeFileHandle handle)
        {
            if (handle != null)
            {
                handle.Close();
                handle.Dispose();
                handle = null;
            }
        }
    }
}
