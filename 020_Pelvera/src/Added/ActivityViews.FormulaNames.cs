// The formula editor, its lexer and its token under the names 022's formula dialog (ActivityLogExport/FormulaDialog)
// reads them by: the token's kind, text and place (Type, Text, Index), the lexer's per-character list without the
// white space (Tokenize), and the editor's function images for its suggestion list.
namespace ActivityViews
{
    public partial class TextToken
    {
        public Pelvera.DocKIT.Controls.TextTokenType TextTokenType
        {
            get { return Type; }
            set { Type = value; }
        }

        public string CharText
        {
            get { return Text; }
            set { Text = value; }
        }

        public int PositionIndex
        {
            get { return Index; }
            set { Index = value; }
        }
    }

    public partial class FormulaLexer
    {
        public static System.Collections.Generic.List<TextToken> RetrieveCharLevelListOfTextItemsWithoutWhiteSpace(string formula)
        {
            return Tokenize(formula);
        }
    }

    public partial class FormulaEditor
    {
        /// <summary>Gives the suggestion list the editor's function images.</summary>
        public void LoadColorModeImages()
        {
            suggestionsList.SmallImageList = imageList;
        }
    }
}
