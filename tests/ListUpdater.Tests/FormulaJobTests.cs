using System.Data;
using System.Linq;
using System.Reflection;
using Pelvera.DocKIT.AllList;
using Pelvera.DocKIT.AllList.Updating;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Xunit;

namespace ListUpdater.Tests
{
    /// <summary>
    /// The runner's metadata formula rules (UpdateRunner.Formula.cs): the Left, LTrim, Split and
    /// RegularExpression functions, named lefttext, middletext, split and regularexpression there,
    /// evaluated on two rows of a metadata file.
    /// </summary>
    public class FormulaJobTests
    {
        private static string Resolve(UpdateRunner runner, string rule, string content, DataRow row)
        {
            MethodInfo resolve = typeof(UpdateRunner).GetMethod("ResolveMetadata", BindingFlags.Instance | BindingFlags.NonPublic);
            return (string)resolve.Invoke(runner, new object[] { rule, content, row });
        }

        private static DataTable RuleResults(UpdateRunner runner)
        {
            return (DataTable)typeof(UpdateRunner).GetField("dtNotExecutedBlocksInBlockblogCfmappings", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(runner);
        }

        [Fact]
        public void FormulaFunctionsAreEvaluatedOnEachRow()
        {
            using (new DataRoot())
            {
                var runner = new UpdateRunner("Invoices", ListManagement.AllListUpdatingBatchMode, null, SPAuthenticationMode.Windows);
                DataTable metadata = new DataTable();
                metadata.Columns.Add("Title");
                metadata.Rows.Add("INV-2024/03");
                metadata.Rows.Add("CRN-2023/11");

                Assert.Equal(new[] { "INV", "CRN" }, metadata.Rows.Cast<DataRow>().Select(r => Resolve(runner, "lefttext", "\"Title.[MetadataFile]\"|3", r)));
                Assert.Equal(new[] { "2024/03", "2023/11" }, metadata.Rows.Cast<DataRow>().Select(r => Resolve(runner, "middletext", "Title.[MetadataFile]|4", r)));
                Assert.Equal(new[] { "03", "11" }, metadata.Rows.Cast<DataRow>().Select(r => Resolve(runner, "Split", "Title.[MetadataFile]|/|2", r)));
                Assert.Equal(new[] { "2024", "2023" }, metadata.Rows.Cast<DataRow>().Select(r => Resolve(runner, "RegularExpression", "Title.[MetadataFile]|[0-9]{4}", r)));
                Assert.All(RuleResults(runner).Rows.Cast<DataRow>(), r => Assert.Equal("Value", r[2]));
            }
        }

        [Fact]
        public void RuleOnAColumnTheRowLacksIsRecordedAsAFailedCondition()
        {
            using (new DataRoot())
            {
                var runner = new UpdateRunner("Invoices", ListManagement.AllListUpdatingBatchMode, null, SPAuthenticationMode.Windows);
                DataTable metadata = new DataTable();
                metadata.Columns.Add("Title");
                metadata.Rows.Add("INV-2024/03");

                // A pattern with no match, and a column the row does not hold, both give an empty value.
                Assert.Equal(string.Empty, Resolve(runner, "RegularExpression", "Title.[MetadataFile]|[a-z]{5}", metadata.Rows[0]));
                Assert.Equal(string.Empty, Resolve(runner, "lefttext", "Customer.[MetadataFile]|3", metadata.Rows[0]));
                DataRow recorded = RuleResults(runner).Rows.Cast<DataRow>().Last();
                Assert.Equal("lefttext'Customer.[MetadataFile]|3\"", recorded[0]);
                Assert.Equal("Condition", recorded[2]);
            }
        }
    }
}
