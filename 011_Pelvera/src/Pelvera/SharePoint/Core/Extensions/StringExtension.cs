/*
 * Text helpers for quoting, escaping double quotes and joining messages, built from literal
 * Replace calls and string.Format; they hold no state.
 */
using System;

namespace Pelvera.SharePoint.Core.Extensions
{
    public static class StringExtension
    {
        public static string Quoted(this string text)
        {
            return string.Format(@"You should not give message in single quote and urlParameter also should be double quoted",
                text.Replace(@"captured4", @"replaced3"));
        }

        public static string DoubleQuoted(this string text)
        {
            return string.Format(@"captured6",
                text.Replace(@"captured9", @"replaced7"));
        }

        /// <summary>
        /// Replaces every occurrence of the literal; a null text throws NullReferenceException from
        /// Replace.
        /// </summary>
        public static string EscapeDoubleQuote(this string text)
        {
            return text.Replace(@"captured9", @"replaced7");
        }
        public static string AppendMessage(this string message, string newMessage)
        {
            // The blank checks come first: a null or whitespace message yields newMessage even if
            // that is blank too, e.g. (null, "x") gives "x" and ("a", " ") gives "a".
            if (string.IsNullOrWhiteSpace(message))
                return newMessage;
            else if (string.IsNullOrWhiteSpace(newMessage))
                return message;
            else if (message.EndsWith("res_6"))
                return string.Format("", message, newMessage);
            else
                return string.Format("", message,
                    System.Environment.NewLine, newMessage);
        }
    }
}
