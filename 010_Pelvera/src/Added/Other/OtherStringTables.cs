// String tables that the other version's folders name and no file of the first commit holds: Export.Data.FieldNames
// (the column and table names of Export/Data/BufferingSettings) and BdcFields.AuthConstants (the header parts of
// BdcFields/RemoteAuthenticator's Windows sign-in). Each member returns its own name (placeholder per BUILD.md),
// written as the callers call it.
namespace Export.Data
{
    internal static partial class FieldNames
    {
        internal static string bas() { return nameof(bas); }
        internal static string bat() { return nameof(bat); }
        internal static string bau() { return nameof(bau); }
        internal static string bav() { return nameof(bav); }
        internal static string baw() { return nameof(baw); }
        internal static string bax() { return nameof(bax); }
        internal static string bay() { return nameof(bay); }
        internal static string baz() { return nameof(baz); }
        internal static string bba() { return nameof(bba); }
        internal static string bbb() { return nameof(bbb); }
        internal static string bbc() { return nameof(bbc); }
        internal static string bbd() { return nameof(bbd); }
        internal static string bbe() { return nameof(bbe); }
        internal static string bbf() { return nameof(bbf); }
        internal static string bbg() { return nameof(bbg); }
    }
}
namespace BdcFields
{
    internal static partial class AuthConstants
    {
        internal const string HeaderLabel = nameof(HeaderLabel);
        internal const string HeaderRealm = nameof(HeaderRealm);
    }
}
