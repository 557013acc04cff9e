// Fields of the list rule ExportTasks.MetadataRuleExporter that its methods use and none declares (missing from
// the first commit): the rule text built from the task's list rules, the list, and the values of its rule row.
namespace ExportTasks
{
    internal sealed partial class MetadataRuleExporter
    {
        private static string rulesText;

        private readonly ExportApi.ExportOptions exportOptions;

        private int itemCount;

        private int ruleLevel;

        private double totalSize;
    }
}
