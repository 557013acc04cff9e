/*
 * Turns a rich text box into a formula editor with syntax coloring and autocomplete. Every text
 * change re-tokenizes the whole text through FormulaLexer, colors each token by its type, and
 * paints unknown function names red when the token before them is syntax, a bracket or a comma. It
 * then rebuilds the suggestion list from the word that ends at the caret. Outside quotes the list
 * offers function names from functionList; inside quotes it offers file property and metadata
 * column names with a ".[FileProperty]" or ".[MetadataFile]" suffix. The key handlers record the
 * caret position before each typed character and move focus between the editor and the list.
 * Choosing a suggestion replaces the typed word, and the showSuggestions flag skips one suggestion
 * pass after programmatic inserts and deletions.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using ActivityViews;
using System.Text.RegularExpressions;
using System.Linq;
using Pelvera.DocKIT.Controls;


namespace ActivityViews
{
    public partial class FormulaEditor : UserControl
    {
        public FormulaEditor()
        {
            random = new Random();
            InitializeComponent();
        }

        /// <summary>
        /// The overridden Text reads and writes the inner rich text box, and the attributes expose
        /// it in the designer and for data binding.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Bindable(true)]
        [Browsable(true)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        public override string Text
        {
            get { return richTextBox.Text; }
            set { richTextBox.Text = value; }
        }

        /// <summary>
        /// Inserts the name followed by "()" and then moves the caret one step left so it sits
        /// between the brackets. For example, "=" with the caret at 1 and InsertFunction("Left")
        /// gives "=Left()" with the caret at 6. Clearing showSuggestions first makes the
        /// TextChanged pass caused by the insert skip the suggestion step, and that pass then sets
        /// the flag back to true.
        /// </summary>
        public void InsertFunction(string functionText)
        {
            showSuggestions = false;
            string fullFunctionText = functionText;
            InsertText(fullFunctionText + "()");
            richTextBox.SelectionStart = richTextBox.SelectionStart - 1;
            suggestionsList.Visible = false;
            richTextBox.Focus();
            currentWord = "";
        }

        /// <summary>
        /// Puts the caret after a lone "=", or else just after the last open bracket token. If
        /// there is no bracket, the caret stays wherever Select left it. In every case the
        /// selection is collapsed.
        /// </summary>
        public void PositionCaret()
        {
            richTextBox.Focus();
            richTextBox.Select();

            if (string.Equals("=", richTextBox.Text, StringComparison.InvariantCultureIgnoreCase))
            {
                richTextBox.SelectionStart = 1;
            }
            else
            {
                var items = from token in FormulaLexer.Tokenize(richTextBox.Text).Cast<TextToken>() where token.Type == TextTokenType.Open_Bracket select token;
                if (items.Count() > 0)
                {
                    // Index is the token's character offset. For "=Left(Right(x))" the last "(" is
                    // at 11, so the caret goes to 12.
                    richTextBox.SelectionStart = items.Last().Index + 1;
                }
            }
            richTextBox.SelectionLength = 0;
        }

        /// <summary>
        /// Replaces the current selection and leaves the caret just after the inserted text, with
        /// nothing selected.
        /// </summary>
        public void InsertText(string textToInsert)
        {
            InsertText(textToInsert, new TextSpan(textToInsert.Length, 0));
        }

        /// <summary>
        /// Subscriptions go straight to the inner box's TextChanged. OnRichTextBoxTextChanged was
        /// attached first in InitializeComponent, so highlighting runs before any outside handler.
        /// </summary>
        [Browsable(true)]
        public event EventHandler EditorTextChanged
        {
            add { richTextBox.TextChanged += value; }
            remove { richTextBox.TextChanged -= value;}
        }

        private void OnRichTextBoxTextChanged(object sender, EventArgs e)
        {
            HighlightSyntax(richTextBox);
        }

        /// <summary>
        /// Splices textToInsert over the current selection and then selects positions, measured
        /// from where the original selection began. Property suggestions get one extra character of
        /// offset. For example, "Title.[FileProperty]" plus a quote is 21 characters, so the caret
        /// lands at start+22, and callers then step back one to start+21, just after the quote.
        /// </summary>
        private void InsertText(string textToInsert, TextSpan positions)
        {
            TextSpan orgSelection = new TextSpan(richTextBox.SelectionStart, richTextBox.SelectionLength);
            string text = "";

            text = richTextBox.Text.Substring(0, orgSelection.Start);
            text += textToInsert;
            text += richTextBox.Text.Substring(orgSelection.Start + orgSelection.Length);

            // Setting Text raises TextChanged, so HighlightSyntax runs here, before the selection
            // below is restored.
            richTextBox.Text = text;
            richTextBox.Select();

            if (textToInsert.Contains(".[FileProperty]") || textToInsert.Contains(".[MetadataFile]"))
            {
                richTextBox.Select(orgSelection.Start + positions.Start + 1, positions.Length);
            }
            else
            {
                richTextBox.Select(orgSelection.Start + positions.Start, positions.Length);
            }
        }

        /// <summary>
        /// Runs on every text change. It suspends redraw, colors each token by selecting its
        /// character range, and then marks invalid functions. Next it walks the tokens that start
        /// at or before caretPosition to build currentWord. Function and Value tokens add to the
        /// word; commas, brackets, digits and quotes reset it, and each quote also flips
        /// inside_quote. Syntax and None tokens leave the word as it is.
        /// </summary>
        private void HighlightSyntax(RichTextBox text_box)
        {
            bool inside_quote = false;
            RichTextRedrawHelper.SuspendRedraw(text_box);
            currentWord = "";

            tokens = FormulaLexer.Tokenize(text_box.Text);
            foreach (TextToken token in tokens)
            {
                text_box.Select(token.Index, token.Text.Length);

                switch (token.Type)
                {
                    // Assigning the current color to itself leaves None tokens uncolored.
                    case TextTokenType.None: text_box.SelectionColor = text_box.SelectionColor; break;
                    case TextTokenType.Open_Bracket: text_box.SelectionColor = Color.Magenta; break;
                    case TextTokenType.Close_Bracket: text_box.SelectionColor = Color.Magenta; break;
                    case TextTokenType.Comma: text_box.SelectionColor = Color.DarkViolet; break;
                    case TextTokenType.Quotes: text_box.SelectionColor = Color.DarkBlue; break;
                    case TextTokenType.Function: text_box.SelectionColor = Color.Blue; break;
                    case TextTokenType.Value: text_box.SelectionColor = Color.DarkGreen; break;
                    case TextTokenType.DigitValue: text_box.SelectionColor = Color.DodgerBlue; break;
                    case TextTokenType.Syntax: text_box.SelectionColor = Color.DarkOrchid; break;
                }
            }

            MarkInvalidFunctions();

            foreach (TextToken token in tokens)
            {
                // caretPosition was recorded before the typed character was inserted, so the new
                // character sits at that index and is still included.
                if (token.Index > caretPosition)
                {
                    break;
                }

                if (token.Type == TextTokenType.Comma || token.Type == TextTokenType.Open_Bracket || token.Type == TextTokenType.Close_Bracket || token.Type == TextTokenType.DigitValue)
                {
                    currentWord = "";
                }
                else if (token.Type == TextTokenType.Quotes)
                {
                    currentWord = "";
                    inside_quote = !inside_quote;
                }
                else if (token.Type == TextTokenType.Function)
                {
                    currentWord += token.Text;
                }
                else if (token.Type == TextTokenType.Value)
                {
                    currentWord += token.Text;
                }
            }
            if (showSuggestions)
            {
                if (!inside_quote)
                {
                    // Matches words in functionList that start with currentWord and have at least
                    // one more word character, ignoring case. "Get" matches all seven Get names,
                    // while a full "Left" no longer matches "Left" itself. An empty word would
                    // match every name, so the check below adds nothing in that case.
                    string search_fn_pattern = @"(\b" + Regex.Escape(currentWord) + @")\w+\b";

                    suggestionsList.Items.Clear();
                    suggestionsList.SmallImageList = imageList;
                    foreach (Match match in Regex.Matches(functionList, search_fn_pattern, RegexOptions.IgnoreCase))
                    {
                        if (!string.IsNullOrEmpty(currentWord))
                        {
                            var item = suggestionsList.Items.Add(match.Value.ToString());
                            item.ImageIndex = 0;
                            SetItemToolTip(item, match.Value.ToString());
                            // Runs after each added item, so the last call sizes the list for the
                            // full set of matches.
                            ShowSuggestions();
                        }
                    }
                }
                else
                {
                    // Inside quotes, spaces and slashes around the word are dropped before the
                    // names are prefix-matched, ignoring case.
                    currentWord = currentWord.Trim().TrimStart('/').TrimEnd('/');

                    if (!string.IsNullOrEmpty(currentWord))
                    {
                        suggestionsList.Hide();
                        LoadPropertyNames();
                        suggestionsList.Items.Clear();
                        // Property items show no icon, so the image list is removed.
                        suggestionsList.SmallImageList = null;
                        foreach (var text in propertyNames)
                        {
                            if (text.StartsWith(currentWord, StringComparison.InvariantCultureIgnoreCase))
                            {
                                var item = suggestionsList.Items.Add(text);
                                SetItemToolTip(item, text);
                                ShowSuggestions();
                            }
                        }
                        inside_quote = false;
                    }
                }

            }
            else
            {
                // A suppressed pass only re-arms the flag, which means exactly one TextChanged is
                // skipped.
                showSuggestions = true;
            }
            RichTextRedrawHelper.ResumeRedraw(text_box);
        }

        /// <summary>
        /// For each open bracket token, collects the run of Function tokens just before it into one
        /// name. The run counts as invalid only when it is bounded on the left by a Syntax,
        /// Open_Bracket or Comma token. A run that reaches the start of the list, or stops at any
        /// other type, is never painted red.
        /// </summary>
        private void MarkInvalidFunctions()
        {
            List<int> indices = new List<int>();
            for (int i = 0; i < tokens.Count; i++)
            {
                if (tokens[i].Type == TextTokenType.Open_Bracket)
                {
                    indices.Add(i);
                }
            }

            foreach (int index in indices)
            {
                string whole_function_text = string.Empty;
                bool invalid_function = false;
                for (int i = index - 1; i >= 0; i--)
                {
                    if (tokens[i].Type == TextTokenType.Function)
                    {
                        whole_function_text = tokens[i].Text + whole_function_text;
                    }
                    else if (tokens[i].Type == TextTokenType.Syntax || tokens[i].Type == TextTokenType.Open_Bracket || tokens[i].Type == TextTokenType.Comma)
                    {
                        invalid_function = true;
                        break;
                    }
                    else
                    {
                        break;
                    }
                }
                if (!IsKnownFunction(whole_function_text))
                {
                    if (invalid_function)
                    {
                        richTextBox.Select(index - whole_function_text.Length, whole_function_text.Length);
                        richTextBox.SelectionColor = Color.Red;
                    }
                }
            }
        }

        /// <summary>
        /// Matches against the fourteen names in functionNames, ignoring case.
        /// </summary>
        private bool IsKnownFunction(string functionText)
        {
            if (functionNames.Contains(functionText, StringComparer.InvariantCultureIgnoreCase))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// KeyPress fires before the character is inserted and before TextChanged. This is how
        /// caretPosition ends up as the index of the new character when nothing is selected.
        /// </summary>
        private void OnRichTextBoxKeyPress(object sender, KeyPressEventArgs e)
        {
            caretPosition = richTextBox.SelectionStart;
        }

        /// <summary>
        /// Delete and Backspace clear and hide the list and suppress the next suggestion pass, so
        /// deleting never pops the list up. If the key changes no text, the flag stays cleared
        /// until the next change. Up and Down move focus into the list, when it has items, so the
        /// arrows navigate it. Any other key hides the list, and the TextChanged that follows
        /// rebuilds it.
        /// </summary>
        private void OnRichTextBoxKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Delete || e.KeyCode == Keys.Back)
            {
                showSuggestions = false;

                if (suggestionsList.Items.Count > 0)
                {
                    suggestionsList.Items.Clear();
                }

                suggestionsList.Visible = false;
                richTextBox.Focus();
            }
            else if (e.KeyCode == Keys.Up || e.KeyCode == Keys.Down)
            {
                if (suggestionsList.Items.Count > 0)
                {
                    suggestionsList.Visible = true;
                    suggestionsList.Focus();
                }
            }
            else
            {
                suggestionsList.Visible = false;
                richTextBox.Focus();
            }
        }

        /// <summary>
        /// Requires at least one item, because it reads and selects Items[0]. It places the list
        /// just under the caret character, one font height plus 5 pixels down and 8 pixels right.
        /// The rich text box fills the control at 0,0, so its client point works as a location
        /// here.
        /// </summary>
        private void ShowSuggestions()
        {
            Point position = richTextBox.GetPositionFromCharIndex(caretPosition);
            position.Y += (int)Math.Ceiling(this.richTextBox.Font.GetHeight()) + 5;
            position.X += 8;
            suggestionsList.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.HeaderSize);
            // Function lists use 20 pixels per item, while property lists get one extra 20-pixel
            // row. Both are capped at 80 pixels above five items. For example, three functions
            // give 60, three properties give 80 and six items give 80.
            if (functionList.Contains(suggestionsList.Items[0].Text))
            {
                if (suggestionsList.Items.Count > 5)
                {
                    suggestionsList.Height = 80;
                }
                else
                {
                    suggestionsList.Height = suggestionsList.Items.Count * 20;
                }
            }
            else
            {
                if (suggestionsList.Items.Count > 5)
                {
                    suggestionsList.Height = 80;
                }
                else
                {
                    suggestionsList.Height = 20 + (suggestionsList.Items.Count * 20);
                }
            }
            suggestionsList.Location = position;
            suggestionsList.Visible = true;
            suggestionsList.Items[0].Selected = true;
            // Focus goes back to the editor so typing continues while the list stays visible.
            richTextBox.Focus();
        }

        /// <summary>
        /// Shows the signature for a function name, ignoring case, for five seconds below the
        /// caret. Names that match no case, including property names, show nothing.
        /// </summary>
        private void ShowFunctionHint(string text)
        {
            Point position = richTextBox.GetPositionFromCharIndex(richTextBox.SelectionStart);
            position.Y += (int)Math.Ceiling(this.richTextBox.Font.GetHeight()) + 5;
            position.X += 8;
            switch(text.ToLower())
            {
                case "concatenate":
                    toolTip.Show("Concatenate (Value1, Value2, Value3,….)", this, position, 5000);
                    break;
                case "right":
                    toolTip.Show("Right (Property / Value, Count)", this, position, 5000); 
                    break;
                case "left":
                    toolTip.Show("Left (Property / Value, Count)", this, position, 5000);
                    break;
                case "rtrim":
                    toolTip.Show("RTrim (Property / Value, Count)", this, position, 5000); 
                    break;
                case "ltrim":
                    toolTip.Show("LTrim (Property / Value, Count)", this, position, 5000); 
                    break;
                case "getstring":
                    toolTip.Show("GetString (Property / Value, Pattern)", this, position, 5000); 
                    break;
                case "if":
                    toolTip.Show("If (Property / Value, Condition, True part, False part)", this, position, 5000); 
                    break;
                case "getfoldername":
                    toolTip.Show("GetFolderName (Property / Value, Level)", this, position, 5000); 
                    break;
                case "getday":
                    toolTip.Show("GetDay (Date value)", this, position, 5000); 
                    break;
                case "getmonth":
                    toolTip.Show("GetMonth (Date value, Format)", this, position, 5000); 
                    break;
                case "getyear":
                    toolTip.Show("GetYear (Date value, Format)", this, position, 5000); 
                    break;
                case "gettime":
                    toolTip.Show("GetTime (Date value, Format)", this, position, 5000);
                    break;
                case "getdatediff":
                    toolTip.Show("GetDateDiff (Date value, Date value)", this, position, 5000); 
                    break;
                case "split":
                    toolTip.Show("Split (Property / Value, Split Character, Occurrence)", this, position, 5000); 
                    break;
            }
            richTextBox.Focus();
        }

        /// <summary>
        /// When the tokens at positions position-1 and position are an open bracket followed by a
        /// close bracket, with more than four tokens in all, it joins the Function tokens before
        /// the bracket and shows their signature. The check treats the caret offset as a position
        /// in tokens.
        /// </summary>
        private void OnRichTextBoxKeyUp(object sender, KeyEventArgs e)
        {
            int position = richTextBox.SelectionStart;

            if (tokens != null && position > 0 && (position <= tokens.Count-1 && (tokens.Count > 4 && tokens[position - 1].Type == TextTokenType.Open_Bracket && tokens[position].Type == TextTokenType.Close_Bracket)))
            {
                string function = string.Empty;
                for (int i = position - 2; i >= 0; i--)
                {
                    if (tokens[i].Type == TextTokenType.Function)
                    {
                        function = tokens[i].Text + function;
                    }
                    else
                    {
                        break;
                    }
                }
                ShowFunctionHint(function);
            }
            richTextBox.Focus();
        }

        /// <summary>
        /// Keeps a drop-down open when it is closing because an item was clicked.
        /// </summary>
        private void OnDropDownClosing(object sender, ToolStripDropDownClosingEventArgs e)
        {
            if (e.CloseReason == ToolStripDropDownCloseReason.ItemClicked)
            {
                e.Cancel = true;
            }
        }

        private void OnSuggestionKeyDown(object sender, KeyEventArgs e)
        {
            richTextBox.SelectionColor = Color.Magenta;
            // Return replaces the typed word with the chosen item. For example, typing "Le" after
            // "=" records caretPosition 2 before the "e", so Select(2+1-2, 2) covers "Le", which
            // becomes "Left()" with the caret between the brackets. Property items are closed with
            // a quote instead of brackets.
            if (e.KeyCode == Keys.Return)
            {
                showSuggestions = false;
                string text = suggestionsList.SelectedItems[0].Text;
                richTextBox.Select(caretPosition + 1 - currentWord.Length, currentWord.Length);

                if (text.Contains(".[FileProperty]") || text.Contains(".[MetadataFile]"))
                {
                    InsertText(text + '"');
                }
                else
                {
                    InsertText(text + "()");
                }

                richTextBox.SelectionStart = richTextBox.SelectionStart - 1;
                ShowFunctionHint(text);
                suggestionsList.Visible = false;
                richTextBox.Focus();
                currentWord = "";
            }
            else if (e.KeyCode == Keys.Back)
            {
                showSuggestions = false;
                suggestionsList.Items.Clear();
                suggestionsList.Hide();
            }
        }

        /// <summary>
        /// Does the same replacement as Return, but showSuggestions is not cleared first. The
        /// TextChanged from the insert therefore still runs the suggestion step before the list is
        /// hidden below.
        /// </summary>
        private void OnSuggestionDoubleClick(object sender, EventArgs e)
        {
                string text = suggestionsList.SelectedItems[0].Text;
                richTextBox.Select(caretPosition + 1 - currentWord.Length, currentWord.Length);

            if (text.Contains(".[FileProperty]") || text.Contains(".[MetadataFile]"))
            {
                InsertText(text + '"');
            }
            else
            {
                InsertText(text + "()");
            }

                richTextBox.SelectionStart = richTextBox.SelectionStart - 1;

                ShowFunctionHint(text);
                suggestionsList.Visible = false;
                richTextBox.Focus();
                currentWord = "";
            }

        /// <summary>
        /// Sets a description for each function name, ignoring case. Property items match no case
        /// and keep their default tooltip text.
        /// </summary>
        private void SetItemToolTip(ListViewItem e, string m)
        {
            switch (m.ToLower())
            {
                case "concatenate":
                    e.ToolTipText = "Joins several text strings into one string.";
                    break;
                case "right":
                    e.ToolTipText = "Returns the string value from the end of the string up to the specified number of characters.";
                    break;
                case "left":
                    e.ToolTipText = "Returns the string value from the start of the string up to the specified number of characters.";
                    break;
                case "rtrim":
                    e.ToolTipText = "Removes the specified number of characters from the end of the string.";
                    break;
                case "ltrim":
                    e.ToolTipText = "Removes the specified number of characters from the start of the string.";
                    break;
                case "getstring":
                    e.ToolTipText = "Returns the string value that matches with the regular expression pattern.";
                    break;
                case "if":
                    e.ToolTipText = "Checks the condition, and returns one value if TRUE, and another value if FALSE.";
                    break;
                case "getfoldername":
                    e.ToolTipText = "Returns the folder name at a specified hierarchical level from the complete folder path.";
                    break;
                case "getday":
                    e.ToolTipText = "Returns the day value of the given date.";
                    break;
                case "getmonth":
                    e.ToolTipText = "Returns the month value of the given date.";
                    break;
                case "getyear":
                    e.ToolTipText = "Returns the year value of the given date.";
                    break;
                case "gettime":
                    e.ToolTipText = "Returns the time value of the given date.";
                    break;
                case "getdatediff":
                    e.ToolTipText = "Returns the difference between two date values.";
                    break;
                case "split":
                    e.ToolTipText = "Split the given string with a specified character and returns the value from the specified occurrence.";
                    break;
            }
        }

        private void OnSuggestionSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            // Shows the selected item's tooltip for one second, just right of the list beside that
            // item.
            if(suggestionsList.SelectedItems.Count > 0)
            toolTip.Show(suggestionsList.SelectedItems[0].ToolTipText, this, e.Item.Position.X + suggestionsList.Location.X + suggestionsList.Width - 4, e.Item.Position.Y + suggestionsList.Location.Y, 1000);
        }

        /// <summary>
        /// Rebuilds propertyNames on every call, so metadata column settings are re-read on every
        /// inside-quote pass. Fixed file property names get the ".[FileProperty]" suffix and
        /// metadata columns get ".[MetadataFile]". Names ending in "*" keep the asterisk in the
        /// inserted text.
        /// </summary>
        private void LoadPropertyNames()
        {
            propertyNames.Clear();

            string[] fileProps = { "Title", "Subject", "Author", "Category", "Keywords", "Comments", "Manager*", "Company*", "Created Date", "Modified Date", "Last Accessed Date", "Name", "Name With Extension", "File Extension", "File Size", "Parent Folder Name", "Application Name*", "Byte Count*", "Character Count*", "Character Count With Spaces*", "Date Created*", "Date Last Saved*", "Date Last Printed*", "Hidden Slide Count*", "Last Saved By*", "Line Count*", "Multimedia Clip Count*", "Note Count*", "Page Count*", "Paragraph Count*", "Presentation Format*", "Revision Number*", "Shared Document*", "Slide Count*", "Template*", "Thumbnail*", "Total Edit Time*", "Version*", "Word Count*", "Path", "Parent Folder Path" };

            foreach (var fileProp in fileProps)
            {
                propertyNames.Add(fileProp + ".[FileProperty]");
            }

            // Reload's result replaces the stored settings before its metadata columns are read.
            columnSettings = columnSettings.Reload();

            if (columnSettings.ColumnManager.MetadataColumns.Count > 0)
            {
                foreach (var metadataColumn in columnSettings.ColumnManager.MetadataColumns)
                {
                    propertyNames.Add(metadataColumn + ".[MetadataFile]");
                }
            }
        }
    }   
}
