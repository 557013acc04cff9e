// The Windows file functions behind the long-path file I/O of FileSystem.LongPathFile and LongPathFile2 (missing
// from the first commit): kernel32's wide-character calls that take "\\?\"-prefixed paths, under the names each
// of the two versions calls them by. Where kernel32 is not there (Mono on Linux) a call throws, and the callers
// fall back to System.IO.
using System;
using System.Runtime.InteropServices;
using Microsoft.Win32.SafeHandles;

namespace d
{
    internal static class NativeFileMethods
    {
        /// <summary>MAX_PATH: from this length a file path takes the long-path form.</summary>
        internal const int MinLengthToUseLongPath = 260;
        internal const int LongPathLength = MinLengthToUseLongPath;

        /// <summary>MAX_PATH less room for an 8.3 file name: the longest ordinary directory path.</summary>
        internal const int SafeLengthForMaxFileNameLength = 248;
        internal const int MaxDirectoryLength = SafeLengthForMaxFileNameLength;

        internal const uint InvalidFileAttributes = 0xFFFFFFFF;
        internal const uint NoFileAttributes = InvalidFileAttributes;

        internal static readonly char[] PathSeparators = { '\\' };
        internal static readonly char[] SeparatorChars = PathSeparators;

        [Flags]
        internal enum FileAccess : uint
        {
            FileAppend = 0x00000004,
            GenericWrite = 0x40000000,
            GenericRead = 0x80000000,
            Write = GenericWrite,
            Read = GenericRead
        }

        [Flags]
        internal enum FileShare : uint
        {
            None = 0,
            Read = 1,
            Write = 2
        }

        internal enum CreationDisposition : uint
        {
            CreateNew = 1,
            CreateAlways = 2,
            OpenExisting = 3,
            OpenAlways = 4,
            TruncateExisting = 5
        }

        [Flags]
        internal enum FileAttributes : uint
        {
            Normal = 0x00000080,
            BackupSemantics = 0x02000000
        }

        /// <summary>WIN32_FIND_DATA; nFileSizeHigh and nFileSizeLow are the high and low halves of the file size.</summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        internal struct WIN32_FIND_DATA
        {
            public uint dwFileAttributes;
            public System.Runtime.InteropServices.ComTypes.FILETIME ftCreationTime;
            public System.Runtime.InteropServices.ComTypes.FILETIME ftLastAccessTime;
            public System.Runtime.InteropServices.ComTypes.FILETIME ftLastWriteTime;
            public uint nFileSizeHigh;
            public uint nFileSizeLow;
            public uint dwReserved0;
            public uint dwReserved1;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 260)]
            public string cFileName;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 14)]
            public string cAlternateFileName;
        }

        [DllImport("kernel32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern SafeFileHandle CreateFileW(string lpFileName, FileAccess dwDesiredAccess, FileShare dwShareMode, IntPtr lpSecurityAttributes, CreationDisposition dwCreationDisposition, FileAttributes dwFlagsAndAttributes, IntPtr hTemplateFile);

        [DllImport("kernel32.dll", EntryPoint = "CreateFileW", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern SafeFileHandle CreateFile(string lpFileName, FileAccess dwDesiredAccess, FileShare dwShareMode, IntPtr lpSecurityAttributes, CreationDisposition dwCreationDisposition, FileAttributes dwFlagsAndAttributes, IntPtr hTemplateFile);

        [DllImport("kernel32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool CreateDirectoryW(string lpPathName, IntPtr lpSecurityAttributes);

        [DllImport("kernel32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool RemoveDirectoryW(string lpPathName);

        [DllImport("kernel32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern uint GetFileAttributesW(string lpFileName);

        [DllImport("kernel32.dll", EntryPoint = "GetFileAttributesW", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern uint GetFileAttributes(string lpFileName);

        [DllImport("kernel32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern uint GetShortPathNameW(string lpszLongPath, [Out] char[] lpszShortPath, int cchBuffer);

        [DllImport("kernel32.dll", EntryPoint = "GetShortPathNameW", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern uint GetShortPathName(string lpszLongPath, [Out] char[] lpszShortPath, int cchBuffer);

        [DllImport("kernel32.dll", SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool SetFileTime(SafeFileHandle hFile, ref long lpCreationTime, ref long lpLastAccessTime, ref long lpLastWriteTime);

        [DllImport("kernel32.dll", EntryPoint = "SetFileTime", SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool li(SafeFileHandle hFile, ref long lpCreationTime, ref long lpLastAccessTime, ref long lpLastWriteTime);

        /// <summary>SetFilePointer.</summary>
        [DllImport("kernel32.dll", EntryPoint = "SetFilePointer", SetLastError = true)]
        internal static extern uint SetFilePointer(SafeFileHandle hFile, int lDistanceToMove, IntPtr lpDistanceToMoveHigh, uint dwMoveMethod);

        /// <summary>FindFirstFileW: the file's find data (its size among them).</summary>
        [DllImport("kernel32.dll", EntryPoint = "FindFirstFileW", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern SafeFileHandle FindFirstFile(string lpFileName, out WIN32_FIND_DATA lpFindFileData);

        /// <summary>CopyFileW.</summary>
        [DllImport("kernel32.dll", EntryPoint = "CopyFileW", CharSet = CharSet.Unicode, SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool CopyFileW(string lpExistingFileName, string lpNewFileName, [MarshalAs(UnmanagedType.Bool)] bool bFailIfExists);

        /// <summary>MoveFileW.</summary>
        [DllImport("kernel32.dll", EntryPoint = "MoveFileW", CharSet = CharSet.Unicode, SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool MoveFileW(string lpExistingFileName, string lpNewFileName);

        /// <summary>DeleteFileW.</summary>
        [DllImport("kernel32.dll", EntryPoint = "DeleteFileW", CharSet = CharSet.Unicode, SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool DeleteFileW(string lpFileName);
    }
}
