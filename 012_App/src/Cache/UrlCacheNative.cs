using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Cache
{
    public class UrlCacheNative
    {
        #region Private Structure
        /// <summary>
        /// Explicit layout with 4-byte pointer slots matches the native entry only in a 32-bit
        /// process; in a 64-bit process every field after StructSize would be read at the wrong
        /// offset.
        /// </summary>
        [StructLayout(LayoutKind.Explicit, Size = 80)]
        struct CacheEntryInfo
        {
            [FieldOffset(0)]
            public uint StructSize;
            [FieldOffset(4)]
            public IntPtr SourceUrlName;
            [FieldOffset(8)]
            public IntPtr LocalFileName;
            [FieldOffset(12)]
            public uint CacheEntryType;
            [FieldOffset(16)]
            public uint UseCount;
            [FieldOffset(20)]
            public uint HitRate;
            [FieldOffset(24)]
            public uint SizeLow;
            [FieldOffset(28)]
            public uint SizeHigh;
            [FieldOffset(32)]
            public FileTime LastModifiedTime;
            [FieldOffset(40)]
            public FileTime ExpireTime;
            [FieldOffset(48)]
            public FileTime LastAccessTime;
            [FieldOffset(56)]
            public FileTime LastSyncTime;
            [FieldOffset(64)]
            public IntPtr HeaderInfo;
            [FieldOffset(68)]
            public uint HeaderInfoSize;
            [FieldOffset(72)]
            public IntPtr FileExtension;
            [FieldOffset(76)]
            public uint ExemptDelta;
            /// <summary>
            /// Shares offset 76 with ExemptDelta, so both names read the same four bytes.
            /// </summary>
            [FieldOffset(76)]
            public uint ExemptDeltaAlias;
        }
        struct FileTime
        {
            public int LowDateTime;
            public int HighDateTime;
        }
        struct SystemTime
        {
            public Int16 Year;
            public Int16 Month;
            public Int16 DayOfWeek;
            public Int16 Day;
            public Int16 Hour;
            public Int16 Minute;
            public Int16 Second;
            public Int16 Milliseconds;
        }
        #endregion

        #region Api Import
        [DllImport("KERNEL32", EntryPoint = "FileTimeToLocalFileTime", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
        private static extern int FileTimeToLocalFileTime(ref FileTime p0, ref FileTime p1);
        [DllImport("KERNEL32", EntryPoint = "FileTimeToSystemTime", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
        private static extern int FileTimeToSystemTime(ref FileTime p0, ref SystemTime p1);
        [DllImport("wininet.dll", CharSet = CharSet.Auto,
            SetLastError = true, EntryPoint = "FindFirstUrlCacheGroup",
            CallingConvention = CallingConvention.StdCall)]
        static extern IntPtr FindFirstUrlCacheGroup(int p0, int p1, IntPtr p2, int p3, ref long p4, IntPtr p5);
        [DllImport(@"wininet.dll", SetLastError = true, CharSet = CharSet.Auto, EntryPoint = "FindNextUrlCacheGroup", CallingConvention = CallingConvention.StdCall)]
        static extern bool FindNextUrlCacheGroup(IntPtr p0, ref long p1, IntPtr p2);
        [DllImport("wininet.dll", CharSet = CharSet.Auto,
            SetLastError = true, EntryPoint = "DeleteUrlCacheGroup",
            CallingConvention = CallingConvention.StdCall)]
        static extern bool DeleteUrlCacheGroup(long p0, int p1, IntPtr p2);
        [DllImport("wininet.dll", CharSet = CharSet.Auto,
            SetLastError = true, EntryPoint = "FindFirstUrlCacheEntryA",
            CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr FindFirstUrlCacheEntryA([MarshalAs(UnmanagedType.LPStr)] string p0, IntPtr p1, [MarshalAs(UnmanagedType.U4)] ref int p2);
        [DllImport("wininet.dll", CharSet = CharSet.Auto,
            SetLastError = true, EntryPoint = "FindNextUrlCacheEntryA",
            CallingConvention = CallingConvention.StdCall)]
        static extern bool FindNextUrlCacheEntryA(IntPtr p0, IntPtr p1, ref int p2);
        [DllImport("wininet.dll", CharSet = CharSet.Auto,
            SetLastError = true, EntryPoint = "DeleteUrlCacheEntryA",
            CallingConvention = CallingConvention.StdCall)]
        static extern bool DeleteUrlCacheEntryA(IntPtr p0);
        [DllImport("wininet.dll", SetLastError = true, EntryPoint = "FindCloseUrlCache",
            CallingConvention = CallingConvention.StdCall)]
        static extern bool FindCloseUrlCache(IntPtr p0);
        #endregion

        #region Define Api Constants
        const int CacheGroupSearchAll = 0;
        const int ErrorNoMoreItems = 259;
        const Int32 ErrorSuccess = 0;
        const Int32 ErrorInvalidFunction = 1;
        const Int32 ErrorFileNotFound = 2;
        const Int32 ErrorAccessDenied = 5;
        const Int32 ErrorInsufficientBuffer = 122;
        const int MaxPath = 260;
        const int MaxCacheEntryInfoSize = 4096;
        const int CacheGroupFlagNone = 0;
        const int CacheGroupFlag = 0x00000040;
        const Int32 CacheEntryAttribute = 0x000000040;
        const Int64 UrlHistoryNormalEntry = 0x00200001;
        const Int32 EditedCacheEntry = 0x00000008;
        const Int32 TrackOfflineCacheEntry = 0x00000010;
        const Int32 TrackOnlineCacheEntry = 0x00000020;
        const Int32 CacheEntryFlag = 0x00000040;
        const Int32 SparseCacheEntry = 0x00010000;
        const Int32 CookieCacheEntry = 0x00100000;
        const Int32 UrlHistoryCacheEntry = 0x00200000;
        const Int64 EntryFilter = 0x00300029;
        #endregion

        #region Enumeration Functions
        /// <summary>
        /// Returns each distinct source address in cache order; an empty list when the cache has
        /// nothing to enumerate. A non-null worker is polled after each entry and can end the walk
        /// early.
        /// </summary>
        public static List<string> ListCacheEntries(WizardViews.__nf8556c77ce787ead4d373311 worker)
        {
            long groupId = 0;
            int entrySize = 0;
            int bufferSize = 0;
            bool found = false;
            List<string> urls = new List<string>();
            IntPtr handle = FindFirstUrlCacheGroup(0, 0, IntPtr.Zero, 0, ref groupId, IntPtr.Zero);
            // Only returns early when a group handle came back together with ErrorNoMoreItems;
            // otherwise enumeration continues regardless of the group result.
            if (!handle.Equals(IntPtr.Zero) & ErrorNoMoreItems.Equals(Marshal.GetLastWin32Error())) { FindCloseUrlCache(handle); return urls; }
            if (!handle.Equals(IntPtr.Zero)) { FindCloseUrlCache(handle); }
            //First call
            handle = FindFirstUrlCacheEntryA(null, IntPtr.Zero, ref entrySize);
            //Nomore Results
            if (handle.Equals(IntPtr.Zero) & ErrorNoMoreItems.Equals(Marshal.GetLastWin32Error())) { return urls; }
            // The buffer is sized to the first entry; later entries larger than this trigger a
            // reallocation below.
            bufferSize = entrySize;
            IntPtr buffer = Marshal.AllocHGlobal(bufferSize);
            handle = FindFirstUrlCacheEntryA(null, buffer, ref entrySize);
            while (true)
            {
                CacheEntryInfo entry = (CacheEntryInfo)Marshal.PtrToStructure(buffer, typeof(CacheEntryInfo));
                // Reset before every FindNext call, because the call overwrites entrySize with the
                // size it needed.
                entrySize = bufferSize;
                string url = Marshal.PtrToStringAnsi(entry.SourceUrlName);
                // Contains is a linear scan, so deduplication costs O(n) per entry and O(n²) over
                // the whole cache.
                if (!urls.Contains(url))
                {
                    urls.Add(url);
                }
                found = FindNextUrlCacheEntryA(handle, buffer, ref entrySize);
                // Stops on end of enumeration, on a failure that did not report a larger size, or
                // on cancellation from the worker.
                if (!found & ErrorNoMoreItems.Equals(Marshal.GetLastWin32Error()) || !found & entrySize == bufferSize || (worker != null && worker.CancelRequested()))
                {
                    break;
                }
                else
                {
                    // A failure that reports a bigger entrySize means the buffer was too small:
                    // grow it to that size and retry the same entry, e.g. bufferSize 600 and
                    // needed 900 grows the buffer to 900.
                    if (!found & entrySize > bufferSize)
                    {
                        bufferSize = entrySize;
                        IntPtr newSize = new IntPtr(bufferSize);
                        buffer = Marshal.ReAllocHGlobal(buffer, newSize);
                        found = FindNextUrlCacheEntryA(handle, buffer, ref entrySize);
                    }
                }
            }
            // The buffer is freed only on normal loop exit; an exception inside the loop leaves it
            // allocated.
            if (!handle.Equals(IntPtr.Zero)) { FindCloseUrlCache(handle); }
            Marshal.FreeHGlobal(buffer);
            return urls;
        }
        #endregion

        #region FileTime Conversions
        /// <summary>
        /// Converts in place, so the caller's FileTime is changed to local time. A zero year from
        /// the conversion maps to DateTime.MinValue; milliseconds are dropped.
        /// </summary>
        private static System.DateTime ToLocalDateTime(ref FileTime time)
        {
            SystemTime systemTime = new SystemTime();
            FileTime localTime = new FileTime();
            FileTimeToLocalFileTime(ref time, ref localTime);
            time = localTime;
            FileTimeToSystemTime(ref time, ref systemTime);
            if (systemTime.Year != 0)
            {
                return new System.DateTime(systemTime.Year, systemTime.Month, systemTime.Day, systemTime.Hour, systemTime.Minute, systemTime.Second);
            }
            else
            {
                return DateTime.MinValue;
            }
        }
        #endregion
    }
}
