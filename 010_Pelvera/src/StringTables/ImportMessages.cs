// String table of the importer (Export.Data.ImportMessages); the first commit calls it and does not hold it.
// Each member returns its own name (placeholder per BUILD.md); members are added as their callers join the build.
namespace Export.Data
{
    internal static partial class ImportMessages
    {
        internal static string bow() { return nameof(bow); }
        internal static string cox() { return nameof(cox); }
        internal static string coy() { return nameof(coy); }
        internal static string coz() { return nameof(coz); }
        internal static string cxz() { return nameof(cxz); }
    }
}
