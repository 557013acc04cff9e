using System.Data;
using System.Linq;
using ActivityViews;
using Pelvera.DocKIT;
using Pelvera.DocKIT.Controls;
using Xunit;

namespace DocKIT.Tests
{
    [Collection("DataRoot")]
    public class FormulaTests
    {
        [Fact]
        public void FormulaIsBuiltInTheEditorWithTheCaretInsideTheLastOpenBracket()
        {
            using (new DataRoot())
            using (FormulaEditor editor = new FormulaEditor())
            {
                // A bare "=" puts the caret after it; each function lands inside the last open bracket.
                Assert.Equal("=", editor.Text);
                editor.PositionCaret();
                editor.InsertFunction("Left");
                editor.InsertFunction("LTrim");
                Assert.Equal("=Left(LTrim())", editor.Text);

                editor.Text = "=Left(LTrim(\"Title.[MetadataFile]\"),2)";
                editor.PositionCaret();
                editor.InsertText("X");
                Assert.Equal("=Left(LTrim(X\"Title.[MetadataFile]\"),2)", editor.Text);
            }
        }

        [Fact]
        public void FormulaIsTokenizedAndItsFunctionSettingsKeptWithTheTemplate()
        {
            using (new DataRoot())
            {
                var tokens = new FormulaTokenizer().Tokenize("=LEFT(LTRIM([MetadataFile].Title),2)");
                Assert.Equal(new[] { "LEFT", "LTRIM" }, tokens.Where(t => t.Kind == RTBCharacterType.Element).Select(t => t.Text));
                Assert.Equal(2, tokens.Count(t => t.Kind == RTBCharacterType.SpecialChar));
                Assert.Equal(2, tokens.Count(t => t.Kind == RTBCharacterType.Escape));

                MappingSettings.LoadTemplate("Invoices").Save();
                FunctionsMapping functions = new FunctionsMapping("Invoices");
                functions.LoadTable("Title");
                functions.PropertyTable.Rows.Add(1, "Left", "[MetadataFile].Title", "3");
                functions.PropertyTable.Rows.Add(2, "LTrim", "[MetadataFile].Title", "1");
                functions.PropertyTable.Rows.Add(3, "Split", "[MetadataFile].Path", "\\", "2");
                functions.PropertyTable.Rows.Add(4, "RegularExpression", "[MetadataFile].Title", "^[A-Z]+");
                functions.Save("Invoices");

                Assert.True(MappingSettings.FunctionExists("Invoices"));
                FunctionsMapping loaded = new FunctionsMapping("Invoices");
                Assert.True(loaded.IsTableExists("Title"));
                loaded.LoadTable("Title");
                DataRow[] rows = loaded.PropertyTable.Select("", "ID");
                Assert.Equal(new[] { "Left", "LTrim", "Split", "RegularExpression" }, rows.Select(r => (string)r["Function Name"]));
                Assert.Equal("\\", rows[2]["Parameter2"]);
                Assert.Equal("2", rows[2]["Parameter3"]);
            }
        }
    }
}
