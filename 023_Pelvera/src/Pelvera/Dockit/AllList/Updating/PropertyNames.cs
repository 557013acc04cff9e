namespace Pelvera.DocKIT.AllList.Updating
{
    /// <summary>
    /// The activity log's names as the list updater's runners call them (missing from the first commit):
    /// placeholders per BUILD.md, each returns its own name.
    /// </summary>
    internal static class PropertyNames
    {
        // The run's log folder, joined to the folder a runner is handed by + (TaskRunnerCore.SystemDataAndTracking): it carries its separators.
        internal static string ActivityLogFolder => System.IO.Path.DirectorySeparatorChar + nameof(ActivityLogFolder) + System.IO.Path.DirectorySeparatorChar;
        internal static string ActivityLogTable => nameof(ActivityLogTable);
        internal static string ErrorActivityLogTable => nameof(ErrorActivityLogTable);
        internal static string ActionTime => nameof(ActionTime);
        internal static string ActionDestination => nameof(ActionDestination);
        internal static string ActionResult => nameof(ActionResult);
        internal static string ActionRemarks => nameof(ActionRemarks);
        internal static string ActionStatus => nameof(ActionStatus);
        internal static string SystemError => nameof(SystemError);
        internal static string ActivityLoggingFailure => nameof(ActivityLoggingFailure);

        // The list updater engine's (ProcessManagement/TaskRunnerCore.SystemDataAndTracking) further names: WriteLine is the activity log row
        // in the form of its header row (the quoted values joined by the delimiter, argument 0); JetTextDelimiter is the
        // default delimiter, as 020 Product.JetTextDelimiter falls back to; ItemCount and OverallItemCount are formats.
        internal static string ActionBaseUrl => nameof(ActionBaseUrl);
        internal static string ActionDestinationFileVersion => nameof(ActionDestinationFileVersion);
        internal static string ActionInfo => nameof(ActionInfo);
        internal static string ActionReferenceValue => nameof(ActionReferenceValue);
        internal static string ActivityReferenceValueError => nameof(ActivityReferenceValueError);
        internal static string Author => nameof(Author);
        internal static string ColonAndSpace => ": ";
        internal static string ContentApprovalStatus => nameof(ContentApprovalStatus);
        internal static string ContentApprovalStatusComment => nameof(ContentApprovalStatusComment);
        internal static string ContinueExportCalculationError => nameof(ContinueExportCalculationError);
        internal static string Created => nameof(Created);
        internal static string DataInListSettingsMightMissing => nameof(DataInListSettingsMightMissing);
        internal static string DefaultUserId => nameof(DefaultUserId);
        internal static string Editor => nameof(Editor);
        internal static string ErrorLoggingFailure => nameof(ErrorLoggingFailure);
        internal static string ExportedListHandleForSPObject => nameof(ExportedListHandleForSPObject);
        internal static string ImportedListSettingsMightAltered => nameof(ImportedListSettingsMightAltered);
        internal static string ItemCount => nameof(ItemCount) + " {0} {1}";
        internal static string JetTextDelimiter => ",";
        internal static string ListSettingsAlterationError => nameof(ListSettingsAlterationError);
        internal static string ListSettingsUpdationCanceled => nameof(ListSettingsUpdationCanceled);
        internal static string MetadataErrorActivityLogTable => nameof(MetadataErrorActivityLogTable);
        internal static string Modified => nameof(Modified);
        internal static string NoObjectFound => nameof(NoObjectFound);
        internal static string OverallItemCount => nameof(OverallItemCount) + " {0} {1}";
        internal static string TaskFinished => nameof(TaskFinished);
        // The run's copy of its task (TaskRunnerCore.RunTask), in the log folder under the name the results viewer reads it by.
        internal static string TaskRunUpdationFolder => ActivityLogFolder + MigrationSettings.Constants.FileNames.TaskOptionsFileName + System.IO.Path.DirectorySeparatorChar;
        internal static string UIUpdationError => nameof(UIUpdationError);
        internal static string UserError => nameof(UserError);
        internal static string Warning => nameof(Warning);
        internal static string WriteLine => "{1}{0}{2}{0}{3}{0}{4}{0}{5}{0}{6}{0}{7}{0}{8}{0}{9}";
        internal static string commaAndSpace => ", ";
    }
}
