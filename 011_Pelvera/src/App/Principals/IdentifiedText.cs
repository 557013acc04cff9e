namespace App.Principals
{
    /// <summary>
    /// A text pair with a numeric identifier.
    /// </summary>
    public class IdentifiedText : TextPair
    {
        /// <summary>
        /// The identifier is kept apart from both texts and is never checked against them.
        /// </summary>
        internal IdentifiedText(int id, string valueText, string rawText)
            : base(valueText, rawText)
        {
            this.ID = id;
        }

        public int ID
        {
            get;
            internal set;
        }
    }
}
