// The log source names TaskRunnerCore.UserColumnRules writes its rule-check errors under (Source.TaskRunnerLog, ...): a string table
// that no file of the first commit holds. .UserColumnRules imports Constants statically, whose Source is a column header string, so
// the table stands in the runner's namespace, where the simple name Source finds it first. Placeholders per BUILD.md:
// each member holds its own name.
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class Source
    {
        public const string TaskRunnerLog = nameof(TaskRunnerLog);
        public const string PrepareItemInternalRuleLog = nameof(PrepareItemInternalRuleLog);
        public const string ValidateDataTypeLog = nameof(ValidateDataTypeLog);
    }
}
