/*
 * Holds a display text together with its raw text; the one-argument constructor sets both to the
 * same string.
 */
namespace App.Principals
{
    /// <summary>
    /// A value text together with its raw text.
    /// </summary>
    public class TextPair
    {
        internal TextPair(string text)
        {
            this.ValueText = text;
            this.RawText = text;
        }

        internal TextPair(string valueText, string rawText)
        {
            this.ValueText = valueText;
            this.RawText = rawText;
        }

        /// <summary>
        /// Both setters are internal, so public callers can only read the two texts.
        /// </summary>
        public string ValueText
        {
            get;
            internal set;
        }

        public string RawText
        {
            get;
            internal set;
        }
    }
}
