namespace c
{
    /// <summary>
    /// String table of the evaluation counter. Its text is not part of the first commit: each member returns
    /// its own name as a placeholder.
    /// </summary>
    internal static class am
    {
        internal static string nn() => nameof(nn);

        internal static string Ο() => nameof(Ο);

        internal static string Р() => nameof(Р);

        internal static string С() => nameof(С);

        internal static string Т() => nameof(Т);

        internal static string У() => nameof(У);

        internal static string Ф() => nameof(Ф);

        internal static string Ц() => nameof(Ц);

        internal static string Ч() => nameof(Ч);

        internal static string Ш() => nameof(Ш);

        internal static string Щ() => nameof(Щ);

        internal static string э() => nameof(э);

        internal static string ю() => nameof(ю);

        internal static string я() => nameof(я);

        internal static string ё() => nameof(ё);

        internal static string ђ() => nameof(ђ);
    }
}
