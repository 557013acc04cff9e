// The task settings' option names as the list updater engine (ProcessManagement/TaskRunnerCore*.cs, ListDetailsCache.cs)
// reads them. The engine compares the task's metadata options (TaskSettings.Metadata: 020's Pelvera.DocKIT.Controls
// options) by another version's names, Metadata…Options (which 023's Pelvera.DMS.Controls holds as the mapping's own
// enums). The list updater's own dialogs (022 MetadataOptionsDialog, ColumnMapping) store those Pelvera.DMS.Controls
// values in the task's fields by number, so within the engine's namespace these classes name the task's option values by
// those numbers; each switch of the engine keeps its labels apart. The mapping's options come over to the task's by
// ToTaskOption; the task's approval status goes to the metadata service by ToServiceStatus.
using System;
using System.Collections.Generic;
using Pelvera.DocKIT.Controls;
using DmsDate = Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions;
using DmsUser = Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions;
using DmsContentType = Pelvera.DMS.Controls.MetadataContentTypeOptions;
using DmsStatus = Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions;
using DmsComment = Pelvera.DMS.Controls.MetadataApproverCommentOptions;
using SPContentApprovalStatusType = Pelvera.XPlica.Exporting.XPlicaListManagement12.SPContentApprovalStatusType;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal static class MetadataSystemDateUpdateOptions
    {
        internal const SystemDateUpdateOptions UpdateUsingColumn = (SystemDateUpdateOptions)DmsDate.SpecificColumn;
        // TaskRunnerCore.ItemFunctionValuesAndDates's switch (SetSystemDates)
        internal const SystemDateUpdateOptions CurrentSystemDateTime = (SystemDateUpdateOptions)DmsDate.CurrentSystemDateTime;
        internal const SystemDateUpdateOptions SpecifiedDateValue = (SystemDateUpdateOptions)DmsDate.Specific;
        internal const SystemDateUpdateOptions ColumnOptions = (SystemDateUpdateOptions)DmsDate.SpecificColumn;
        internal const SystemDateUpdateOptions SourceCreatedDateTime = (SystemDateUpdateOptions)DmsDate.SourceCreatedDateTime;
        internal const SystemDateUpdateOptions SourceLastModifiedDateTime = (SystemDateUpdateOptions)DmsDate.SourceLastModifiedDateTime;
        // TaskRunnerCore.FolderSystemDates's switches (the folder's dates)
        internal const SystemDateUpdateOptions ImportDate = CurrentSystemDateTime;
        internal const SystemDateUpdateOptions UserDate = SpecifiedDateValue;
        internal const SystemDateUpdateOptions DateFromMetadata = ColumnOptions;
        internal const SystemDateUpdateOptions UseOtherDate = SourceCreatedDateTime;
        internal const SystemDateUpdateOptions CurrentDocumentModifiedDate = SourceLastModifiedDateTime;
    }

    internal static class MetadataSystemUserUpdateOptions
    {
        internal const SystemUserUpdateOptions UpdateSystemUserUsingColumnValue = (SystemUserUpdateOptions)DmsUser.SpecificColumn;
        // TaskRunnerCore.ItemUsersAndContentType's switches (SetSystemUsers)
        internal const SystemUserUpdateOptions DoNotUpdate = (SystemUserUpdateOptions)DmsUser.None;
        internal const SystemUserUpdateOptions Static = (SystemUserUpdateOptions)DmsUser.Specific;
        internal const SystemUserUpdateOptions Metadata = (SystemUserUpdateOptions)DmsUser.SpecificColumn;
        internal const SystemUserUpdateOptions SourceCreated = (SystemUserUpdateOptions)DmsUser.SourceCreated;
        internal const SystemUserUpdateOptions SourceModified = (SystemUserUpdateOptions)DmsUser.SourceModified;
        // TaskRunnerCore.FolderUsersAndContentType's switches (the folder's users)
        internal const SystemUserUpdateOptions NotToUpdate = DoNotUpdate;
        internal const SystemUserUpdateOptions FixedValue = Static;
        internal const SystemUserUpdateOptions LookupField = Metadata;
        internal const SystemUserUpdateOptions SystemDateTime = SourceCreated;
        internal const SystemUserUpdateOptions UserOrGroupLookupField = SourceModified;
    }

    internal static class MetadataContentTypeOptions
    {
        internal const ContentTypeOptions UpdateToTheSpecified = (ContentTypeOptions)DmsContentType.SpecificColumn;
        internal const ContentTypeOptions SourceContentType = (ContentTypeOptions)DmsContentType.SourceContentType;
        internal const ContentTypeOptions Function = (ContentTypeOptions)DmsContentType.Function;
        internal const ContentTypeOptions Metadata = (ContentTypeOptions)DmsContentType.SpecificColumn;
        internal const ContentTypeOptions NotToUpdate = (ContentTypeOptions)DmsContentType.Default;
        internal const ContentTypeOptions FixedValue = (ContentTypeOptions)DmsContentType.Specific;
        internal const ContentTypeOptions LookupField = Metadata;
    }

    internal static class ExportFolderContetntTypeOption
    {
        internal const ContentTypeOptions Ignore = (ContentTypeOptions)DmsContentType.None;
    }

    internal static class MetadataContentApprovalStatusOptions
    {
        // The dialog's UseDefault: the list's own status handling, so no status is sent.
        internal const ContentApprovalStatusOptions DoNotImport = (ContentApprovalStatusOptions)DmsStatus.Default;
        internal const ContentApprovalStatusOptions WriteStatusToTheColumn = (ContentApprovalStatusOptions)DmsStatus.SpecificColumn;
        // TaskRunnerCore.ItemMetadataAndAttachments's switch: the file's own status, or the status column of the matched row
        internal const ContentApprovalStatusOptions UseMetadataFromFile = (ContentApprovalStatusOptions)DmsStatus.CustomProperties;
        internal const ContentApprovalStatusOptions UseDefaultStatus = WriteStatusToTheColumn;
        // TaskRunnerCore.FolderMetadata's switch: keep the folder's status, or the status column
        internal const ContentApprovalStatusOptions UseHistory = (ContentApprovalStatusOptions)DmsStatus.DoNothing;
        internal const ContentApprovalStatusOptions UseColumn = WriteStatusToTheColumn;
        internal const ContentApprovalStatusOptions Fixed = (ContentApprovalStatusOptions)DmsStatus.Specific;
    }

    internal static class MetadataApproverCommentOptions
    {
        internal const ApproverCommentOptions None = (ApproverCommentOptions)DmsComment.None;
        internal const ApproverCommentOptions UseDefault = (ApproverCommentOptions)DmsComment.Default;
        internal const ApproverCommentOptions UseMetadata = (ApproverCommentOptions)DmsComment.SpecificColumn;
        internal const ApproverCommentOptions UseColumn = UseMetadata;
        internal const ApproverCommentOptions WriteCommentToTheColumn = UseMetadata;
    }

    internal static class EngineOptionConversions
    {
        // The mapping's options come over by their numbers, as the list updater's dialogs store them in the task.
        internal static SystemDateUpdateOptions ToTaskOption(this DmsDate option) { return (SystemDateUpdateOptions)(int)option; }

        internal static SystemUserUpdateOptions ToTaskOption(this DmsUser option) { return (SystemUserUpdateOptions)(int)option; }

        internal static ContentTypeOptions ToTaskOption(this DmsContentType option) { return (ContentTypeOptions)(int)option; }

        internal static ContentApprovalStatusOptions ToTaskOption(this DmsStatus option) { return (ContentApprovalStatusOptions)(int)option; }

        internal static ApproverCommentOptions ToTaskOption(this DmsComment option) { return (ApproverCommentOptions)(int)option; }

        // A fixed status option is the status the metadata service sets; any other option sets none.
        internal static SPContentApprovalStatusType ToServiceStatus(this ContentApprovalStatusOptions option)
        {
            switch ((DmsStatus)(int)option)
            {
                case DmsStatus.Approved: return SPContentApprovalStatusType.Approved;
                case DmsStatus.Rejected: return SPContentApprovalStatusType.Denied;
                case DmsStatus.Pending: return SPContentApprovalStatusType.Pending;
                case DmsStatus.Draft: return SPContentApprovalStatusType.Draft;
                case DmsStatus.Scheduled: return SPContentApprovalStatusType.Scheduled;
                default: return SPContentApprovalStatusType.NoStatus;
            }
        }
    }

    // Task types, mapping source types and field types the engine compares strings with. The updating task is the one
    // whose values come from a metadata file through a mapping (its fallbacks apply to it).
    internal static class ImportTaskType
    {
        internal const string Import = Pelvera.DocKIT.AllList.Updating.ListManagement.AllListUpdatingTask;
    }

    internal static class TaskType
    {
        internal static readonly TaskTypeName Import = new TaskTypeName(ImportTaskType.Import);
    }

    internal sealed class TaskTypeName
    {
        internal TaskTypeName(string value) { Value = value; }

        internal string Value { get; }
    }

    // The column mapping's source kinds (Pelvera.DMS.Controls.MappingColumns.type), as TaskSettings writes them.
    internal static class MappingTypes
    {
        internal const string SpecificValue = Pelvera.DocKIT.AllList.Updating.ListManagement.Specific;
        internal const string Function = Pelvera.DocKIT.AllList.Updating.ListManagement.Function;
    }

    // A destination column's and a rule's field type (MetadataSubRules.Type): SharePoint's type names.
    internal static class ExportSourceType
    {
        internal const string DateTimeField = "DateTime";
        internal const string NumberField = "Number";
        internal const string CurrencyField = "Currency";
    }

    // A destination column as the rule preparation reads it (TaskRunnerCore.cs walks the destination list's columns):
    // the list's field under its column names.
    internal static class ColumnMappingList
    {
        internal class Column
        {
            internal bool IsActive;
            internal string InternalName, DisplayName, Type;

            public static explicit operator Column(Field field)
            {
                return field == null ? null : new Column
                {
                    IsActive = true,
                    InternalName = field.InternalName,
                    DisplayName = field.DisplayName,
                    Type = field.TypeAsString
                };
            }
        }
    }

    internal static class DestinationListColumns
    {
        /// <summary>The destination list's columns (its fields), as TaskRunnerCore.cs walks them.</summary>
        internal static IEnumerator<ColumnMappingList.Column> GetEnumerator(this SharePointList list)
        {
            foreach (Field field in list.GetFields())
            {
                yield return (ColumnMappingList.Column)field;
            }
        }
    }

    // The lookup file's columns read by the fields' titles (TaskRunnerCore.FolderMetadataValues): the mapping by the same column names.
    internal static class TaskMappingOption
    {
        internal const Pelvera.DocKIT.AllList.Updating.Model.MappingOptions LookupFileSeperately =
            Pelvera.DocKIT.AllList.Updating.Model.MappingOptions.SameColumnName;
    }

    internal enum ContentApprovalStatus { None, Approved, Denied, Pending, Draft, Scheduled }

    internal static class TaskRunUpdateStatus
    {
        internal const string PreparingUpdate = nameof(PreparingUpdate);
    }

    internal enum ExceptionOccuredMethodType { SetFunctionValues }

    internal static class ErrorLogEntryType
    {
        internal const string Error = nameof(Error);
    }


    // Thrown by the taxonomy value splitter (TaskRunnerCore.TaxonomyAndReferenceQuery) for a value it can't split into terms; its callers skip the value.
    internal class ExceptionUnSupportedTaxonomyFieldValue : Exception
    {
        internal ExceptionUnSupportedTaxonomyFieldValue(string value) : base(value) { }
    }

    // The user names the engine records for an item's or a folder's author and editor ("id;#name" lookup values).
    internal static class TaskManagerBase
    {
        internal static string GetUserName(object user)
        {
            string text = Convert.ToString(user) ?? string.Empty;
            int index = text.IndexOf(";#", StringComparison.Ordinal);
            return index < 0 ? text : text.Substring(index + 2);
        }
    }

    // A list's versioning and approval settings (TaskRunnerCore.SystemDataAndTracking): the folder's list against the destination list.
    internal class SPListSettings
    {
        internal bool VersioningEnabled, MinorVersioningEnabled, ModerationEnabled;

        internal SPListSettings(Microsoft.SharePoint.Client.List list)
        {
            if (list == null) return;
            VersioningEnabled = list.EnableVersioning;
            MinorVersioningEnabled = list.EnableMinorVersions;
            ModerationEnabled = list.EnableModeration;
        }

        internal SPListSettings(SharePointList list)
        {
            if (list == null) return;
            VersioningEnabled = list.EnableVersioning;
            MinorVersioningEnabled = list.EnableMinorVersions;
            ModerationEnabled = list.EnableModeration;
        }

        // True when all three settings match.
        internal bool Compare(SPListSettings target)
        {
            return VersioningEnabled == target.VersioningEnabled && MinorVersioningEnabled == target.MinorVersioningEnabled
                && ModerationEnabled == target.ModerationEnabled;
        }
    }
}

namespace Pelvera.Dockit.AllList.Updating.ListManagement
{
    internal static class DeleteTaskRunner
    {
        internal const string TaskType = Pelvera.DocKIT.AllList.Updating.ListManagement.AllListDeletionTask;
    }
}

namespace Pelvera.DMS
{
    // The engine's reader of an account's domain and user name: 020's FileRightsReader under the names the engine calls.
    internal class NTFSAttributeReader : DocumentTools.FileRightsReader
    {
        public string GetUserDomain(string account) { return GetDomainFromAccount(account); }

        public string GetUserName(string account) { return GetSimpleAccountName(account); }
    }
}
