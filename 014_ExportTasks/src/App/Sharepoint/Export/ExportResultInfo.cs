/*
 * Holds the outcome of one export pass: a list of item version records, a record count, and the
 * last item and folder query strings. Each public property reads and writes its backing member
 * with no checks.
 */
using System.Collections.Generic;

namespace App.Sharepoint.Export
{
    internal class ExportResultInfo
    {
        // Fields
        private List<ItemVersionRecord> items;

        // Methods
        public ExportResultInfo()
        {
            // The list starts empty, so Items is null only if a caller assigns null.
            this.items = new List<ItemVersionRecord>();
        }

        // Properties
        public List<ItemVersionRecord> Items
        {
            get { return this.items; }
            set { this.items = value; }
        }

        private long recordCount { get; set; }
        public long RecordCount
        {
            get { return this.recordCount; }
            set { this.recordCount = value; }
        }
        private string _itemLastQualifiedQueryString { get; set; }
        public string LastItemQuery
        {
            get { return this._itemLastQualifiedQueryString; }
            set { this._itemLastQualifiedQueryString = value; }
        }
        private string _folderLastQualifiedQueryString { get; set; }
        public string LastFolderQuery
        {
            get { return this._folderLastQualifiedQueryString; }
            set { this._folderLastQualifiedQueryString = value; }
        }
    }
}
