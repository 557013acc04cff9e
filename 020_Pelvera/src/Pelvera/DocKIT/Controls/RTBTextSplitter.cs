/*
 * Turns a formula-like string into a flat list of RTBText tokens, each with its start index in the
 * input and an RTBCharacterType. Split hands off to LoopSplit. LoopSplit makes one pass and keeps
 * a flag for being inside double quotes, plus a buffer of characters gathered since the last
 * token.
 */
using System;
using System.Collections.Generic;

namespace Pelvera.DocKIT.Controls
{
	public class RTBTextSplitter
	{		
		public List<RTBText> Split(string str)
		{
			return this.LoopSplit(str);
		}

		private List<RTBText> LoopSplit(string str)
		{
			List<char> m_CharacterList = new List<char>();
			List<string> m_HtmlElements = new List<string>();
			// Matching trims and upper-cases the name, so "left " matches LEFT.
			m_HtmlElements.AddRange(new string[] {"CONCATENATE", "RIGHT", "LEFT", "LTRIM", "RTRIM", 
				"EXTRACT", "IF", "GETDAY", "GETMONTH", "GETYEAR", "GETTIME", "GETDIFFERENCE" });
			List<RTBText> RTBTextCollection = new List<RTBText>();
			int position = 0;
			bool isDoubleQuoteFound = false;
			// Example with LEFT("ab",2): Element "LEFT" at 0, SpecialChar "(" at 4, Attribute at
			// 5, Value "ab" at 6, Attribute at 8, Escape ")" at 11. The "2" is dropped because no
			// "(" follows it.
			for(int stringLength = 0; stringLength < str.Length; ++stringLength)
			{
				char currentCharacter = str[stringLength];
				// The skipped U+FEFF still counts, so the indices stay positions in the original
				// string.
				if(currentCharacter == 0xFEFF)
					continue;
				if(currentCharacter == '\"' && !isDoubleQuoteFound)
				{
					isDoubleQuoteFound = true;
					m_CharacterList.Clear();
					RTBTextCollection.Add(new RTBText(currentCharacter.ToString(), stringLength, RTBCharacterType.Attribute));
					continue;
					
				}
				if(!isDoubleQuoteFound)
				{
					// These characters make up a name run, so names may contain spaces, dots,
					// brackets and slashes.
					if(char.IsLetterOrDigit(currentCharacter) 
						|| currentCharacter == '.' || currentCharacter == ' '
						|| currentCharacter == '[' || currentCharacter == ']'
						|| currentCharacter == '/')
					{
						if(m_CharacterList.Count == 0)
							position = stringLength;
						m_CharacterList.Add(currentCharacter);
					}
					else
					{
						// A run becomes a token only when "(" follows it. Names outside the list
						// keep the default RTBCharacterType. Any other run is discarded.
						if(m_CharacterList.Count > 0 && currentCharacter == '(')
						{
							RTBText textObj = new RTBText();
							textObj.Text = new string(m_CharacterList.ToArray());
							m_CharacterList.Clear();
							textObj.Index = position;
							if(m_HtmlElements.Contains(textObj.Text.Trim().ToUpperInvariant()))
								textObj.Type = RTBCharacterType.Element;
							RTBTextCollection.Add(textObj);
						}
						else
							m_CharacterList.Clear();
						// Only parentheses make tokens here. Commas and other punctuation just end
						// the current run.
						if(!char.IsWhiteSpace(currentCharacter))
						{
							if(currentCharacter == '(')
							{
								RTBTextCollection.Add(new RTBText(currentCharacter.ToString(), stringLength, RTBCharacterType.SpecialChar));
							}
							else if(currentCharacter == ')')
							{
								RTBTextCollection.Add(new RTBText(currentCharacter.ToString(), stringLength, RTBCharacterType.Escape));
							}
						}
					}
				}
				else
				{
					// For an empty pair of quotes the Value token is empty and has the index of
					// the closing quote.
					if(m_CharacterList.Count == 0)
						position = stringLength;
					if(currentCharacter == '\"')
					{
						isDoubleQuoteFound = false;
						RTBText textObj = new RTBText();
						textObj.Type = RTBCharacterType.Value;
						textObj.Index = position;
						textObj.Text = new string(m_CharacterList.ToArray());
						RTBTextCollection.Add(textObj);
						m_CharacterList.Clear();
						RTBTextCollection.Add(new RTBText(currentCharacter.ToString(), stringLength, RTBCharacterType.Attribute));
					}
					else if(currentCharacter != '\"')
					{
						m_CharacterList.Add(currentCharacter);
					}
				}
			}
			// Text after an unclosed quote, and a run still in the buffer at the end, are not
			// returned.
			return RTBTextCollection;
		}
	}
}
