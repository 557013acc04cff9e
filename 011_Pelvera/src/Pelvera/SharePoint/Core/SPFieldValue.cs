namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Represents the output of a user field.
    /// </summary>
    public partial class SPFieldValue
    {
        /// <summary>
        /// Display and raw text are the same when the field has no separate raw form.
        /// </summary>
        internal SPFieldValue(string value)
        {
            ValueText = value;
            RawText = value;
        }

        /// <summary>
        /// Used when the displayed text differs from the stored raw value.
        /// </summary>
        internal SPFieldValue(string value, string rawValue)
        {
            ValueText = value;
            RawText = rawValue;
        }

        /// <summary>
        /// Gets the Display Name of the user.
        /// </summary>
        public string ValueText
        {
            get;
            internal set; 
        }

        /// <summary>
        /// Gets the login name of the user used to access the value of this field.
        /// </summary>
        public string RawText
        {
            get;
            internal set;
        }
    }
}
