using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using App.Resources;
using ExportTasks;
using Pelvera.SPListX.Exporting.Model;
using Xunit;

namespace ListExporter.Tests
{
    /// <summary>
    /// The item rules of 014's list exporter (MetadataRuleExporter2, which ItemExporter6 runs before it exports a
    /// list's items): a rule on a relative date range is rewritten to the range's concrete dates.
    /// </summary>
    [Collection(EngineSettings.Name)]
    public class ItemRuleTests
    {
        [Fact]
        public async Task WithinThisMonthRule_BecomesTheFirstOfTheMonthToToday()
        {
            string separator = StringTable.DecodeAt1440Len2();
            var rule = new ExportRules
            {
                // field, the condition up to its closing mark, and the mark of a relative date rule
                InternalRule = "Modified" + separator + " Modified " + StringTable.ReadTextAt1462Length2() + StringTable.ReadTextAt5380Length14(),
                // the last word of the shown rule names the range; its final character is dropped
                DisplayRule = "Modified" + separator + StringTable.ReadTextAt5516Length20() + ".",
                SubRules = new MetadataSubRules { DisplayName = "Modified", Type = "DateTime" }
            };
            SharePointListExporter.TaskSettings = new TaskSettings();
            SharePointListExporter.TaskSettings.ItemMetadataRules = new List<ExportRules> { rule };

            var rules = new MetadataRuleExporter2(null);
            await rules.ExportAsync();

            DateTime today = DateTime.Today;
            Assert.Contains(new DateTime(today.Year, today.Month, 1).ToShortDateString(), rules.ItemRules);
            Assert.Contains(today.ToShortDateString(), rules.ItemRules);
            Assert.StartsWith("Modified" + separator + "Modified", rules.ItemRules);
        }
    }

    /// <summary>The tests that set the engine's task settings (a static of the engine) run one after another.</summary>
    [CollectionDefinition(Name)]
    public class EngineSettings
    {
        public const string Name = "014 engine settings";
    }
}
