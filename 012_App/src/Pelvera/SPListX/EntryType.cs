using System;

namespace Pelvera.SPListX
{
    /// <summary>
    /// Bit flags, so a single entry can combine several values, e.g. Normal | UrlHistory = 2097153.
    /// </summary>
    [Flags]
    public enum EntryType : int
    {
        Unknown = 0,
        Normal = 1,
        Sticky = 4,
        Edited = 8,
        TrackOffline = 16,
        TrackOnline = 32,
        Sparse = 65536,
        Cookie = 1048576,
        UrlHistory = 2097152,
    }
}
