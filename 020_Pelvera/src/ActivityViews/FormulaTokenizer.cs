/*
 * Splits a formula definition into FormulaToken items in one pass, keeping a buffer of pending
 * characters and a flag for being inside a double-quoted literal. Outside quotes, runs of letters,
 * digits, spaces, dots, slashes and square brackets are buffered. A run becomes a token only when
 * '(' follows, and it is marked Element when it names a known function. Brackets become their own
 * tokens. Each quote emits an Attribute token, and a closing quote also emits the literal's text
 * as a Value token.
 */
using System.Collections.Generic;

namespace ActivityViews
{
    public class FormulaTokenizer
    {
        public List<FormulaToken> Tokenize(string formuladefinition)
        {
            return TokenizeDefinition(formuladefinition);
        }

        private List<FormulaToken> TokenizeDefinition(string formuladefinition)
        {
            List<char> characters = new List<char>();
            List<string> functionlist = new List<string>();
            functionlist.AddRange(new string[] { "CONCATENATE", "RIGHT", "LEFT", "LTRIM", "RTRIM", "EXTRACT", "IF", "GETDAY", "GETMONTH", "GETYEAR", "GETTIME", "GETDIFFERENCE" });
            List<FormulaToken> formulatokens = new List<FormulaToken>();
            int StartIndex = 0;
            bool quotes = false;
            for (int cno = 0; cno < formuladefinition.Length; cno++)
            {
                char ch = formuladefinition[cno];

                // U+FEFF, the byte order mark, is skipped without clearing the buffer or producing
                // a token, though its index still counts toward later positions.
                if (ch == '\uFEFF')
                    continue;

                // On a closing quote, the Attribute token is added first, then control falls into
                // the quoted branch below, which adds the literal. For example, "ab" gives
                // Attribute at 0, Attribute at 3, then Value "ab" at 1.
                if (ch == '"')
                {
                    formulatokens.Add(new FormulaToken(ch.ToString(), cno, RTBCharacterType.Attribute));
                    if (!quotes)
                    {
                        quotes = true;
                        characters.Clear();
                        continue;
                    }
                }
                if (!quotes)
                {
                    if (char.IsLetterOrDigit(ch) || ch == '.' || ch == ' ' || ch == '[' || ch == ']' || ch == '/')
                    {
                        if (characters.Count == 0)

                            StartIndex = cno;

                        characters.Add(ch);

                    }
                    else
                    {
                        // A buffered run becomes a token only before '('. Before ')', ',' or any
                        // other character, the clear below discards it, as does the end of the
                        // string. For example, CONCATENATE([A], "x") gives CONCATENATE as Element
                        // at 0, '(' at 11, Attribute tokens at 17 and 19, Value "x" at 18 and ')'
                        // at 20, while [A] leaves no token.
                        if (characters.Count > 0 && ch == '(')
                        {
                            FormulaToken token = new FormulaToken();
                            token.Text = new string(characters.ToArray());
                            characters.Clear();
                            token.Position = StartIndex;


                            // The lookup trims and upper-cases, so " left" matches LEFT. Text
                            // keeps the untrimmed run, and Position points at its first buffered
                            // character.
                            if (functionlist.Contains(token.Text.Trim().ToUpperInvariant()))
                            {
                                token.Kind = RTBCharacterType.Element;
                            }

                            formulatokens.Add(token);

                        }
                        characters.Clear();
                        if (!char.IsWhiteSpace(ch))
                        {
                            if (ch == '(')
                            {
                                formulatokens.Add(new FormulaToken(ch.ToString(), cno, RTBCharacterType.SpecialChar));
                            }
                            else if (ch == ')')
                            {
                                formulatokens.Add(new FormulaToken(ch.ToString(), cno, RTBCharacterType.Escape));
                            }
                        }
                    }
                }
                else
                {
                    // A literal still open at the end of the string produces no Value token.
                    if (characters.Count == 0)

                        StartIndex = cno;
                    if (ch == '"')
                    {
                        quotes = false;
                        FormulaToken token = new FormulaToken();
                        token.Kind = RTBCharacterType.Value;
                        token.Position = StartIndex;
                        token.Text = new string(characters.ToArray());
                        formulatokens.Add(token);
                        characters.Clear();
                    }
                    else
                    {
                        characters.Add(ch);
                    }
                }
            }
            return formulatokens;
        }
    }
}
