// Value converters of the export engine (namespace Converters, missing from the first commit), written from their
// callers in 014; members are added as the files that call them come into the build.
namespace Converters
{
    internal static class __n80dd726806ceb6238feabd1c
    {
        /// <summary>A CSV cell: the same quoting as the action logs (FormatHelper.StringMatcher).</summary>
        internal static string __nfeb47176d90926c05dadeb5c(string value) => FormatHelper.StringMatcher.Escape(value);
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
