// Placeholder string table (missing from the first commit): TaskRunnerCore.ReferenceColumns (the reference-column and attachment steps the
// main version calls: MigrateAttachments, PrepareReferenceSettings, GetReferenceValue, GetLastMigratedVersion, ...) logs
// through the resource table PVCI.Properties.Resources, which no part holds. Each entry returns its own name (see
// /work/shared/BUILD.md, hidden strings and missing resources).
namespace PVCI.Properties
{
    internal static class Resources
    {
        internal static string labelListManagement => nameof(labelListManagement);
        internal static string labelGetSourceItemAttachmentFunctionFailed => nameof(labelGetSourceItemAttachmentFunctionFailed);
        internal static string labelReadSpecificReferenceSettingsFunctionFailed => nameof(labelReadSpecificReferenceSettingsFunctionFailed);
        internal static string labelAssociateReferenceColumnForListTypeFunctionFailed => nameof(labelAssociateReferenceColumnForListTypeFunctionFailed);
        internal static string labelGetReferenceValueForSourceListItemFunctionFailed => nameof(labelGetReferenceValueForSourceListItemFunctionFailed);
        internal static string labelGetSourceAssociateReferenceFieldFunctionFailed => nameof(labelGetSourceAssociateReferenceFieldFunctionFailed);
        internal static string labelGetDestinationAssociateReferenceFieldFunctionFailed => nameof(labelGetDestinationAssociateReferenceFieldFunctionFailed);
        internal static string labelGetLastMigratedVersionFunctionFailed => nameof(labelGetLastMigratedVersionFunctionFailed);
        internal static string remarksNoReferenceColumnFound => nameof(remarksNoReferenceColumnFound);
        internal static string statusNoSettingsFound => nameof(statusNoSettingsFound);
    }
}
