using System;

namespace App.Models
{
    /// <summary>
    /// Represents the file object.
    /// </summary>
    public class FileRecord
    {
        #region Internals
        /// <summary>
        /// Plain holder with no checks; every field keeps its default (zero or null) until it is
        /// set.
        /// </summary>
        int mDepth;
        int mIndex;
        long mSize;
        string mPath;
        /// <summary>
        ///Gets or sets the Index
        /// </summary>
        public int Index
        {
            get { return mIndex; }
            set { mIndex = value; }
        }
        /// <summary>
        /// Gets or sets Depth
        /// </summary>
        public int Depth
        {
            get { return mDepth; }
            set { mDepth = value; }
        }

        /// <summary>
        /// Gets or sets Size
        /// </summary>
        public long Size
        {
            get { return mSize; }
            set { mSize = value; }
        }

        /// <summary>
        /// Gets or sets Path
        /// </summary>
        public string Path
        {
            get { return mPath; }
            set { mPath = value; }
        }

        #endregion
    }
}
