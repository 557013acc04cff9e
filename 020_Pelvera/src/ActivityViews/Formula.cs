/*
 * Holds a TabControl that drops one window message and a lexer that turns a formula string into
 * TextToken items. The lexer walks the string once, keeping a quotes flag that each double quote
 * toggles. Outside quotes, it emits one token per letter, digit, bracket, comma or other symbol
 * and drops whitespace. Inside quotes, every character becomes a Value token. Each token records
 * its character index in the input.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ActivityViews
{
    public class NoRedrawTabControl : TabControl
    {
        /// <summary>
        /// Outside the designer, message 0x1328 is answered with 1 and never reaches the base
        /// TabControl; every other message goes through the base as usual.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            if (m.Msg == 0x1328 && !DesignMode)
            {
                m.Result = (System.IntPtr)1;
                return;
            }
            base.WndProc(ref m);
        }
    }

    public partial class FormulaLexer
    {
        static System.Drawing.Color highlightColor = System.Drawing.Color.Blue;

        /// <summary>
        /// An empty string yields an empty list; a null string makes the Length read in Parse
        /// throw.
        /// </summary>
        public static List<TextToken> Tokenize(string formula)
        {
            return Parse(formula);
        }

        private static List<TextToken> Parse(string formula)
        {
            List<char> characters = new List<char>();
            List<string> functionlist = new List<string>();
            List<TextToken> itemlist = new List<TextToken>();

            functionlist.AddRange(new string[] { "CONCATENATE", "RIGHT", "LEFT", "LTRIM", "RTRIM", "EXTRACT", "IF" });

            int StartIndex = 0;
            bool quotes = false;
            // For example, =LEFT("a(",2) produces: '=' Syntax at 0; L, E, F and T as four Function
            // tokens at 1 to 4; '(' Open_Bracket at 5; '"' Quotes at 6; 'a' Value at 7; "*Open*"
            // Value at 8; '"' Quotes at 9; ',' Comma at 10; '2' DigitValue at 11; and ')'
            // Close_Bracket at 12.
            for (int cno = 0; cno < formula.Length; cno++)
            {
                char ch = formula[cno];

                // '=' counts as Syntax only in the first position; elsewhere outside quotes it
                // falls through to a Value token.
                if (ch == '=' && cno == 0)
                {
                    itemlist.Add(new TextToken(ch.ToString(), cno, Pelvera.DocKIT.Controls.TextTokenType.Syntax));
                    continue;
                }

                // Every double quote flips the mode and is emitted as a Quotes token, so opening
                // and closing quotes look alike in the output.
                if (ch == '"')
                {
                    quotes = !quotes;
                    itemlist.Add(new TextToken(ch.ToString(), cno, Pelvera.DocKIT.Controls.TextTokenType.Quotes));
                    continue;
                }

                if (!quotes)
                {
                    if (char.IsLetterOrDigit(ch))
                    {
                        if (characters.Count == 0)

                            StartIndex = cno;

                        // The buffer is cleared right after each character, so every letter and
                        // digit becomes its own one-character token and StartIndex always equals
                        // the current index.
                        if (char.IsLetter(ch))
                        {
                            characters.Add(ch);
                            TextToken token = new TextToken();
                            token.Text = new string(characters.ToArray());
                            token.Index = StartIndex;
                            token.Type = Pelvera.DocKIT.Controls.TextTokenType.Function;
                            itemlist.Add(token);
                            characters.Clear();
                        }
                        else if (char.IsDigit(ch))
                        {
                            characters.Add(ch);
                            TextToken token = new TextToken();
                            token.Text = new string(characters.ToArray());
                            token.Index = StartIndex;
                            token.Type = Pelvera.DocKIT.Controls.TextTokenType.DigitValue;
                            itemlist.Add(token);
                            characters.Clear();
                        }
                    }
                    else
                    {
                        if (characters.Count > 0 && ch == '(')
                        {
                            TextToken token = new TextToken();
                            token.Text = new string(characters.ToArray());
                            characters.Clear();
                            token.Index = StartIndex;
                            token.Type = Pelvera.DocKIT.Controls.TextTokenType.Value;
                            itemlist.Add(token);
                        }
                        // Whitespace outside quotes produces no token.
                        if (!char.IsWhiteSpace(ch))
                        {
                            if (ch == '(')
                            {
                                itemlist.Add(new TextToken(ch.ToString(), cno, Pelvera.DocKIT.Controls.TextTokenType.Open_Bracket));
                            }
                            else if (ch == ')')
                            {
                                itemlist.Add(new TextToken(ch.ToString(), cno, Pelvera.DocKIT.Controls.TextTokenType.Close_Bracket));
                            }
                            else if (ch == ',')
                            {
                                itemlist.Add(new TextToken(ch.ToString(), cno, Pelvera.DocKIT.Controls.TextTokenType.Comma));
                            }
                            else
                            {
                                itemlist.Add(new TextToken(ch.ToString(), cno, Pelvera.DocKIT.Controls.TextTokenType.Value));
                            }

                        }
                    }
                }
                else if (ch != '"')
                {
                    if (characters.Count == 0)

                        StartIndex = cno;

                    characters.Add(ch);
                    TextToken token = new TextToken();
                    token.Type = Pelvera.DocKIT.Controls.TextTokenType.Value;
                    token.Index = StartIndex;
                    // Inside quotes, brackets become the Value texts "*Open*" and "*Close*", so
                    // they are never reported as Open_Bracket or Close_Bracket.
                    if (ch == '(')
                    {
                        token.Text = "*Open*";
                    }
                    else if (ch == ')')
                    {
                        token.Text = "*Close*";
                    }
                    else
                    {
                        token.Text = ch.ToString();
                    }
                    itemlist.Add(token);
                    characters.Clear();
                }
            }

            return itemlist;
        }
    }
}
