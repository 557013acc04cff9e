using System;



namespace ActivityViews
{
    /// <summary>
    /// Text plus its start position and token type. The parameterless constructor leaves Text null
    /// and Index 0.
    /// </summary>
    public partial class TextToken
    {
        public TextToken()
        {

        }
        public TextToken(string text, int intStart, Pelvera.DocKIT.Controls.TextTokenType token)
        {
            this.Text = text;
            this.Index = intStart;
            this.Type = token;
        }

        string text;
        public string Text
        {
            get { return text; }
            set { text = value; }
        }

        int index;
        public int Index
        {
            get { return index; }
            set { index = value; }
        }

        Pelvera.DocKIT.Controls.TextTokenType type;
        public Pelvera.DocKIT.Controls.TextTokenType Type
        {
            get { return type; }
            set { type = value; }
        }
    }
}
