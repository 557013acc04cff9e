/*
 * String helpers for joining messages, splitting at a separator and URL escaping. EscapeChars
 * percent-encodes the fixed specialChars set, which InvalidChars also exposes. EscapeUri runs
 * EscapeChars after Uri.EscapeUriString, and the base-URI overload of UrlDecodeSafe runs it before
 * resolving, so those characters reach the URI as literal text. The format and replacement strings
 * used by FormatEscaped, FormatQuoted and JoinWithNewLine come from ResourceStrings.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml.Linq;
using System.Xml.XPath;
using Diagnostics2;

namespace App.Helpers
{
    /// <summary>
    /// Extensions for String datatype
    /// </summary>
    public static class StringExtensions
    {
        /// <summary>
        /// These are the characters the escaping helpers percent-encode. None of them is '%' or a
        /// hex digit, so an escape already produced is never rewritten by a later pass.
        /// </summary>
        private static readonly char[] specialChars = { '+', '#', '{', '}', '^', '~', '[', ']', '`', ';', '@', '=', '&', '$' };

        public static string FormatEscaped(this string value)
        {
            // A null value is formatted as an empty string rather than throwing.
            return string.Format(ResourceStrings.fqt(), value?.Replace(ResourceStrings.eyf(), ResourceStrings.fqu()) ?? string.Empty);
        }

        public static string FormatQuoted(this string value)
        {
            return string.Format(ResourceStrings.fqs(), value?.Replace(ResourceStrings.fqq(), ResourceStrings.fqr()) ?? string.Empty);
        }

        public static string ReplaceInvalidChars(this string value)
        {
            // Makes the same replacement as FormatQuoted but without the null fallback or the
            // surrounding format, so value must not be null.
            return value.Replace(ResourceStrings.fqq(), ResourceStrings.fqr());
        }

        /// <summary>
        /// Get reverse string
        /// </summary>
        public static string Reverse(this string inputString)
        {
            // Builds the result one character at a time from the end, so "abc" gives "cba"; an
            // empty string returns empty.
            string reverseString = string.Empty;

            for (int i = inputString.Length - 1; i >= 0; i--)
            {
                reverseString = reverseString + inputString[i];
            }
            return reverseString;
        }

        /// <summary>
        /// check whether string is palindrom
        /// </summary>
        /// <returns>true if palindrom else return false</returns>
        public static bool IsPalindrome(this string inputString)
        {
            string reverseString = string.Empty;

            for (int i = inputString.Length - 1; i >= 0; i--)
            {
                reverseString = reverseString + inputString[i];
            }
            // The comparison ignores case, so "Level" reversed to "leveL" still counts; an empty
            // string is a palindrome.
            if (string.Equals(inputString, reverseString, StringComparison.InvariantCultureIgnoreCase))
                return true;
            else
                return false;
        }

        /// <summary>
        /// Add new message to existing message
        /// </summary>
        public static string JoinWithNewLine(this string existingMessage, string newMessage)
        {
            // Whitespace-only counts as empty, so a blank existing message yields newMessage as it
            // is, even when that is null or blank too.
            if (string.IsNullOrWhiteSpace(existingMessage))
                return newMessage;
            else if (string.IsNullOrWhiteSpace(newMessage))
                return existingMessage;
            else if (existingMessage.EndsWith(ResourceStrings.fmz()))
                return string.Format(ResourceStrings.ehc(), existingMessage, newMessage);
            else
                return string.Format(ResourceStrings.eot(), existingMessage, Environment.NewLine, newMessage);
        }

        /// <summary>
        /// Gets clean PointName
        /// </summary>
        /// <param name="pointName">Input PointName</param>
        public static string AfterSeparator(this string pointName)
        {
            if (string.IsNullOrEmpty(pointName))
                return string.Empty;
            int rIndex = pointName.IndexOf(ResourceStrings.evf());
            if (rIndex >= 0)
                return pointName.Substring(rIndex + 2);
            else
                return pointName;
        }

        /// <summary>
        /// Gets parent PointName
        /// </summary>
        /// <param name="pointName">Input PointName</param>
        public static string BeforeSeparator(this string pointName)
        {
            if (string.IsNullOrEmpty(pointName))
                return string.Empty;
            int rIndex = pointName.IndexOf(ResourceStrings.evf());
            // Returns the text before the first separator, the counterpart of AfterSeparator.
            return rIndex > -1 ? pointName.Substring(0, rIndex
                ) : pointName;
        }

        /// <summary>
        /// To hold special characters which are unsupported by Uri.EscapeDataString
        /// </summary>
        /// <returns>Returns special character list for validation</returns>
        public static IEnumerable<char> InvalidChars
        {
            get
            {
                return specialChars;
            }
        }

        /// <summary>
        /// Each special character becomes its Uri.HexEscape form, so '#' becomes "%23"; other
        /// characters, existing percent escapes included, are untouched.
        /// </summary>
        public static string EscapeChars(string str)
        {
            var sb = new StringBuilder(str);
            foreach (char ch in specialChars)
            {
                string hexEscape = Uri.HexEscape(ch);
                sb.Replace(ch.ToString(), hexEscape);
            }
            return sb.ToString();
        }

        public static string EscapeUri(string str)
        {
            // EscapeUriString leaves characters such as '#' and '+' as they are, and EscapeChars
            // finishes them, so "a b#c" becomes "a%20b%23c".
            var encodedStr = Uri.EscapeUriString(str);
            return EscapeChars(encodedStr);
        }

        public static string UrlDecodeSafe(string decodedStr)
        {
            if (string.IsNullOrEmpty(decodedStr))
                return string.Empty;

            // HttpUtility.UrlDecode also turns '+' into a space.
            return System.Web.HttpUtility.UrlDecode(decodedStr);
        }

        public static string UrlDecodeSafe(Uri baseUri, string decodedStr)
        {
            if (string.IsNullOrEmpty(decodedStr))
                return string.Empty;

            var strUri = new Uri(baseUri, EscapeChars(decodedStr));
            string absoluteUri = strUri.AbsoluteUri;
            return System.Web.HttpUtility.UrlDecode(absoluteUri);
        }
    }
}
