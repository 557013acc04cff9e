namespace App.Models
{
    /// <summary>
    /// Represents a pair of a key and a value.
    /// </summary>
    public class StringPair
    {
        /// <summary>
        /// Both fields start as null, and nothing here stops Key from staying null.
        /// </summary>
        string mValue;
        string mKey;

        /// <summary>
        /// Gets or sets Key
        /// </summary>
        public string Key
        {
            get { return mKey; }
            set { mKey = value; }
        }

        /// <summary>
        /// Gets or sets Value
        /// </summary>
        public string Value
        {
            get { return mValue; }
            set { mValue = value; }
        }
    }
}
