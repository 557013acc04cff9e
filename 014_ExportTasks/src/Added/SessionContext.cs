// The export session's shared values (SessionContext.SessionInfo, missing from the first commit), written from
// the action log writers of 014 that read them: the field delimiter, the line break and the job id of the
// running export. Nothing in the first commit sets them, so each is empty, which tells the callers to use
// their default (StringTable.ReadDelimiter / LineTerminator / DefaultJobId).
namespace SessionContext
{
    public static class SessionInfo
    {
        public static string GetDelimiter() => string.Empty;

        public static string GetNewLine() => string.Empty;

        public static string GetJobIDFromHashTable() => string.Empty;
    }
}
