namespace App.Core
{
    /// <summary>
    /// A value type, so copying it copies both strings. A default instance holds two nulls.
    /// </summary>
    public struct TextPair
    {
        /// <summary>
        /// To contain the first text of the pair
        /// </summary>
        public string first;

        /// <summary>
        /// To contain the second text of the pair
        /// </summary>
        public string second;

        /// <summary>
        /// Initialize the values of the pair
        /// </summary>
        public TextPair(string first, string second)
        {
            this.first = first;
            this.second = second;
        }
    }
}
