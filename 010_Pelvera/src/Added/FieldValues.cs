// The field-value record that the runner's steps hand on (missing from the first commit; see the class comment).
using System;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>The value a default or custom field of an imported item gets, as each step resolves it (TaskRunner.FieldValueAssignment:
    /// FieldValues, the fullest; TaskRunner.Main reads the same list as CustomFieldInformation, TaskRunner.CreatedByAndFolderApproval builds it as
    /// TaxonomyFieldValue, TaskRunner.FolderSystemMetadata as FolderSystemDateMetadata, TaskRunner.TaxonomyAndContentType as ContentTypeResult and
    /// TaskRunner.ReviewApprovalSettings as TargetFileContentApprovalStatus; TaskRunner.FileAndUpdateProcess reads its value as value; the
    /// project file points those names here): the field, the value for the library (and its second form: universal
    /// time or the user's identity), and what went wrong.</summary>
    public partial class FieldValues
    {
        public string FieldName { get; set; } = string.Empty;
        public string FieldInternalName { get; set; } = string.Empty;
        public object FieldValue { get; set; }
        /// <summary>The message for the field (not mapped, mandatory, or what failed; TaskRunner.FieldValueAssignment).</summary>
        public object MetadataValue { get; set; }
        /// <summary>The value's second form: its universal time (dates) or the user's identity (users).</summary>
        public object SecondaryValue { get; set; }
        /// <summary>The account name a user value was matched to.</summary>
        public string Source { get; set; } = string.Empty;
        public bool IsMandatoryFailed { get; set; }
        public string Error { get; set; } = string.Empty;
        /// <summary>What is logged for a value that was set only in part or not at all.</summary>
        public string PartialError { get; set; } = string.Empty;

        // The same members under the names the other steps use.
        public string Name { get => FieldName; set => FieldName = value; }
        public string MetadataName { get => FieldName; set => FieldName = value; }
        public string Action { get => FieldName; set => FieldName = value; }
        public object Value { get => FieldValue; set => FieldValue = value; }
        public string Title { get => FieldName; set => FieldName = value; }
        public object ContentType { get => FieldValue; set => FieldValue = value; }
        public string ActionMessage { get => PartialError; set => PartialError = value; }
        public object CustomFieldValue { get => FieldValue; set => FieldValue = value; }
        public object value { get => FieldValue; set => FieldValue = value; }
        public string ErrorMessage { get => Error; set => Error = value; }
        public string ActionString { get => PartialError; set => PartialError = value; }
        public string Warning { get => PartialError; set => PartialError = value; }
        public DateTime ValueUtc { get => SecondaryValue is DateTime d ? d : default(DateTime); set => SecondaryValue = value; }
        public object DestinationDateLocal => SecondaryValue;
        public object ValueType => SecondaryValue;
    }
}
