// Missing members of the string table App.Resources.StringTable: placeholders that return their own names (BUILD.md).
namespace App.Resources
{
    internal sealed partial class StringTable
    {
        internal static string DefaultJobId() => nameof(DefaultJobId);
        internal static string LineTerminator() => nameof(LineTerminator);
        internal static string NameConflictResolver() => nameof(NameConflictResolver);
        internal static string ReadCommitMessage() => nameof(ReadCommitMessage);
        internal static string ReadDelimiter() => nameof(ReadDelimiter);
        internal static string ReadProcessMethodName() => nameof(ReadProcessMethodName);
        internal static string ReadSearchPattern() => nameof(ReadSearchPattern);
        internal static string ReadUserTagName() => nameof(ReadUserTagName);
        internal static string ReadZipWriterSource() => nameof(ReadZipWriterSource);
        internal static string д() => nameof(д);
    }
}
