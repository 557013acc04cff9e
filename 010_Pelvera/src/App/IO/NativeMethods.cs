// Win32 declarations and helpers that the long-path file helpers of App.IO call (g.NativeMethods, g.NativeFileMethods); the
// first commit calls them and does not hold them. Written from their callers: each maps to the kernel32/shlwapi
// function its call site implies. They run on Windows; under Mono the helpers take them only for paths past
// MAX_PATH. NativeFileMethods.GetFolderSize (counting a folder's content) is managed code.
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using Microsoft.Win32.SafeHandles;

namespace g
{
    internal static class NativeMethods
    {
        /// <summary>MAX_PATH: paths this long or longer take the extended (\\?\) form.</summary>
        internal const int MaxPath = 260;

        /// <summary>The longest directory path the plain calls accept (MAX_PATH less room for an 8.3 name).</summary>
        internal const int MaxDirectoryPath = 248;

        /// <summary>2^32: joins the high and low halves of a file size.</summary>
        internal const long SizeHighMultiplier = 4294967296L;

        /// <summary>The separators trimmed from the front of a UNC path before its extended prefix is added.</summary>
        internal static readonly char[] UncLeadingSeparators = { '\\' };

        [Flags]
        internal enum FileAccess : uint
        {
            GenericRead = 0x80000000,
            GenericWrite = 0x40000000
        }

        /// <summary>WIN32_FIND_DATA (the times and the short name under the names FileUtils reads them by).</summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        internal struct FileInformation
        {
            internal FileAttributes dwFileAttributes;
            internal System.Runtime.InteropServices.ComTypes.FILETIME ftCreationTime;
            internal System.Runtime.InteropServices.ComTypes.FILETIME ftLastAccessTime;
            internal System.Runtime.InteropServices.ComTypes.FILETIME ftLastWriteTime;
            internal int nFileSizeHigh;
            internal int nFileSizeLow;
            internal int reserved0;
            internal int reserved1;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = MaxPath)]
            internal string cFileName;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 14)]
            internal string cAlternateFileName;
        }

        /// <summary>A find handle, closed with FindClose.</summary>
        internal sealed class NativeFileHandle : SafeHandleZeroOrMinusOneIsInvalid
        {
            private NativeFileHandle() : base(true)
            {
            }

            protected override bool ReleaseHandle()
            {
                return FindClose(handle);
            }
        }

        [DllImport("kernel32.dll", EntryPoint = "GetFullPathNameW", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern uint GetFullPathName(string lpFileName, uint nBufferLength, StringBuilder lpBuffer, IntPtr lpFilePart);

        [DllImport("kernel32.dll", EntryPoint = "GetFileAttributesW", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern FileAttributes GetFileAttributes(string lpFileName);

        [DllImport("kernel32.dll", EntryPoint = "CreateDirectoryW", CharSet = CharSet.Unicode, SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool CreateDirectory(string lpPathName, IntPtr lpSecurityAttributes);

        [DllImport("kernel32.dll", EntryPoint = "RemoveDirectoryW", CharSet = CharSet.Unicode, SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool RemoveDirectory(string lpPathName);

        [DllImport("kernel32.dll", EntryPoint = "DeleteFileW", CharSet = CharSet.Unicode, SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool DeleteFile(string lpFileName);

        [DllImport("kernel32.dll", EntryPoint = "GetShortPathNameW", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern uint GetShortPathName(string lpszLongPath, [Out] char[] lpszShortPath, int cchBuffer);

        [DllImport("kernel32.dll", EntryPoint = "GetLongPathNameW", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern uint GetLongPathName(string lpszShortPath, StringBuilder lpszLongPath, int cchBuffer);

        [DllImport("kernel32.dll", EntryPoint = "MoveFileW", CharSet = CharSet.Unicode, SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool MoveFile(string lpExistingFileName, string lpNewFileName);

        [DllImport("kernel32.dll", EntryPoint = "CopyFileW", CharSet = CharSet.Unicode, SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool CopyFile(string lpExistingFileName, string lpNewFileName, [MarshalAs(UnmanagedType.Bool)] bool bFailIfExists);

        [DllImport("kernel32.dll", EntryPoint = "FindFirstFileW", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern NativeFileHandle FindFirstFile(string lpFileName, out FileInformation lpFindFileData);

        [DllImport("kernel32.dll", EntryPoint = "FindNextFileW", CharSet = CharSet.Unicode, SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool FindNextFile(NativeFileHandle hFindFile, out FileInformation lpFindFileData);

        [DllImport("kernel32.dll", SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        private static extern bool FindClose(IntPtr hFindFile);

        [DllImport("kernel32.dll", EntryPoint = "FormatMessageW", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern int FormatMessage(int dwFlags, IntPtr lpSource, int dwMessageId, int dwLanguageId, StringBuilder lpBuffer, int nSize, IntPtr vaListArguments);

        [DllImport("shlwapi.dll", EntryPoint = "StrFormatByteSizeW", CharSet = CharSet.Unicode)]
        internal static extern IntPtr StrFormatByteSize(long qdw, StringBuilder pszBuf, int cchBuf);

        /// <summary>The HRESULT of a Win32 error code (HRESULT_FROM_WIN32).</summary>
        internal static int HResultFromWin32(int errorCode)
        {
            return errorCode <= 0 ? errorCode : unchecked((int)0x80070000 | (errorCode & 0xFFFF));
        }
    }

    internal static class NativeFileMethods
    {
        [DllImport("kernel32.dll", EntryPoint = "CreateFileW", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern SafeFileHandle CreateFile(string lpFileName, NativeMethods.FileAccess dwDesiredAccess, uint dwShareMode, IntPtr lpSecurityAttributes, uint dwCreationDisposition, uint dwFlagsAndAttributes, IntPtr hTemplateFile);

        [DllImport("kernel32.dll", EntryPoint = "GetShortPathNameW", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern uint GetShortPathName(string lpszLongPath, StringBuilder lpszShortPath, int cchBuffer);

        /// <summary>
        /// Counts the files and folders under a folder, to the given depth (-1: every level, 0: the folder's own
        /// entries), and returns the total size of the files.
        /// </summary>
        internal static long GetFolderSize(string path, int depth, out int fileCount, out int directoryCount)
        {
            fileCount = 0;
            directoryCount = 0;
            long size = 0;
            var folder = new DirectoryInfo(path);
            foreach (var file in folder.GetFiles())
            {
                fileCount++;
                size += file.Length;
            }
            foreach (var child in folder.GetDirectories())
            {
                directoryCount++;
                if (depth != 0)
                {
                    int files, directories;
                    size += GetFolderSize(child.FullName, depth < 0 ? depth : depth - 1, out files, out directories);
                    fileCount += files;
                    directoryCount += directories;
                }
            }
            return size;
        }
    }
}
