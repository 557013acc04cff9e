using System;

namespace Pelvera.XPlica
{
    /// <summary>
    /// Plain record of one browser history entry, its values kept as strings.
    /// </summary>
    public class IEHistoryEntry
    {
        #region Variable declaration
        public EntryType Type;
        public string SourceUrlName = "";
        public string LastAccessDate = "";
        public string HitRate = "";
        public string LastModifiedTime = "";
        public string LastSyncTime = "";
        public string UseCount = "";
        public string Url = "";
        public string Extension = "";
        public string HeaderInfo = "";
        #endregion
    }
}
