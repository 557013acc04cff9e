// The string table "Strings.al" that FileSystem.cs (PDFDate) reads is missing from the first
// commit. Its members are placeholders that return their own names; no text is restored.
namespace Strings {
    internal static class al {
        internal static string ґ() => nameof(ґ);
        internal static string Ғ() => nameof(Ғ);
        internal static string ғ() => nameof(ғ);
        internal static string Җ() => nameof(Җ);
        internal static string җ() => nameof(җ);
        internal static string џ() => nameof(џ);
        internal static string Қ() => nameof(Қ);
        internal static string Д() => nameof(Д);
        internal static string Ґ() => nameof(Ґ);
    }
}
