// The export engine's text helper (FormatHelper.StringMatcher, missing from the first commit), written from its
// callers in 014: the action logs quote their delimited fields with it, the rule exporter passes rule values
// through it, and the site walk compares URL prefixes with it.
using System;

namespace FormatHelper
{
    public static class StringMatcher
    {
        /// <summary>A field of a delimited log line as text, quoted when it holds a quote, a delimiter or a line
        /// break (quotes inside are doubled). Null becomes empty.</summary>
        public static string Escape(object field)
        {
            string value = Convert.ToString(field);
            if (string.IsNullOrEmpty(value))
            {
                return string.Empty;
            }
            if (value.IndexOfAny(new[] { '"', ',', ';', '\t', '\r', '\n' }) < 0)
            {
                return value;
            }
            return "\"" + value.Replace("\"", "\"\"") + "\"";
        }

        /// <summary>The same quoting, as the error log calls it.</summary>
        public static string EncodeString(object value) => Escape(value);

        /// <summary>Ordinal prefix test (callers lower-case both sides first).</summary>
        public static bool StartsWith(string value, string prefix)
        {
            return value != null && prefix != null && value.StartsWith(prefix, StringComparison.Ordinal);
        }
    }
}
