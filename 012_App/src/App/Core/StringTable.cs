/*
 * Supplies named strings through parameterless static methods; nameof computes each value at
 * compile time, so the text is fixed and needs no lookup at run time.
 */
namespace App.Core
{
    /// <summary>
    /// The library's string table. Its text is not part of the first commit: each member returns its own name
    /// as a placeholder.
    /// </summary>
    internal static class StringTable
    {
        /// <summary>
        /// Because the compiler evaluates nameof, renaming this method also changes the text
        /// callers receive; ConfigLoadErrorFormat() yields exactly "ConfigLoadErrorFormat".
        /// </summary>
        internal static string ConfigLoadErrorFormat() => nameof(ConfigLoadErrorFormat);

        internal static string ConfigModuleName() => nameof(ConfigModuleName);

        internal static string ConfigSaveErrorContext() => nameof(ConfigSaveErrorContext);

        internal static string ConfigSaveErrorFormat() => nameof(ConfigSaveErrorFormat);

        internal static string ErrorIconKey() => nameof(ErrorIconKey);

        internal static string IgnoreIconKey() => nameof(IgnoreIconKey);

        internal static string ResourceText026() => nameof(ResourceText026);

        /// <summary>
        /// Returns "ResourcesBaseName" verbatim; nothing is read from resources or culture
        /// settings, so the result is the same in every locale.
        /// </summary>
        internal static string ResourcesBaseName() => nameof(ResourcesBaseName);

        internal static string SuccessIconKey() => nameof(SuccessIconKey);

        internal static string TipIconKey() => nameof(TipIconKey);

        internal static string WarningIconKey() => nameof(WarningIconKey);

        /// <summary>
        /// These identifiers are Greek letters, so each method returns the letter of its own name,
        /// for example Ύ() returns "Ύ".
        /// </summary>
        internal static string Ύ() => nameof(Ύ);

        internal static string Ϊ() => nameof(Ϊ);

        internal static string Ϋ() => nameof(Ϋ);

        internal static string ά() => nameof(ά);

        internal static string έ() => nameof(έ);

        internal static string ή() => nameof(ή);

        internal static string ί() => nameof(ί);

        internal static string ΰ() => nameof(ΰ);

        internal static string α() => nameof(α);

        internal static string β() => nameof(β);

        internal static string δ() => nameof(δ);

        internal static string ν() => nameof(ν);

        internal static string ξ() => nameof(ξ);

        internal static string ο() => nameof(ο);

        internal static string π() => nameof(π);

        internal static string ρ() => nameof(ρ);

        internal static string ς() => nameof(ς);

        /// <summary>
        /// Like every member, σ() takes no input and cannot fail or return null.
        /// </summary>
        internal static string σ() => nameof(σ);
    }
}
