using Pelvera.DocKIT.AllList;
using Pelvera.DocKIT.AllList.Updating;
using Pelvera.DocKIT.AllList.Updating.Model;
using Xunit;

namespace ListUpdater.Tests
{
    /// <summary>Job 3: a quick update changes only those of the selected items that satisfy the task's rule.</summary>
    public class RuleUpdateJobTests
    {
        [Fact]
        public void OnlyItemsSatisfyingTheRuleAreUpdated()
        {
            using (var root = new DataRoot())
            {
                UpdateRunnerJobTests.PrepareTask(root, "CSV_ID,Title,Status\r\n1,Alpha,Archived\r\n2,Beta,Archived\r\n", t =>
                {
                    t.UpdateRuleSettings.ApplyImportCondition = true;
                    t.UpdateRuleSettings.ImportIfRuleSatisfied = true;
                    t.metadataRules.Add(new UpdateRules("Title is Alpha", "[TitleFormula] = 'Alpha'"));
                });

                Assert.Equal(RunTaskResult.Success, UpdateRunnerJobTests.Run(root));

                Assert.Equal("Archived", UpdateRunnerJobTests.StatusOf(1));
                Assert.Equal("Open", UpdateRunnerJobTests.StatusOf(2));
            }
        }

        // An update that acts on items NOT satisfying the rule leaves a satisfied item alone, even where the
        // delete setting (not this action's) says "act if satisfied".
        [Fact]
        public void SatisfiedItemIsNotUpdatedWhenTheUpdateSettingActsIfNotSatisfied()
        {
            using (var root = new DataRoot())
            {
                UpdateRunnerJobTests.PrepareTask(root, "CSV_ID,Title,Status\r\n1,Alpha,Archived\r\n2,Beta,Archived\r\n", t =>
                {
                    t.UpdateRuleSettings.ApplyImportCondition = true;
                    t.UpdateRuleSettings.ImportIfRuleSatisfied = false;
                    t.DeleteRuleSettings.ImportIfRuleSatisfied = true;
                    t.metadataRules.Add(new UpdateRules("Title is Alpha", "[TitleFormula] = 'Alpha'"));
                });

                Assert.Equal(RunTaskResult.Success, UpdateRunnerJobTests.Run(root));

                Assert.Equal("Open", UpdateRunnerJobTests.StatusOf(1));
                Assert.Equal("Archived", UpdateRunnerJobTests.StatusOf(2));
            }
        }

        // A rule made in the rule dialog on a text column, whose value also reads as a date, compares the column's
        // text with that value (not a date literal): the item whose title is that text is updated.
        [Fact]
        public void RuleOnATextColumnWithADateLikeValueMatchesItsText()
        {
            using (var root = new DataRoot())
            {
                UpdateRunnerJobTests.PrepareTask(root, "CSV_ID,Title,Status\r\n1,2020-01-02,Archived\r\n2,Beta,Archived\r\n", t =>
                {
                    using (var context = new Microsoft.SharePoint.Client.ClientContext(UpdateRunnerJobTests.SiteUrl))
                    {
                        Microsoft.SharePoint.Client.ListItem item = context.Web.Lists.GetByTitle("Contacts").GetItemById(1);
                        item["Title"] = "2020-01-02";
                        item.Update();
                        context.ExecuteQuery();
                    }
                    t.UpdateRuleSettings.ApplyImportCondition = true;
                    t.UpdateRuleSettings.ImportIfRuleSatisfied = true;
                    var rule = new UpdateRules("Title = 2020-01-02", "");
                    rule.SubRules = new MetadataSubRules { DisplayName = "Title", Type = "Text", Operator = "=", Value = "2020-01-02" };
                    t.metadataRules.Add(rule);
                });

                Assert.Equal(RunTaskResult.Success, UpdateRunnerJobTests.Run(root));

                Assert.Equal("Archived", UpdateRunnerJobTests.StatusOf(1));
                Assert.Equal("Open", UpdateRunnerJobTests.StatusOf(2));
            }
        }
    }
}
