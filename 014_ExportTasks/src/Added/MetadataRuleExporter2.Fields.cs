// Field of the item and folder rules (ExportTasks.MetadataRuleExporter2) that its constructor sets and its methods
// read, and none declares (missing from the first commit): the list whose columns the rules are matched against.
namespace ExportTasks
{
    internal partial class MetadataRuleExporter2
    {
        private readonly ExportApi.ExportOptions exportOptions;

        /// <summary>The item rules, as the file tasks read them.</summary>
        internal string ItemRuleText => ItemRules;
    }
}
