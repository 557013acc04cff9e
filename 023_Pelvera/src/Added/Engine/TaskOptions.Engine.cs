// The task settings' option names as the list updater engine (ProcessManagement/TaskRunnerCore*.cs, ListDetailsCache.cs)
// reads them. The engine compares the task's metadata options (TaskSettings.Metadata: 020's Pelvera.DocKIT.Controls
// options) by another version's names, Metadata…Options (which 023's Pelvera.DMS.Controls holds as the mapping's own
// enums): within the engine's namespace these classes name the task's option values so. Each switch of the engine keeps
// its labels apart. The mapping's options (Pelvera.DMS.Controls) come over to the task's by ToTaskOption; the task's
// approval status goes to the metadata service by ToServiceStatus.
using System;
using System.Collections.Generic;
using Pelvera.DocKIT.Controls;
using DmsControls = Pelvera.DMS.Controls;
using SPContentApprovalStatusType = Pelvera.XPlica.Exporting.XPlicaListManagement12.SPContentApprovalStatusType;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal static class MetadataSystemDateUpdateOptions
    {
        internal const SystemDateUpdateOptions UpdateUsingColumn = SystemDateUpdateOptions.MetadataFileColumn;
        // TaskRunnerCore.12's switch (SetSystemDates)
        internal const SystemDateUpdateOptions CurrentSystemDateTime = SystemDateUpdateOptions.CurrentSystemDate;
        internal const SystemDateUpdateOptions SpecifiedDateValue = SystemDateUpdateOptions.UseSpecifiedValue;
        internal const SystemDateUpdateOptions ColumnOptions = SystemDateUpdateOptions.MetadataFileColumn;
        internal const SystemDateUpdateOptions SourceCreatedDateTime = SystemDateUpdateOptions.FileSystem;
        internal const SystemDateUpdateOptions SourceLastModifiedDateTime = SystemDateUpdateOptions.ModifiedDate;
        // TaskRunnerCore.14's switches (the folder's dates)
        internal const SystemDateUpdateOptions ImportDate = SystemDateUpdateOptions.FileSystem;
        internal const SystemDateUpdateOptions UserDate = SystemDateUpdateOptions.UseSpecifiedValue;
        internal const SystemDateUpdateOptions DateFromMetadata = SystemDateUpdateOptions.MetadataFileColumn;
        internal const SystemDateUpdateOptions UseOtherDate = SystemDateUpdateOptions.UseAsDestination;
        internal const SystemDateUpdateOptions CurrentDocumentModifiedDate = SystemDateUpdateOptions.UseValueInLastVersion;
    }

    internal static class MetadataSystemUserUpdateOptions
    {
        internal const SystemUserUpdateOptions UpdateSystemUserUsingColumnValue = SystemUserUpdateOptions.MetadataFileColumn;
        // TaskRunnerCore.13's switches (SetSystemUsers)
        internal const SystemUserUpdateOptions DoNotUpdate = SystemUserUpdateOptions.None;
        internal const SystemUserUpdateOptions Static = SystemUserUpdateOptions.UseSpecifiedValue;
        internal const SystemUserUpdateOptions Metadata = SystemUserUpdateOptions.MetadataFileColumn;
        internal const SystemUserUpdateOptions SourceCreated = SystemUserUpdateOptions.UseAsDestination;
        internal const SystemUserUpdateOptions SourceModified = SystemUserUpdateOptions.UseValueInLastVersion;
        // TaskRunnerCore.15's switches (the folder's users)
        internal const SystemUserUpdateOptions NotToUpdate = SystemUserUpdateOptions.None;
        internal const SystemUserUpdateOptions FixedValue = SystemUserUpdateOptions.UseSpecifiedValue;
        internal const SystemUserUpdateOptions LookupField = SystemUserUpdateOptions.SharePointColumn;
        internal const SystemUserUpdateOptions SystemDateTime = SystemUserUpdateOptions.Applying_Current_User;
        internal const SystemUserUpdateOptions UserOrGroupLookupField = SystemUserUpdateOptions.UseMapping;
    }

    internal static class MetadataContentTypeOptions
    {
        internal const ContentTypeOptions UpdateToTheSpecified = ContentTypeOptions.FromMetadata;
        internal const ContentTypeOptions SourceContentType = ContentTypeOptions.ReadFromFile;
        internal const ContentTypeOptions Function = ContentTypeOptions.Usefunction;
        internal const ContentTypeOptions Metadata = ContentTypeOptions.FromMetadata;
        internal const ContentTypeOptions NotToUpdate = ContentTypeOptions.DoNotUpdate;
        internal const ContentTypeOptions FixedValue = ContentTypeOptions.Specified;
        internal const ContentTypeOptions LookupField = ContentTypeOptions.LookupSetting;
    }

    internal static class ExportFolderContetntTypeOption
    {
        internal const ContentTypeOptions Ignore = ContentTypeOptions.IgnoreProperty;
    }

    internal static class MetadataContentApprovalStatusOptions
    {
        internal const ContentApprovalStatusOptions DoNotImport = ContentApprovalStatusOptions.DoNotUpdate;
        internal const ContentApprovalStatusOptions WriteStatusToTheColumn = ContentApprovalStatusOptions.MetadataFileColumn;
        // TaskRunnerCore.10's switch: the file's own status, or the status column of the matched row
        internal const ContentApprovalStatusOptions UseMetadataFromFile = ContentApprovalStatusOptions.FromCustomProperty;
        internal const ContentApprovalStatusOptions UseDefaultStatus = ContentApprovalStatusOptions.MetadataFileColumn;
        // TaskRunnerCore_2's switch: keep the folder's status, or the status column
        internal const ContentApprovalStatusOptions UseHistory = ContentApprovalStatusOptions.Preserve;
        internal const ContentApprovalStatusOptions UseColumn = ContentApprovalStatusOptions.MetadataFileColumn;
        internal const ContentApprovalStatusOptions Fixed = ContentApprovalStatusOptions.UseSpecifiedValue;
    }

    internal static class MetadataApproverCommentOptions
    {
        internal const ApproverCommentOptions None = ApproverCommentOptions.None;
        internal const ApproverCommentOptions UseDefault = ApproverCommentOptions.None;
        internal const ApproverCommentOptions UseMetadata = ApproverCommentOptions.MetadataFileColumn;
        internal const ApproverCommentOptions UseColumn = ApproverCommentOptions.MetadataFileColumn;
        internal const ApproverCommentOptions WriteCommentToTheColumn = ApproverCommentOptions.MetadataFileColumn;
    }

    internal static class EngineOptionConversions
    {
        internal static SystemDateUpdateOptions ToTaskOption(this DmsControls.MetadataSystemDateUpdateOptions option)
        {
            switch (option)
            {
                case DmsControls.MetadataSystemDateUpdateOptions.CurrentSystemDateTime: return SystemDateUpdateOptions.CurrentSystemDate;
                case DmsControls.MetadataSystemDateUpdateOptions.Specific: return SystemDateUpdateOptions.UseSpecifiedValue;
                case DmsControls.MetadataSystemDateUpdateOptions.SpecificColumn: return SystemDateUpdateOptions.MetadataFileColumn;
                case DmsControls.MetadataSystemDateUpdateOptions.Function: return SystemDateUpdateOptions.UseFunction;
                case DmsControls.MetadataSystemDateUpdateOptions.CustomProperties: return SystemDateUpdateOptions.CustomProperty;
                default: return SystemDateUpdateOptions.None;
            }
        }

        internal static SystemUserUpdateOptions ToTaskOption(this DmsControls.MetadataSystemUserUpdateOptions option)
        {
            switch (option)
            {
                case DmsControls.MetadataSystemUserUpdateOptions.CurrentContributor: return SystemUserUpdateOptions.Applying_Current_User;
                case DmsControls.MetadataSystemUserUpdateOptions.Specific: return SystemUserUpdateOptions.UseSpecifiedValue;
                case DmsControls.MetadataSystemUserUpdateOptions.SpecificColumn: return SystemUserUpdateOptions.MetadataFileColumn;
                case DmsControls.MetadataSystemUserUpdateOptions.Function: return SystemUserUpdateOptions.UseFunction;
                case DmsControls.MetadataSystemUserUpdateOptions.CustomProperties: return SystemUserUpdateOptions.CustomProperty;
                default: return SystemUserUpdateOptions.None;
            }
        }

        // The mapping's content type options keep the task's values (MappingModel.cs).
        internal static ContentTypeOptions ToTaskOption(this DmsControls.MetadataContentTypeOptions option)
        {
            return (ContentTypeOptions)(int)option;
        }

        internal static ContentApprovalStatusOptions ToTaskOption(this DmsControls.MetadataContentApprovalStatusOptions option)
        {
            switch (option)
            {
                case DmsControls.MetadataContentApprovalStatusOptions.Specific: return ContentApprovalStatusOptions.UseSpecifiedValue;
                case DmsControls.MetadataContentApprovalStatusOptions.SpecificColumn: return ContentApprovalStatusOptions.MetadataFileColumn;
                case DmsControls.MetadataContentApprovalStatusOptions.Function: return ContentApprovalStatusOptions.UseFunction;
                case DmsControls.MetadataContentApprovalStatusOptions.CustomProperties: return ContentApprovalStatusOptions.FromCustomProperty;
                case DmsControls.MetadataContentApprovalStatusOptions.DoNothing: return ContentApprovalStatusOptions.DoNothing;
                case DmsControls.MetadataContentApprovalStatusOptions.Approved: return ContentApprovalStatusOptions.Approved;
                case DmsControls.MetadataContentApprovalStatusOptions.Rejected: return ContentApprovalStatusOptions.Denied;
                case DmsControls.MetadataContentApprovalStatusOptions.Pending: return ContentApprovalStatusOptions.Pending;
                case DmsControls.MetadataContentApprovalStatusOptions.Draft: return ContentApprovalStatusOptions.Draft;
                case DmsControls.MetadataContentApprovalStatusOptions.Scheduled: return ContentApprovalStatusOptions.Scheduled;
                default: return ContentApprovalStatusOptions.None;
            }
        }

        internal static ApproverCommentOptions ToTaskOption(this DmsControls.MetadataApproverCommentOptions option)
        {
            switch (option)
            {
                case DmsControls.MetadataApproverCommentOptions.Specific: return ApproverCommentOptions.UseSpecifiedValue;
                case DmsControls.MetadataApproverCommentOptions.SpecificColumn: return ApproverCommentOptions.MetadataFileColumn;
                case DmsControls.MetadataApproverCommentOptions.Function: return ApproverCommentOptions.UseFunction;
                case DmsControls.MetadataApproverCommentOptions.CustomProperties: return ApproverCommentOptions.FromCustomProperty;
                default: return ApproverCommentOptions.None;
            }
        }

        // A fixed status option is the status the metadata service sets; any other option sets none.
        internal static SPContentApprovalStatusType ToServiceStatus(this ContentApprovalStatusOptions option)
        {
            switch (option)
            {
                case ContentApprovalStatusOptions.Approved: return SPContentApprovalStatusType.Approved;
                case ContentApprovalStatusOptions.Denied: return SPContentApprovalStatusType.Denied;
                case ContentApprovalStatusOptions.Pending: return SPContentApprovalStatusType.Pending;
                case ContentApprovalStatusOptions.Draft: return SPContentApprovalStatusType.Draft;
                case ContentApprovalStatusOptions.Scheduled: return SPContentApprovalStatusType.Scheduled;
                default: return SPContentApprovalStatusType.NoStatus;
            }
        }
    }

    // Task types, mapping source types and field types the engine compares strings with (each text its own name).
    internal static class ImportTaskType
    {
        internal const string Import = nameof(Import);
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

    // The column mapping's source kinds (Pelvera.DMS.Controls.MappingColumns.type).
    internal static class MappingTypes
    {
        internal const string SpecificValue = nameof(SpecificValue);
        internal const string Function = nameof(Function);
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

    internal static class TaskMappingOption
    {
        internal const Pelvera.DocKIT.AllList.Updating.Model.MappingOptions LookupFileSeperately =
            Pelvera.DocKIT.AllList.Updating.Model.MappingOptions.UseModel;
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

    internal enum PropertyType { CustomProperty, FileProperty, MetaDataProperty }

    // Thrown by the taxonomy value splitter (TaskRunnerCore.8) for a value it can't split into terms; its callers skip the value.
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

    // A list's versioning and approval settings (TaskRunnerCore.17): the folder's list against the destination list.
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

        // True when any one of the three settings matches.
        internal bool Compare(SPListSettings target)
        {
            return VersioningEnabled == target.VersioningEnabled || MinorVersioningEnabled == target.MinorVersioningEnabled
                || ModerationEnabled == target.ModerationEnabled;
        }
    }
}

namespace Pelvera.Dockit.AllList.Updating.ListManagement
{
    internal static class DeleteTaskRunner
    {
        internal const string TaskType = "Delete";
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
