namespace a
{
    /// <summary>
    /// String table of the browser cache reader. Its text is not part of the first commit: each member
    /// returns its own name as a placeholder.
    /// </summary>
    internal static class au
    {
        internal static string lm() => nameof(lm);

        internal static string lp() => nameof(lp);

        internal static string Η() => nameof(Η);

        internal static string Θ() => nameof(Θ);

        internal static string Ι() => nameof(Ι);

        internal static string Κ() => nameof(Κ);

        internal static string Λ() => nameof(Λ);

        internal static string Μ() => nameof(Μ);

        internal static string Ξ() => nameof(Ξ);

        internal static string Ο() => nameof(Ο);

        internal static string Π() => nameof(Π);
    }
}
