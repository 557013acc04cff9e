// ListValueSplitter's quoting helper under the name BdcFields and DocumentImport call it by (missing from the first
// commit): 017's StringFormat.Quotes, as SiteContext's user filter (032's SPWeb user query) shows.
namespace ListValueSplitter
{
    public static partial class CsvFormatter
    {
        public static string Quotes(object value)
        {
            return Pelvera.Windows.Application.Text.StringFormat.Quotes(value);
        }
    }
}
