// String table of the importer (Resources.Messages); the first commit calls it and does not hold it.
// Each member returns its own name (placeholder per BUILD.md); members are added as their callers join the build.
namespace Resources
{
    internal static partial class Messages
    {
        internal static string bfd() { return nameof(bfd); }
        internal static string bfi() { return nameof(bfi); }
        internal static string bkq() { return nameof(bkq); }
        internal static string bls() { return nameof(bls); }
        internal static string bos() { return nameof(bos); }
        internal static string bot() { return nameof(bot); }
        internal static string bpe() { return nameof(bpe); }
        internal static string ccw() { return nameof(ccw); }
        internal static string cxk() { return nameof(cxk); }
        internal static string czz() { return nameof(czz); }
        internal static string dac() { return nameof(dac); }
        internal static string dad() { return nameof(dad); }
        internal static string dae() { return nameof(dae); }
        internal static string daf() { return nameof(daf); }
        internal static string dag() { return nameof(dag); }
        internal static string dah() { return nameof(dah); }
        internal static string dai() { return nameof(dai); }
        internal static string daj() { return nameof(daj); }
        internal static string dak() { return nameof(dak); }
        internal static string dal() { return nameof(dal); }
        internal static string dam() { return nameof(dam); }
        internal static string dan() { return nameof(dan); }
        internal static string dao() { return nameof(dao); }
        internal static string dap() { return nameof(dap); }
        internal static string daq() { return nameof(daq); }
        internal static string dar() { return nameof(dar); }
        internal static string das() { return nameof(das); }
        internal static string dat() { return nameof(dat); }
        internal static string dau() { return nameof(dau); }
        internal static string dav() { return nameof(dav); }
        internal static string daw() { return nameof(daw); }
        internal static string dax() { return nameof(dax); }
        internal static string day() { return nameof(day); }
        internal static string daz() { return nameof(daz); }
        internal static string dba() { return nameof(dba); }
        internal static string dbb() { return nameof(dbb); }
        internal static string dbc() { return nameof(dbc); }
        internal static string dbd() { return nameof(dbd); }
        internal static string dbe() { return nameof(dbe); }
        internal static string dbf() { return nameof(dbf); }
        internal static string dbg() { return nameof(dbg); }
        internal static string љ() { return nameof(љ); }
        internal static string ғ() { return nameof(ғ); }
    }
}
