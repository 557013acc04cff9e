namespace Pelvera.DocKIT.AllList.Updating
{
    /// <summary>
    /// The activity log's names as the list updater's runners call them (missing from the first commit):
    /// placeholders per BUILD.md, each returns its own name.
    /// </summary>
    internal static class PropertyNames
    {
        internal static string ActivityLogFolder => nameof(ActivityLogFolder);
        internal static string ActivityLogTable => nameof(ActivityLogTable);
        internal static string ErrorActivityLogTable => nameof(ErrorActivityLogTable);
        internal static string ActionTime => nameof(ActionTime);
        internal static string ActionDestination => nameof(ActionDestination);
        internal static string ActionResult => nameof(ActionResult);
        internal static string ActionRemarks => nameof(ActionRemarks);
        internal static string ActionStatus => nameof(ActionStatus);
        internal static string SystemError => nameof(SystemError);
        internal static string ActivityLoggingFailure => nameof(ActivityLoggingFailure);
    }
}
