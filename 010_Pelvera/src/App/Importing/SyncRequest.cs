using System.Collections.Generic;
using CallbackContracts;
using RemoteSiteModel;

namespace App.Importing
{
    public partial class SyncRequest
    {
        /// <summary>
        /// Progress display and enabled state default to true, while recursion and retries default
        /// to off and zero.
        /// </summary>
        bool showProgress = true;
        bool isEnabled = true;
        bool recursive;
        int retries;
        string title = string.Empty;
        string summary = string.Empty;
        double ratio;
        /// <summary>
        /// Result stays null until assigned, so readers must check before use.
        /// </summary>
        ItemInfo result;
        ///<summary>
        /// Initializes a new instance of the SyncRequest class. 
        ///</summary>
        public SyncRequest()
        { }
        /// <summary>
        /// Envelope, Entries, Sources and Mappings read fields declared in another part of this
        /// partial class; they may be null until set.
        /// </summary>
        public CallbackContracts.ImportContext Envelope
        {
            get { return envelope; }
            set { envelope = value; }
        }
        public RemoteSiteModel.NamedField[] Entries
        {
            get { return entries; }
            set { entries = value; }
        }
        public RemoteSiteModel.NamedField[] Sources
        {
            get { return sources; }
            set { sources = value; }
        }
        /// <summary>
        /// Mappings keys use CacheKey, so lookups depend on that type's equality rules.
        /// </summary>
        public System.Collections.Generic.Dictionary<CacheKey, System.Collections.Specialized.StringCollection> Mappings
        {
            get { return mappings; }
            set { mappings = value; }
        }
        public ItemInfo Result
        {
            get { return result; }
            set { result = value; }
        }
        public string Title
        {
            get { return title; }
            set { title = value; }
        }
        public string Summary
        {
            get { return summary; }
            set { summary = value; }
        }

        public double Ratio
        {
            get { return ratio; }
            set { ratio = value; }
        }
        public int Retries
        {
            get { return retries; }
            set { retries = value; }
        }
        public bool IsEnabled
        {
            get { return isEnabled; }
            set { isEnabled = value; }
        }
        public bool ShowProgress
        {
            get { return showProgress; }
            set { showProgress = value; }
        }
        public bool Recursive
        {
            get { return recursive; }
            set { recursive = value; }
        }
    }
}
