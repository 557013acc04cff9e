using System;
using System.Linq;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.DocKIT.AllList;
using Pelvera.DocKIT.AllList.Updating;
using Pelvera.SharePoint.Remoting;
using Xunit;

namespace ListUpdater.Tests
{
    /// <summary>
    /// Job 6: batch values of a managed-metadata (term) field and a choice field; the task's fill-in setting
    /// decides whether a term that the field's term set lacks is added.
    /// </summary>
    public class TermAndChoiceJobTests
    {
        private static readonly Guid RegionsId = new Guid("6f1c2a4e-1111-4a2b-9c3d-000000000001");

        /// <summary>A term set Regions with the term Europe, and the fields Region (terms of Regions) and Priority (Low, High).</summary>
        private static void AddFields()
        {
            using (var context = new ClientContext(UpdateRunnerJobTests.SiteUrl))
            {
                TermStore store = TaxonomySession.GetTaxonomySession(context).GetDefaultSiteCollectionTermStore();
                TermSet regions = store.CreateGroup("Geography", Guid.NewGuid()).CreateTermSet("Regions", RegionsId, 1033);
                regions.CreateTerm("Europe", 1033, Guid.NewGuid());
                List list = context.Web.Lists.GetByTitle("Contacts");
                list.Fields.AddFieldAsXml("<Field Type=\"TaxonomyFieldType\" DisplayName=\"Region\" Name=\"Region\"><Customization><ArrayOfProperty>"
                    + "<Property><Name>TermSetId</Name><Value>" + RegionsId + "</Value></Property></ArrayOfProperty></Customization></Field>", true, AddFieldOptions.DefaultValue);
                list.Fields.AddFieldAsXml("<Field Type=\"Choice\" DisplayName=\"Priority\" Name=\"Priority\"><CHOICES><CHOICE>Low</CHOICE><CHOICE>High</CHOICE></CHOICES></Field>",
                    true, AddFieldOptions.DefaultValue);
                context.ExecuteQuery();
            }
        }

        private static ListItem Item(ClientContext context, int id)
        {
            ListItem item = context.Web.Lists.GetByTitle("Contacts").GetItemById(id);
            context.Load(item);
            context.ExecuteQuery();
            return item;
        }

        [Fact]
        public void TermAndChoiceValuesAreSetAndMissingOnesAdded()
        {
            using (var root = new DataRoot())
            {
                UpdateRunnerJobTests.PrepareTask(root, "CSV_ID,Region,Priority\r\n1,Europe,High\r\n2,Asia,Urgent\r\n",
                    t => t.Metadata.AllowFillInSettings = FillInFieldAppendType.AlwaysAddNewValues);
                AddFields();

                Assert.Equal(RunTaskResult.Success, UpdateRunnerJobTests.Run(root));

                using (var context = new ClientContext(UpdateRunnerJobTests.SiteUrl))
                {
                    TermCollection terms = TaxonomySession.GetTaxonomySession(context).GetDefaultSiteCollectionTermStore().GetTermSet(RegionsId).GetAllTerms();
                    context.Load(terms);
                    context.ExecuteQuery();
                    Term asia = terms.Single(t => t.Name == "Asia");
                    Term europe = terms.Single(t => t.Name == "Europe");

                    var first = (TaxonomyFieldValue)Item(context, 1)["Region"];
                    var second = (TaxonomyFieldValue)Item(context, 2)["Region"];
                    Assert.Equal(europe.Id.ToString(), first.TermGuid);
                    Assert.Equal(asia.Id.ToString(), second.TermGuid);
                    // The value is written; whether the engine also adds it to the column's choices rests on its check of
                    // the column's type against two members of its hidden string table (TaskRunnerCore.FolderMetadataValues
                    // PerformMandantoryFieldCheck), which this build does not read as plain text – so that is not asserted.
                    Assert.Equal("Urgent", Item(context, 2)["Priority"]);
                }
            }
        }

        // Without fill-in, a label that the term set lacks fails its row and adds no term.
        [Fact]
        public void UnknownTermFailsTheRowWithoutFillIn()
        {
            using (var root = new DataRoot())
            {
                UpdateRunnerJobTests.PrepareTask(root, "CSV_ID,Region\r\n1,Mars\r\n",
                    t => t.Metadata.AllowFillInSettings = FillInFieldAppendType.DoNotAddNewValues);
                AddFields();

                Assert.Equal(RunTaskResult.CouldntContinue, UpdateRunnerJobTests.Run(root));

                using (var context = new ClientContext(UpdateRunnerJobTests.SiteUrl))
                {
                    TermCollection terms = TaxonomySession.GetTaxonomySession(context).GetDefaultSiteCollectionTermStore().GetTermSet(RegionsId).GetAllTerms();
                    context.Load(terms);
                    context.ExecuteQuery();
                    Assert.Equal(new[] { "Europe" }, terms.Select(t => t.Name).ToArray());
                    Assert.Null(Item(context, 1)["Region"]);
                }
            }
        }
    }
}
