// Value converters of the export engine (namespace Converters, missing from the first commit), written from their
// callers in 014; members are added as the files that call them come into the build.
namespace Converters
{
    internal static class TextConverter
    {
        /// <summary>A CSV cell: the same quoting as the action logs (FormatHelper.StringMatcher).</summary>
        internal static string EscapeCsvCell(string value) => FormatHelper.StringMatcher.Escape(value);

        /// <summary>A column value without the lists web service's "id;#" tag (ValueConverter.Normalize).</summary>
        internal static string StripIdPrefix(string value) => ValueConverter.Normalize(value);

        internal static string BuildKey(string url) => UrlHelper.BuildKey(url);

        internal static string BuildKey(System.Uri webUri, string url) => UrlHelper.BuildKey(webUri, url);

        internal static string EscapeQueryLiteral(string text) => UrlHelper.Encode(text);
    }

    /// <summary>A yes/no column's value as the metadata file shows it.</summary>
    internal static class BooleanConverter
    {
        internal static string ToYesNo(bool value) => value ? "Yes" : "No";
    }

    /// <summary>A date as the version columns are matched by it: to the whole second.</summary>
    internal static class VersionDateConverter
    {
        internal static System.DateTime TruncateToSeconds(System.DateTime value) => new System.DateTime(value.Year, value.Month, value.Day, value.Hour, value.Minute, value.Second, value.Kind);
    }

    /// <summary>
    /// The addresses the task family keys its items by (the file tasks also call it UrlConverter, UrlExtensions and
    /// UrlUtility):
    /// an item's key is its server-relative address, its source address the absolute one.
    /// </summary>
    internal static class UrlHelper
    {
        /// <summary>The key of a server-relative address: the address without a closing slash.</summary>
        internal static string BuildKey(string url) => (url ?? string.Empty).TrimEnd('/');

        internal static string Normalize(string url) => BuildKey(url);

        /// <summary>The absolute address of a server-relative one on the web's host.</summary>
        internal static string BuildKey(System.Uri webUri, string url) => new System.Uri(webUri, url ?? string.Empty).AbsoluteUri;

        internal static string Normalize(System.Uri webUri, string url) => BuildKey(webUri, url);

        internal static string GetAbsoluteUrl(System.Uri webUri, string url) => BuildKey(webUri, url);

        internal static string Combine(System.Uri webUri, string url) => BuildKey(webUri, url);

        /// <summary>Text for a quoted literal of the export database's queries: quotes doubled.</summary>
        internal static string Encode(string text) => (text ?? string.Empty).Replace("'", "''");

        internal static string EscapeQueryText(string text) => Encode(text);

        internal static string EscapeQueryValue(string text) => Encode(text);

        internal static string CombineUrl(System.Uri webUri, string url) => BuildKey(webUri, url);

        internal static string ToAbsoluteUrl(System.Uri webUri, string url) => BuildKey(webUri, url);
    }

    /// <summary>Values of the lists web service's rows as the list exporter reads them.</summary>
    internal static class ValueConverter
    {
        /// <summary>A row value without its "id;#" tag ("5;#/Shared Documents/a.txt" gives the path).</summary>
        internal static string Normalize(string value)
        {
            if (value == null)
            {
                return string.Empty;
            }
            int marker = value.IndexOf(";#", System.StringComparison.Ordinal);
            return marker >= 0 ? value.Substring(marker + 2) : value;
        }

        /// <summary>Text for an XML attribute of a query option.</summary>
        internal static string Escape(string value) => System.Security.SecurityElement.Escape(value ?? string.Empty);
    }

    internal static class LinkEncoder
    {
        /// <summary>A link as a text argument of a spreadsheet formula: quotes doubled.</summary>
        internal static string Encode(string link) => (link ?? string.Empty).Replace("\"", "\"\"");
    }
}
