namespace Cache
{
    /// <summary>
    /// Plain holder for one cache record; the string fields start empty rather than null.
    /// </summary>
    public class CacheEntry
    {
        #region Define Variables
        public Pelvera.SPListX.EntryType Kind;
        public string Url = "";
        public string Name = "";
        public string LocalPath = "";
        public string Extension = "";
        public string Header = "";
        public string Tag = "";
        public string Etag = "";
        public string Charset = "";
        public string Comment = "";
        #endregion
    }
}
