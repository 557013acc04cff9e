// The engine's own small rule types: how a metadata or delete rule check came out (TaskRunnerCore.MetadataRuleChecks/.ItemMetadataAndAttachments, TaskRunnerCore.FolderMetadata
// names it TaskRunnerCore.MetadataRuleValidationResult), a "changed" rule's watched date column (TaskRunnerCore.cs/.MetadataRuleChecks) and
// where a function's value comes from (TaskRunnerCore.Formulas; the same three sources as 010's importer names).
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    partial class TaskRunnerCore
    {
        /// <summary>The result of checking an item against the task's metadata or delete rule.</summary>
        internal enum MetadataRuleValidationResult
        {
            ErrorOccurred,
            Satisfied,
            NotSatisfied,
            // TaskRunnerCore.ItemMetadataAndAttachments reads the result that ValidateMetadataRule gives as NotSatisfied under this name.
            Unsatisfied = NotSatisfied
        }
    }

    /// <summary>A date column that a "changed" rule watches: CreatedDate (IsCreated) or ModifiedDate.</summary>
    public class ChangedColumn
    {
        public ChangedColumn(string columnName, bool isCreated)
        {
            ColumnName = columnName;
            IsCreated = isCreated;
        }

        public string ColumnName { get; private set; }

        public bool IsCreated { get; private set; }
    }

    /// <summary>Where a metadata value comes from.</summary>
    public enum PropertyType
    {
        CustomProperty,
        FileProperty,
        MetaDataProperty
    }
}
