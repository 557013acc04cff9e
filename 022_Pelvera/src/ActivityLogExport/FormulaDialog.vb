' Lets the user edit a column formula in a dialog and checks it when the dialog closes with OK; if
' any check fails, the close is cancelled and the problems are listed. The constructor and Load
' event put the formula into the editor, with Equal prepended if it was missing. FormClosing reads
' the editor text back, tokenises it through FormulaParser and runs the checks in a fixed order,
' and each check appends messages to the shared listOfFormulaProblemLines. Structural checks
' (empty formula, quoting, spacing, bracket balance) run first. Only when they leave the list
' empty does CheckForError walk each name(params) call with a regex and have wordTraversal check
' its argument count and values. GetErrorMessage joins the collected lines for a message box, and
' the list is then cleared so the next attempt starts empty.
#Region "Imports"
Imports System.Text.RegularExpressions
Imports SharedControls
Imports Pelvera.DocKIT.Controls
#End Region

Namespace ActivityLogExport
''' <summary>
''' Keeps the formula text, its token list and the problem list as per-instance state. The token
''' list is only filled in FormClosing, so the checks that read it depend on being called from there
''' after that assignment.
''' </summary>
Public Class FormulaDialog

#Region "Class Variables"
    ''' <summary>
    ''' Formula as edited. It starts as the constructor argument, is overwritten with the editor
    ''' text on every close, and loses its leading '=' characters only after a successful
    ''' validation.
    ''' </summary>
    Private formulaText As String = String.Empty
    ''' <summary>
    ''' Collects the problem messages from all checks during one close attempt. Whether it is empty
    ''' decides whether later checks run and whether the close succeeds. FormClosing clears it after
    ''' showing it.
    ''' </summary>
    Private listOfFormulaProblemLines As New List(Of String)
    Private ColumnWithTextTypeDictionary As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Tokens of the editor text, produced by FormulaParser in FormClosing. It is Nothing until the
    ''' first close, so the checks that read it must only run after that assignment.
    ''' </summary>
    Private textItemListWithoutWhiteSpace As List(Of FormulaToken)

#Region "Method Name Represented in String Array"
    ''' <summary>
    ''' First of the method-name groups that choose the argument rule in wordTraversal: names in
    ''' this group take exactly one date-like argument.
    ''' </summary>
    Private CharLimitedzeroParamsMethodArray() As String = {AdvGridStringResources_Responder.GetDayMethod}
    ''' <summary>
    ''' Names that take exactly two comma-separated arguments. wordTraversal branches further on
    ''' MethodArraywithmorethantwoparams and on the individual date and pattern names.
    ''' </summary>
    Private CharLimitedonlyParamsMethodArray() As String = {AdvGridStringResources_Responder.RightMethod, AdvGridStringResources_Responder.LeftMethod, AdvGridStringResources_Responder.LTrimMethod, AdvGridStringResources_Responder.RTrimMethod, AdvGridStringResources_Responder.LTrimMethodText, AdvGridStringResources_Responder.RTrimMethodText, AdvGridStringResources_Responder.GetTimeMethod, AdvGridStringResources_Responder.GetYearMethod, AdvGridStringResources_Responder.GetMonthMethod, AdvGridStringResources_Responder.GetDateDiffMethod, AdvGridStringResources_Responder.GetStringMethod, AdvGridStringResources_Responder.GetFolderNameMethod}
    ''' <summary>
    ''' Names that take exactly three arguments: two non-empty values and a third that is an Integer
    ''' or ErrorWordnoQuotes.
    ''' </summary>
    Private CharLimitedmixParamsMethodArray() As String = {AdvGridStringResources_Responder.SplitMethod}
    ''' <summary>
    ''' Names that take exactly four non-empty arguments. The second must be a comparison containing
    ''' one of the Comparison_SameThreeOption values and both required parts.
    ''' </summary>
    Private CharLimitedSameParamsMethodArray() As String = {AdvGridStringResources_Responder.IfMethod}
    ''' <summary>
    ''' Names that accept any number of arguments, as long as none is empty after trimming spaces
    ''' and quotes.
    ''' </summary>
    Private CharLimitednoCharNoQuotesParamsMethodArray() As String = {AdvGridStringResources_Responder.ConcatenateMethod}
    ''' <summary>
    ''' Every recognised name. Membership decides whether wordTraversal validates a call or hands it
    ''' back rebuilt, and whether the one-argument IsMethodName accepts a word.
    ''' </summary>
    Private AllMethodArray() As String = {AdvGridStringResources_Responder.GetTimeMethod, AdvGridStringResources_Responder.GetMonthMethod, AdvGridStringResources_Responder.RightMethod, AdvGridStringResources_Responder.LeftMethod, AdvGridStringResources_Responder.LTrimMethodText, AdvGridStringResources_Responder.RTrimMethodText, AdvGridStringResources_Responder.LTrimMethod, AdvGridStringResources_Responder.RTrimMethod, AdvGridStringResources_Responder.GetYearMethod, AdvGridStringResources_Responder.GetDayMethod, AdvGridStringResources_Responder.GetDateDiffMethod, AdvGridStringResources_Responder.GetStringMethod, AdvGridStringResources_Responder.GetFolderNameMethod, AdvGridStringResources_Responder.SplitMethod, AdvGridStringResources_Responder.IfMethod, AdvGridStringResources_Responder.ConcatenateMethod}
    ''' <summary>
    ''' Subset of the two-argument names whose second argument must parse as an Integer.
    ''' </summary>
    Private MethodArraywithmorethantwoparams() As String = {AdvGridStringResources_Responder.LeftMethod, AdvGridStringResources_Responder.RightMethod, AdvGridStringResources_Responder.LTrimMethod, AdvGridStringResources_Responder.RTrimMethod, AdvGridStringResources_Responder.LTrimMethodText, AdvGridStringResources_Responder.RTrimMethodText, AdvGridStringResources_Responder.GetFolderNameMethod}
    Private DateMethodArray() As String = {AdvGridStringResources_Responder.GetMonthMethod, AdvGridStringResources_Responder.GetYearMethod, AdvGridStringResources_Responder.GetDateDiffMethod, AdvGridStringResources_Responder.GetTimeMethod}
#End Region

    ''' <summary>
    ''' Pattern for one name(params) call; CheckForError creates it anew on each call.
    ''' </summary>
    Private Regexex As Regex
    Private isMethodMatched As Boolean = False
    ''' <summary>
    ''' Column name passed to the constructor and shown in lblColumnName on Load.
    ''' </summary>
    Private columnNameText As String = String.Empty

#End Region

#Region "Main Form Event"
    ''' <summary>
    ''' Normalises the incoming formula so that it starts with Equal before it reaches the editor.
    ''' Formula must not be Nothing, because StartsWith is called on it.
    ''' </summary>
    Sub New(ByVal Formula As String, ByVal ColumnName As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not Formula.StartsWith(AdvGridStringResources_Responder.Equal) Then
            ' A stored formula without the prefix gets Equal prepended; one that already has it is
            ' kept as is, so the prefix is never doubled.
            Me.formulaText = AdvGridStringResources_Responder.Equal & Formula
        Else
            Me.formulaText = Formula
        End If
        ' Kept only for the label filled in on Load.
        columnNameText = ColumnName
    End Sub

    ''' <summary>
    ''' Fills the form once its controls exist: the help icon, the column label and the editor text,
    ''' then focuses the editor. An empty formula leaves the editor text as the designer set it.
    ''' </summary>
    Private Sub FormulaDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The system question icon is converted to a bitmap because the picture box takes an
        ' Image.
        QuestionImage.Image = SystemIcons.Question.ToBitmap
        lblColumnName.Text = columnNameText
        If Not String.IsNullOrEmpty(Me.formulaText) Then
            textEditor.Text = Me.formulaText
        End If
        textEditor.Focus()
        ' Called after the text is assigned, so the editor's colour-mode images are loaded with
        ' the formula already in place.
        textEditor.LoadColorModeImages()
    End Sub

    ''' <summary>
    ''' Opens the function menu beside the button.
    ''' </summary>
    Private Sub FunctionButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FunctionButton.Click
        ' The point (Width, 0) is in the button's own coordinates, so the menu opens at the
        ' button's top-right corner.
        FormulaMenuStrip.Show(FunctionButton, New Point(FunctionButton.Width, 0))
    End Sub

  ''' <summary>
  ''' Validates only when the dialog is closing with OK; other results close without checks. Setting
  ''' e.Cancel keeps the dialog open so the user can correct the formula.
  ''' </summary>
  Private Sub FormulaEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    Dim strErrorMessage As String = String.Empty
    Try
      ' Read before the DialogResult test, so a non-OK close also leaves Formula holding the raw
      ' editor text, leading equals sign included.
      Me.formulaText = textEditor.Text
      ' Tokenised on every close. The spacing and bracket checks below read this list rather than
      ' the raw text, so the assignment must come before them.
      textItemListWithoutWhiteSpace = FormulaParser.RetrieveCharLevelListOfTextItemsWithoutWhiteSpace(Me.formulaText)
      If Me.DialogResult = Windows.Forms.DialogResult.OK Then
        ' These three checks run unconditionally and each may add lines. The later checks only run
        ' on an empty list, so structural errors are reported without a cascade of parameter
        ' errors on top of them.
        CheckForEmptyFormula()
        CheckEndsWithWhiteSpace()
        CheckForColumnMissingSpace()
        ' Skipped when an earlier check has already found a problem, so bracket-pair messages only
        ' appear for otherwise well-shaped formulas.
        If listOfFormulaProblemLines.Count < 1 Then CheckingTextItemWithoutDBracket()
        If listOfFormulaProblemLines.Count < 1 Then

          ' Rebuilds the formula from the token texts, so CheckForError sees the text as the
          ' parser tokenised it rather than the raw editor text.
          Dim totalText As String = String.Empty
          For Each textItem As FormulaToken In textItemListWithoutWhiteSpace
            totalText &= textItem.CharText
          Next

          ' Every leading '=' is removed so the regex sees only the expression; for example '==x'
          ' is passed on as 'x'.
          If Me.CheckForError(totalText.Trim().TrimStart("="c)) = False Then
            ' The message is built before the list is cleared, because GetErrorMessage reads the
            ' list.
            strErrorMessage = GetErrorMessage()
            MessageBox.Show(strErrorMessage, AdvGridStringResources_Responder.InvalidFormulaTitle, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
            ' Cleared after display so a retry starts with no stale messages; otherwise they would
            ' be joined into the next report.
            listOfFormulaProblemLines.Clear()
            e.Cancel = True
          Else
            ' On success the stored formula is the editor text with its leading '=' characters
            ' removed, and this is what the Formula property returns.
            Me.formulaText = textEditor.Text.TrimStart("="c)
          End If
        Else
          ' Same reporting path as above, for problems found by the structural checks before
          ' CheckForError ran.
          strErrorMessage = GetErrorMessage()
          MessageBox.Show(strErrorMessage, AdvGridStringResources_Responder.InvalidFormulaTitle, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
          listOfFormulaProblemLines.Clear()
          e.Cancel = True
        End If
      End If
    Catch ex As Exception
      ' Any exception from tokenising or checking is shown as the message and blocks an OK close.
      ' For other dialog results it is swallowed and the form closes.
      If Me.DialogResult = Windows.Forms.DialogResult.OK Then
        MessageBox.Show(ex.Message, AdvGridStringResources_Responder.InvalidFormulaTitle, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
        listOfFormulaProblemLines.Clear()
        e.Cancel = True
      End If
    End Try
  End Sub

    ''' <summary>
    ''' Puts a function from the menu into the formula.
    ''' </summary>
    Private Sub ContextMenuStrip_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles FormulaMenuStrip.ItemClicked
        ' A click that carries no item inserts nothing.
        If Not e.ClickedItem Is Nothing Then
            ' The clicked item's ToString text goes through the editor's InsertText.
            textEditor.InsertText(e.ClickedItem.ToString())
        End If
    End Sub

    Private Sub QuestionImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuestionImage.Click
        ' Shows FunctionHelpForm modally with this dialog as its owner; Using disposes it once
        ' ShowDialog returns.
        Using FormulaExample As New FunctionHelpForm
            FormulaExample.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Created on the first hover and disposed in FormClosed.
    ''' </summary>
    Private toolTip As ToolTip

    Private Sub PictureBox1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuestionImage.MouseHover
        ' The Nothing test makes later hovers reuse the one tooltip instead of creating a new one
        ' on every hover.
        If toolTip Is Nothing Then
            toolTip = New ToolTip()
            toolTip.SetToolTip(QuestionImage, AdvGridStringResources_Responder.FormulaExamples)
        End If
    End Sub

    Private Sub FormulaDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Releases the tooltip. Setting it to Nothing means a later hover would create a fresh one
        ' instead of touching a disposed instance.
        If toolTip IsNot Nothing Then
            toolTip.Dispose()
            toolTip = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Read by the caller after ShowDialog. After an OK close it holds the validated formula
    ''' without leading '='; after any other close it holds the raw editor text.
    ''' </summary>
    Public Property Formula() As String
        Get
            Return formulaText
        End Get
        Set(ByVal value As String)
            formulaText = value
        End Set
    End Property
#End Region

#Region "validations"
    ''' <summary>
    ''' Top-level shape checks on formulaText, tested in this order: empty, missing Equal prefix,
    ''' nothing after the leading '=' characters, and neither DBracketBeginChar nor DBracketEndChar
    ''' anywhere. The branches are nested, so only the first failing case adds its line.
    ''' </summary>
    Private Sub CheckForEmptyFormula()
        ' formulaText holds the editor text here, because FormClosing assigned it just before.
        If String.IsNullOrEmpty(formulaText) Then
            If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.EmptyFormulaLine, StringComparer.InvariantCultureIgnoreCase) Then
                listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.EmptyFormulaLine)
            End If
        Else
            ' Checked before the '=' strip below, so a formula without the prefix never reaches
            ' the bracket test.
            If Not formulaText.StartsWith(AdvGridStringResources_Responder.Equal) Then
                If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.MissinngFormulaBeginMark, StringComparer.InvariantCultureIgnoreCase) Then
                    listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.MissinngFormulaBeginMark)
                End If
            Else
                ' Removes every leading '=', so a formula made only of equals signs counts as
                ' empty.
                Dim formulaWhichisStrippedOffEqual As String = formulaText.TrimStart("="c)
                If String.IsNullOrEmpty(formulaWhichisStrippedOffEqual) Then
                    If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.EmptyFormulaLine, StringComparer.InvariantCultureIgnoreCase) Then
                        listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.EmptyFormulaLine)
                    End If
                Else
                    ' Requires at least one of the two bracket characters. A formula that has only
                    ' one of them passes here and is left to the bracket count comparison in
                    ' CheckIfDBracketCountMatches.
                    If Not formulaText.Contains(AdvGridStringResources_Responder.DBracketBeginChar) AndAlso Not formulaText.Contains(AdvGridStringResources_Responder.DBracketEndChar) AndAlso Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.MissingBracketsOrParantheses, StringComparer.InvariantCultureIgnoreCase) Then
                        listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.MissingBracketsOrParantheses)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reports a run of letters joined to an opening bracket when the run is not a method name and
    ''' directly follows a column, opening-bracket or comma token. For each BracketOpen token it
    ''' walks back over the preceding CharText tokens and collects letters until a token of another
    ''' type stops the walk.
    ''' </summary>
    Private Sub CheckForColumnMissingSpace()
        Dim formula As String = Me.Formula
        ' PositionIndex values of the BracketOpen tokens. They are then used as indexes into both
        ' the token list and the formula string, so they must match both the list position and the
        ' character position.
        Dim intColumnFlags As New List(Of Integer)
        Dim i As Integer = 0
        While (i <= textItemListWithoutWhiteSpace.Count - 1)
            ' First pass only gathers the bracket positions; the backward walks happen in the loop
            ' below.
            If textItemListWithoutWhiteSpace(i).TextTokenType = TextTokenType.BracketOpen Then
                intColumnFlags.Add(textItemListWithoutWhiteSpace(i).PositionIndex)
            End If
            i = i + 1
        End While
        Dim wordBeforeITem As String
        Dim previousCharIsNextLine As Boolean
        For Each intColumnFlag As Integer In intColumnFlags
            wordBeforeITem = String.Empty
            previousCharIsNextLine = False
            ' Walks backwards from the token just before the bracket. Reaching index 0 without a
            ' stopping token leaves previousCharIsNextLine False, so no line is added.
            For j As Integer = intColumnFlag - 1 To 0 Step -1
                If textItemListWithoutWhiteSpace(j).TextTokenType = TextTokenType.CharText Then
                    ' Only letters are kept, so digits and other characters in the run are dropped
                    ' from the collected word.
                    If Char.IsLetter(formula(j)) Then
                        wordBeforeITem = formula(j) & wordBeforeITem
                    End If
                ElseIf textItemListWithoutWhiteSpace(j).TextTokenType = TextTokenType.ColumnText OrElse textItemListWithoutWhiteSpace(j).TextTokenType = TextTokenType.BracketOpen OrElse textItemListWithoutWhiteSpace(j).TextTokenType = TextTokenType.Comma Then
                    previousCharIsNextLine = True
                    Exit For
                Else
                    Exit For
                End If
            Next
            If Not String.IsNullOrEmpty(wordBeforeITem) Then
                ' Known method names are accepted; IsMethodName compares case-insensitively
                ' against AllMethodArray.
                If Not IsMethodName(wordBeforeITem) Then
                    If previousCharIsNextLine Then
                        ' One message covers every offending bracket; the Contains guard keeps it
                        ' from being added twice.
                        If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.MissingSpaceBetweenMethodAndColumn, StringComparer.InvariantCultureIgnoreCase) Then
                            listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.MissingSpaceBetweenMethodAndColumn)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Checks double-quoted text items in the raw Formula. An odd quote count fails at once;
    ''' otherwise quotes are paired in order, each opening quote must follow '(' or ',', and each
    ''' closing quote must be followed by ')' or ','. For example ("ab",1) passes, ("ab"1) reports a
    ''' missing space, and ("ab" ,1) reports an unenclosed item.
    ''' </summary>
    Private Sub CheckEndsWithWhiteSpace()
        Dim formulaString As String = Formula
        Try
            Dim totalNumberCheck As Integer = 0
            Dim cntr As Integer = 0
            ' Counts the '"' characters with LINQ; Object.Equals compares the boxed chars by
            ' value.
            Dim totalbracketItems As IEnumerable(Of Char) = From bracketItem As Char In formulaString.ToCharArray() Where Object.Equals(bracketItem, """"c) Select bracketItem
            totalNumberCheck = totalbracketItems.Count
            If totalNumberCheck > 0 Then
                ' An odd count means some text item is never closed, so the pairing scan is
                ' skipped.
                If totalNumberCheck Mod 2 <> 0 Then
                    If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.TextItemNotEnclosed, StringComparer.InvariantCultureIgnoreCase) Then
                        listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.TextItemNotEnclosed)
                    End If
                Else
                    Dim i As Integer = 0
                    ' The scan runs over the raw string, not the tokens, so spaces are visible to
                    ' it.
                    While (i <= formulaString.Length - 1)
                        If Object.Equals(formulaString(i), """"c) Then
                            cntr = cntr + 1
                            ' An even counter value means this quote closes a pair (the 2nd, 4th
                            ' and so on). A closing quote in the last position has no following
                            ' character and passes.
                            If cntr Mod 2 = 0 Then
                                If i + 1 < formulaString.Length Then
                                    ' ')' or ',' after a closing quote is the accepted ending, and
                                    ' no message is added.
                                    If Not Object.Equals(formulaString(i + 1), ")"c) AndAlso Not Object.Equals(formulaString(i + 1), ","c) Then
                                        ' A following quote, letter or digit means another item
                                        ' touches the text. Any other character, a space included,
                                        ' is reported as the item not being enclosed.
                                        If Object.Equals(formulaString(i + 1), """"c) Or Char.IsLetterOrDigit(formulaString(i + 1)) Then
                                            If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.MissingSpaceAfterTextItem, StringComparer.InvariantCultureIgnoreCase) Then
                                                listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.MissingSpaceAfterTextItem)
                                            End If
                                        Else
                                            If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.TextItemNotEnclosed, StringComparer.InvariantCultureIgnoreCase) Then
                                                listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.TextItemNotEnclosed)
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' Opening quote: at index 0 there is no previous character and the
                                ' test is skipped; anywhere else it must follow '(' or ','.
                                If i - 1 >= 0 Then
                                    If Not Object.Equals(formulaString(i - 1), "("c) AndAlso Not Object.Equals(formulaString(i - 1), ","c) Then
                                        If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.TextItemNotEnclosed, StringComparer.InvariantCultureIgnoreCase) Then
                                            listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.TextItemNotEnclosed)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' The index advances on every character; only quote characters move the
                        ' pairing counter.
                        i = i + 1
                    End While
                End If
            End If
        Catch
            ' Any exception during the scan is reported as an unenclosed text item instead of
            ' being passed up.
            If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.TextItemNotEnclosed, StringComparer.InvariantCultureIgnoreCase) Then
                listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.TextItemNotEnclosed)
            End If
        End Try

    End Sub

#End Region

#Region " CheckingSquareBracket "

    ''' <summary>
    ''' Reports empty parameter lists, that is, an opening bracket token directly followed by a
    ''' closing one, and names the text that came before the bracket. Runs only when the bracket
    ''' counts match.
    ''' </summary>
    Private Sub CheckingTextItemWithoutDBracket()
        Dim tempVariable As String = String.Empty
        ' A count mismatch adds its own line inside CheckIfDBracketCountMatches, and this pairing
        ' scan is then skipped.
        If CheckIfDBracketCountMatches(Formula) Then
            Dim i As Integer = 0
            While (i <= textItemListWithoutWhiteSpace.Count - 1)
                ' CharText tokens add to the candidate name; token types other than BracketOpen
                ' leave it untouched.
                If textItemListWithoutWhiteSpace(i).TextTokenType = TextTokenType.CharText Then
                    tempVariable = tempVariable & textItemListWithoutWhiteSpace(i).CharText
                Else
                    If textItemListWithoutWhiteSpace(i).TextTokenType = TextTokenType.BracketOpen Then
                        ' The bounds test comes first, so a bracket that is the last token is not
                        ' read past the end of the list.
                        If i + 1 < textItemListWithoutWhiteSpace.Count AndAlso textItemListWithoutWhiteSpace(i + 1).TextTokenType = TextTokenType.BracketClose Then
                            ' The message includes the collected text, so each differently named
                            ' empty call gets its own line.
                            If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.ParamsMissing & tempVariable & AdvGridStringResources_Responder.ParantheseStart, StringComparer.InvariantCultureIgnoreCase) Then
                                listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.ParamsMissing & tempVariable & AdvGridStringResources_Responder.ParantheseStart)
                            End If
                        End If
                        ' Reset at every opening bracket, so only the characters after the most
                        ' recent opening bracket form the next name.
                        tempVariable = String.Empty
                    End If
                End If
                i = i + 1
            End While
        End If

    End Sub

    ''' <summary>
    ''' Compares the number of BracketOpen tokens whose text equals DBracketBeginChar with the
    ''' number of BracketClose tokens whose text equals DBracketEndChar. For example, three opening
    ''' and two closing tokens add BracketCountMismatch and return False. Only the totals are
    ''' compared, so a close that comes before its open still passes.
    ''' </summary>
    Private Function CheckIfDBracketCountMatches(ByVal formula As String) As Boolean
        Dim result As Boolean = True
        Dim leftCharacterItems As IEnumerable(Of FormulaToken)
        Dim leftCount As Integer = 0
        Dim rightCharacterItems As IEnumerable(Of FormulaToken)
        Dim rightCount As Integer = 0
        ' Both the token type and the token text must match, so a token of a different bracket
        ' kind is not counted.
        leftCharacterItems = From leftCharItem As FormulaToken In textItemListWithoutWhiteSpace Where leftCharItem.TextTokenType = TextTokenType.BracketOpen AndAlso String.Equals(leftCharItem.CharText, AdvGridStringResources_Responder.DBracketBeginChar) Select leftCharItem
        rightCharacterItems = From rightCharItem As FormulaToken In textItemListWithoutWhiteSpace Where rightCharItem.TextTokenType = TextTokenType.BracketClose AndAlso String.Equals(rightCharItem.CharText, AdvGridStringResources_Responder.DBracketEndChar) Select rightCharItem
        leftCount = leftCharacterItems.Count()
        rightCount = rightCharacterItems.Count()
        If Not Object.Equals(leftCount, rightCount) Then
            If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.BracketCountMismatch, StringComparer.InvariantCultureIgnoreCase) Then
                listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.BracketCountMismatch)
            End If
            ' Returning False stops CheckingTextItemWithoutDBracket from pairing brackets that
            ' cannot all be matched.
            result = False
        End If
        Return result
    End Function

#End Region

#Region "Check For Error"
    ''' <summary>
    ''' Validates one call found by CheckForError, where keyword is the name and
    ''' correspondingParamValues the text between its brackets. For a name in AllMethodArray it
    ''' records any problems and returns an empty string, which tells CheckForError to collapse the
    ''' call. For any other name it adds nothing and returns the call rebuilt with DBracketBeginChar
    ''' and DBracketEndChar.
    ''' </summary>
    Private Function wordTraversal(ByVal keyword As String, ByVal correspondingParamValues As String) As String
        Dim intvalue As Integer
        Dim dateParams As Date
        Dim strReturn As String = String.Empty
        Dim tmpChar As String()
        ' Each argument is trimmed and then stripped of surrounding double quotes with this array,
        ' so "abc" and abc are checked alike.
        Dim textChar As Char() = New Char() {""""c}

        ' Name matching ignores case throughout, so any casing of a known name takes the
        ' validating path.
        If AllMethodArray.Contains(keyword, StringComparer.InvariantCultureIgnoreCase) Then
            ' A known name with nothing between its brackets reports missing parameters and skips
            ' the group rules.
            If String.IsNullOrEmpty(correspondingParamValues) Then
                If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart, StringComparer.InvariantCultureIgnoreCase) Then
                    listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart)
                End If
            Else
                ' Splits on every comma, so a comma inside a quoted text also starts a new
                ' argument. For example, the text "abc",2 gives the parts "abc" and 2.
                tmpChar = correspondingParamValues.Split(","c)
                ' The groups are tested in this order, and a name is handled by the first group
                ' that contains it.
                If CharLimitedzeroParamsMethodArray.Contains(keyword, StringComparer.InvariantCultureIgnoreCase) Then
                    ' Exactly one part is required; any other count reports MethodParamMis.
                    If Object.Equals(tmpChar.Count(), 1) Then
                        ' A date argument is accepted when it contains a column-name begin or end
                        ' character, parses with Date.TryParse in the current culture, or equals
                        ' ErrorWord or ErrorWordnoQuotes. ErrorWordnoQuotes is the text
                        ' CheckForError puts in place of a call it has already checked.
                        Dim tempParam1 As String = tmpChar(0).Trim().TrimStart(textChar).TrimEnd(textChar)
                        If String.IsNullOrEmpty(tempParam1) Then
                            If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart, StringComparer.InvariantCultureIgnoreCase) Then
                                listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart)
                            End If
                        ElseIf Not tempParam1.Contains(AdvGridStringResources_Responder.ColumnNameBeginChar) AndAlso Not tempParam1.Contains(AdvGridStringResources_Responder.ColumnNameEndChar) AndAlso Not Date.TryParse(tempParam1, dateParams) AndAlso Not String.Equals(tempParam1, AdvGridStringResources_Responder.ErrorWord, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(tempParam1, AdvGridStringResources_Responder.ErrorWordnoQuotes, StringComparison.InvariantCultureIgnoreCase) Then
                            If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.TextItem & tempParam1 & AdvGridStringResources_Responder.ParamsInvalid & keyword & AdvGridStringResources_Responder.ParantheseEnd, StringComparer.InvariantCultureIgnoreCase) Then
                                listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.TextItem & tempParam1 & AdvGridStringResources_Responder.ParamsInvalid & keyword & AdvGridStringResources_Responder.ParantheseEnd)
                            End If
                        End If
                    Else
                        ' Wrong argument count for the one-argument group.
                        If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.MethodParamMis & keyword & AdvGridStringResources_Responder.ParantheseEnd, StringComparer.InvariantCultureIgnoreCase) Then
                            listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.MethodParamMis & keyword & AdvGridStringResources_Responder.ParantheseEnd)
                        End If
                    End If
                ElseIf CharLimitedonlyParamsMethodArray.Contains(keyword, StringComparer.InvariantCultureIgnoreCase) Then
                    ' Exactly two parts are required. If the raw second part equals
                    ' ErrorWordnoQuotes, control goes to the Else branch below, which only
                    ' examines the first argument.
                    If Object.Equals(tmpChar.Count(), 2) Then
                        If Not String.Equals(AdvGridStringResources_Responder.ErrorWordnoQuotes, tmpChar(1), StringComparison.InvariantCultureIgnoreCase) Then
                            Dim tempParam1 As String = tmpChar(0).Trim().TrimStart(textChar).TrimEnd(textChar)
                            Dim tempParam2 As String = tmpChar(1).Trim().TrimStart(textChar).TrimEnd(textChar)
                            ' Names whose second argument is an Integer: the first argument must
                            ' be non-empty and the second must pass Integer.TryParse. For example
                            ' 2 passes, while x or 2.5 does not.
                            If MethodArraywithmorethantwoparams.Contains(keyword, StringComparer.InvariantCultureIgnoreCase) Then
                                If String.IsNullOrEmpty(tempParam1) AndAlso Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart, StringComparer.InvariantCultureIgnoreCase) Then
                                    listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart)
                                End If
                                ' Runs even when the first argument was empty, so one call can
                                ' report both problems.
                                If Not Integer.TryParse(tempParam2, intvalue) Then
                                    If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.IntegerParamExpected, StringComparer.InvariantCultureIgnoreCase) Then
                                        listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.CloseParan)
                                    End If
                                End If
                            ElseIf String.IsNullOrEmpty(tempParam1) Then
                                If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart, StringComparer.InvariantCultureIgnoreCase) Then
                                    listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart)
                                End If
                            ElseIf String.Equals(keyword, AdvGridStringResources_Responder.GetMonthMethod, StringComparison.InvariantCultureIgnoreCase) Then
                                ' The first argument must be date-like, by the same rule as the
                                ' one-argument group.
                                If Not tempParam1.Contains(AdvGridStringResources_Responder.ColumnNameBeginChar) AndAlso Not tempParam1.Contains(AdvGridStringResources_Responder.ColumnNameEndChar) AndAlso Not Date.TryParse(tempParam1, dateParams) AndAlso Not String.Equals(tempParam1, AdvGridStringResources_Responder.ErrorWord, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(tempParam1, AdvGridStringResources_Responder.ErrorWordnoQuotes, StringComparison.InvariantCultureIgnoreCase) Then
                                    If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.TextItem & tempParam1 & AdvGridStringResources_Responder.ParamsInvalid & keyword & AdvGridStringResources_Responder.ParantheseEnd, StringComparer.InvariantCultureIgnoreCase) Then
                                        listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.TextItem & tempParam1 & AdvGridStringResources_Responder.ParamsInvalid & keyword & AdvGridStringResources_Responder.ParantheseEnd)
                                    End If
                                End If
                                ' The month format must equal one of the three MonthFormatOption
                                ' values, ignoring case.
                                If Not String.Equals(tempParam2, AdvGridStringResources_Responder.MonthFormatOption1, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(tempParam2, AdvGridStringResources_Responder.MonthFormatOption2, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(tempParam2, AdvGridStringResources_Responder.MonthFormatOption3, StringComparison.InvariantCultureIgnoreCase) Then
                                    If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.MonthFormatExpected, StringComparer.InvariantCultureIgnoreCase) Then
                                        listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.MonthFormatMessage)
                                    End If
                                End If
                            ElseIf String.Equals(keyword, AdvGridStringResources_Responder.GetYearMethod, StringComparison.InvariantCultureIgnoreCase) Then
                                If Not tempParam1.Contains(AdvGridStringResources_Responder.ColumnNameBeginChar) AndAlso Not tempParam1.Contains(AdvGridStringResources_Responder.ColumnNameEndChar) AndAlso Not Date.TryParse(tempParam1, dateParams) AndAlso Not String.Equals(tempParam1, AdvGridStringResources_Responder.ErrorWord, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(tempParam1, AdvGridStringResources_Responder.ErrorWordnoQuotes, StringComparison.InvariantCultureIgnoreCase) Then
                                    If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.TextItem & tempParam1 & AdvGridStringResources_Responder.ParamsInvalid & keyword & AdvGridStringResources_Responder.ParantheseEnd, StringComparer.InvariantCultureIgnoreCase) Then
                                        listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.TextItem & tempParam1 & AdvGridStringResources_Responder.ParamsInvalid & keyword & AdvGridStringResources_Responder.ParantheseEnd)
                                    End If
                                End If
                                ' The year format must equal one of the two YearFormatOption
                                ' values, ignoring case.
                                If Not String.Equals(tempParam2, AdvGridStringResources_Responder.YearFormatOption1, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(tempParam2, AdvGridStringResources_Responder.YearFormatOption2, StringComparison.InvariantCultureIgnoreCase) Then
                                    If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.YearFormatExpected, StringComparer.InvariantCultureIgnoreCase) Then
                                        listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.YearFormatMessage)
                                    End If
                                End If
                            ElseIf String.Equals(keyword, AdvGridStringResources_Responder.GetTimeMethod, StringComparison.InvariantCultureIgnoreCase) Then
                                If Not tempParam1.Contains(AdvGridStringResources_Responder.ColumnNameBeginChar) AndAlso Not tempParam1.Contains(AdvGridStringResources_Responder.ColumnNameEndChar) AndAlso Not Date.TryParse(tempParam1, dateParams) AndAlso Not String.Equals(tempParam1, AdvGridStringResources_Responder.ErrorWord, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(tempParam1, AdvGridStringResources_Responder.ErrorWordnoQuotes, StringComparison.InvariantCultureIgnoreCase) Then
                                    If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.TextItem & tempParam1 & AdvGridStringResources_Responder.ParamsInvalid & keyword & AdvGridStringResources_Responder.ParantheseEnd, StringComparer.InvariantCultureIgnoreCase) Then
                                        listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.TextItem & tempParam1 & AdvGridStringResources_Responder.ParamsInvalid & keyword & AdvGridStringResources_Responder.ParantheseEnd)
                                    End If
                                End If
                                ' The time format is compared with the default ordinal
                                ' String.Equals, unlike the month and year formats, so case
                                ' matters for the eleven TimeFormatOption values.
                                If Not String.Equals(tempParam2, AdvGridStringResources_Responder.TimeFormatOption1) AndAlso Not String.Equals(tempParam2, AdvGridStringResources_Responder.TimeFormatOption2) AndAlso Not String.Equals(tempParam2, AdvGridStringResources_Responder.TimeFormatOption3) AndAlso Not String.Equals(tempParam2, AdvGridStringResources_Responder.TimeFormatOption4) AndAlso Not String.Equals(tempParam2, AdvGridStringResources_Responder.TimeFormatOption5) AndAlso Not String.Equals(tempParam2, AdvGridStringResources_Responder.TimeFormatOption6) AndAlso Not String.Equals(tempParam2, AdvGridStringResources_Responder.TimeFormatOption7) AndAlso Not String.Equals(tempParam2, AdvGridStringResources_Responder.TimeFormatOption8) AndAlso Not String.Equals(tempParam2, AdvGridStringResources_Responder.TimeFormatOption9) AndAlso Not String.Equals(tempParam2, AdvGridStringResources_Responder.TimeFormatOption10) AndAlso Not String.Equals(tempParam2, AdvGridStringResources_Responder.TimeFormatOption11) Then
                                    If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.TimeFormatExpected, StringComparer.InvariantCultureIgnoreCase) Then
                                        listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.TimeFormatMessage)
                                    End If
                                End If
                            ElseIf String.Equals(keyword, AdvGridStringResources_Responder.GetDateDiffMethod, StringComparison.InvariantCultureIgnoreCase) Then
                                ' Both arguments are checked with the same date-like rule and can
                                ' fail separately.
                                If Not tempParam1.Contains(AdvGridStringResources_Responder.ColumnNameBeginChar) AndAlso Not tempParam1.Contains(AdvGridStringResources_Responder.ColumnNameEndChar) AndAlso Not Date.TryParse(tempParam1, dateParams) AndAlso Not String.Equals(tempParam1, AdvGridStringResources_Responder.ErrorWord, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(tempParam1, AdvGridStringResources_Responder.ErrorWordnoQuotes, StringComparison.InvariantCultureIgnoreCase) Then
                                    If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.TextItem & tempParam1 & AdvGridStringResources_Responder.ParamsInvalid & keyword & AdvGridStringResources_Responder.ParantheseEnd, StringComparer.InvariantCultureIgnoreCase) Then
                                        listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.TextItem & tempParam1 & AdvGridStringResources_Responder.ParamsInvalid & keyword & AdvGridStringResources_Responder.ParantheseEnd)
                                    End If
                                End If
                                If Not tempParam2.Contains(AdvGridStringResources_Responder.ColumnNameBeginChar) AndAlso Not tempParam2.Contains(AdvGridStringResources_Responder.ColumnNameEndChar) AndAlso Not Date.TryParse(tempParam2, dateParams) AndAlso Not String.Equals(tempParam2, AdvGridStringResources_Responder.ErrorWord, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(tempParam2, AdvGridStringResources_Responder.ErrorWordnoQuotes, StringComparison.InvariantCultureIgnoreCase) Then
                                    If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.TextItem & tempParam2 & AdvGridStringResources_Responder.ParamsInvalid & keyword & AdvGridStringResources_Responder.ParantheseEnd, StringComparer.InvariantCultureIgnoreCase) Then
                                        listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.TextItem & tempParam2 & AdvGridStringResources_Responder.ParamsInvalid & keyword & AdvGridStringResources_Responder.ParantheseEnd)
                                    End If
                                End If
                            ElseIf String.Equals(keyword, AdvGridStringResources_Responder.GetStringMethod, StringComparison.InvariantCultureIgnoreCase) Then
                                ' Converts the replace characters back to bracket characters in
                                ' both arguments. This reverses the swap CheckForError makes when
                                ' it writes back a call with an unknown name.
                                Dim patternParam As String = tempParam2
                                If patternParam.Contains(AdvGridStringResources_Responder.DBracketBeginReplaceChar) Then
                                    patternParam = patternParam.Replace(AdvGridStringResources_Responder.DBracketBeginReplaceChar, AdvGridStringResources_Responder.DBracketBeginChar)
                                End If
                                If patternParam.Contains(AdvGridStringResources_Responder.DBracketEndReplaceChar) Then
                                    patternParam = patternParam.Replace(AdvGridStringResources_Responder.DBracketEndReplaceChar, AdvGridStringResources_Responder.DBracketEndChar)
                                End If
                                If tempParam1.Contains(AdvGridStringResources_Responder.DBracketBeginReplaceChar) Then
                                    tempParam1 = tempParam1.Replace(AdvGridStringResources_Responder.DBracketBeginReplaceChar, AdvGridStringResources_Responder.DBracketBeginChar)
                                End If
                                If tempParam1.Contains(AdvGridStringResources_Responder.DBracketEndReplaceChar) Then
                                    tempParam1 = tempParam1.Replace(AdvGridStringResources_Responder.DBracketEndReplaceChar, AdvGridStringResources_Responder.DBracketEndChar)
                                End If
                                ' Both arguments must be non-empty. The pattern is then compiled
                                ' case-insensitively only to see whether Regex accepts it, and the
                                ' instance is discarded.
                                If Not String.IsNullOrEmpty(tempParam1) AndAlso Not String.IsNullOrEmpty(patternParam) Then
                                    Try
                                        ' An invalid pattern makes the constructor throw, and the
                                        ' Catch below turns that into a problem line.
                                        Dim patternRegex As Regex = New Regex(patternParam, RegexOptions.IgnoreCase)
                                    Catch ex As Exception
                                        If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.RegexPatternExpected, StringComparer.InvariantCultureIgnoreCase) Then
                                            listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.RegexPatternMessage)
                                        End If
                                    End Try
                                Else
                                    If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart, StringComparer.InvariantCultureIgnoreCase) Then
                                        listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart)
                                    End If
                                End If
                            End If
                        Else
                            ' The second argument is ErrorWordnoQuotes: only the first argument is
                            ' checked, for emptiness and, for the four date names, by the
                            ' date-like rule.
                            Dim tempParam1 As String = tmpChar(0).Trim().TrimStart(textChar).TrimEnd(textChar)
                            If String.IsNullOrEmpty(tempParam1) Then
                                If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart, StringComparer.InvariantCultureIgnoreCase) Then
                                    listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart)
                                End If
                            ElseIf (String.Equals(keyword, AdvGridStringResources_Responder.GetMonthMethod, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(keyword, AdvGridStringResources_Responder.GetTimeMethod, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(keyword, AdvGridStringResources_Responder.GetYearMethod, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(keyword, AdvGridStringResources_Responder.GetDateDiffMethod, StringComparison.InvariantCultureIgnoreCase)) AndAlso Not tempParam1.Contains(AdvGridStringResources_Responder.ColumnNameBeginChar) AndAlso Not tempParam1.Contains(AdvGridStringResources_Responder.ColumnNameEndChar) AndAlso Not Date.TryParse(tempParam1, dateParams) AndAlso Not String.Equals(tempParam1, AdvGridStringResources_Responder.ErrorWord, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(tempParam1, AdvGridStringResources_Responder.ErrorWordnoQuotes, StringComparison.InvariantCultureIgnoreCase) Then
                                If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.TextItem & tempParam1 & AdvGridStringResources_Responder.ParamsInvalid & keyword & AdvGridStringResources_Responder.ParantheseEnd, StringComparer.InvariantCultureIgnoreCase) Then
                                    listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.TextItem & tempParam1 & AdvGridStringResources_Responder.ParamsInvalid & keyword & AdvGridStringResources_Responder.ParantheseEnd)
                                End If
                            End If
                        End If
                    Else
                        ' Two-argument names with any other part count report MethodParamMis.
                        If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.MethodParamMis & keyword & AdvGridStringResources_Responder.ParantheseEnd, StringComparer.InvariantCultureIgnoreCase) Then
                            listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.MethodParamMis & keyword & AdvGridStringResources_Responder.ParantheseEnd)
                        End If
                    End If
                ElseIf CharLimitedmixParamsMethodArray.Contains(keyword, StringComparer.InvariantCultureIgnoreCase) Then
                    ' Three parts are required. The first two get their bracket characters
                    ' restored; the third must be present and, unless it is ErrorWordnoQuotes, an
                    ' Integer.
                    If Object.Equals(tmpChar.Count(), 3) Then
            Dim tempParam1 As String = tmpChar(0).Trim().TrimStart(textChar).TrimEnd(textChar)
            Dim tempParam2 As String = tmpChar(1).Trim().TrimStart(textChar).TrimEnd(textChar)
            Dim tempParam3 As String = tmpChar(2).Trim().TrimStart(textChar).TrimEnd(textChar)

                        If tempParam1.Contains(AdvGridStringResources_Responder.DBracketBeginReplaceChar) Then
                            tempParam1 = tempParam1.Replace(AdvGridStringResources_Responder.DBracketBeginReplaceChar, AdvGridStringResources_Responder.DBracketBeginChar)
                        End If
                        If tempParam1.Contains(AdvGridStringResources_Responder.DBracketEndReplaceChar) Then
                            tempParam1 = tempParam1.Replace(AdvGridStringResources_Responder.DBracketEndReplaceChar, AdvGridStringResources_Responder.DBracketEndChar)
                        End If
                        If tempParam2.Contains(AdvGridStringResources_Responder.DBracketBeginReplaceChar) Then
                            tempParam2 = tempParam2.Replace(AdvGridStringResources_Responder.DBracketBeginReplaceChar, AdvGridStringResources_Responder.DBracketBeginChar)
                        End If
                        If tempParam2.Contains(AdvGridStringResources_Responder.DBracketEndReplaceChar) Then
                            tempParam2 = tempParam2.Replace(AdvGridStringResources_Responder.DBracketEndReplaceChar, AdvGridStringResources_Responder.DBracketEndChar)
                        End If

                        ' Each empty argument is reported separately, so one call can add several
                        ' lines.
                        If String.IsNullOrEmpty(tempParam1) Then
                            If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart, StringComparer.InvariantCultureIgnoreCase) Then
                                listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart)
                            End If
                        End If
                        ' An empty second argument has its own message, separate from the generic
                        ' missing-parameter line.
                        If String.IsNullOrEmpty(tempParam2) Then
                            If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.ReplaceValueExpected, StringComparer.InvariantCultureIgnoreCase) Then
                                listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.MissingReplaceValue)
                            End If
                        End If
                        If String.IsNullOrEmpty(tempParam3) Then
                            If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart, StringComparer.InvariantCultureIgnoreCase) Then
                                listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart)
                            End If
                        Else
                            ' For example 3 passes and 3a fails Integer.TryParse;
                            ' ErrorWordnoQuotes is accepted without parsing.
                            If Not String.Equals(tempParam3, AdvGridStringResources_Responder.ErrorWordnoQuotes, StringComparison.InvariantCultureIgnoreCase) Then
                                If Not Integer.TryParse(tempParam3, intvalue) Then
                                    If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.IntegerParamExpected, StringComparer.InvariantCultureIgnoreCase) Then
                                        listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.CloseParan)
                                    End If
                                End If
                            End If
                        End If
                    Else
                        If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.MethodParamMis & keyword & AdvGridStringResources_Responder.ParantheseEnd, StringComparer.InvariantCultureIgnoreCase) Then
                            listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.MethodParamMis & keyword & AdvGridStringResources_Responder.ParantheseEnd)
                        End If
                    End If
                ElseIf CharLimitedSameParamsMethodArray.Contains(keyword, StringComparer.InvariantCultureIgnoreCase) Then
                    ' Four parts are required. The second is lower-cased before the quotes are
                    ' stripped, so the operator test below runs ordinal Contains against lowercase
                    ' text.
                    If Object.Equals(tmpChar.Count(), 4) Then
          Dim tempParam1 As String = tmpChar(0).Trim().TrimStart(textChar).TrimEnd(textChar)
          Dim tempParam2 As String = tmpChar(1).Trim().ToLower().TrimStart(textChar).TrimEnd(textChar)
          ' tempParam4 holds the third part and tempParam3 the fourth.
          Dim tempParam4 As String = tmpChar(2).Trim().TrimStart(textChar).TrimEnd(textChar)
          Dim tempParam3 As String = tmpChar(3).Trim().TrimStart(textChar).TrimEnd(textChar)

          If tempParam1.Contains(AdvGridStringResources_Responder.DBracketBeginReplaceChar) Then
            tempParam1 = tempParam1.Replace(AdvGridStringResources_Responder.DBracketBeginReplaceChar, AdvGridStringResources_Responder.DBracketBeginChar)
          End If

          If tempParam1.Contains(AdvGridStringResources_Responder.DBracketEndReplaceChar) Then
            tempParam1 = tempParam1.Replace(AdvGridStringResources_Responder.DBracketEndReplaceChar, AdvGridStringResources_Responder.DBracketEndChar)
          End If

          If tempParam2.Contains(AdvGridStringResources_Responder.DBracketBeginReplaceChar) Then
            tempParam2 = tempParam2.Replace(AdvGridStringResources_Responder.DBracketBeginReplaceChar, AdvGridStringResources_Responder.DBracketBeginChar)
          End If

          If tempParam2.Contains(AdvGridStringResources_Responder.DBracketEndReplaceChar) Then
            tempParam2 = tempParam2.Replace(AdvGridStringResources_Responder.DBracketEndReplaceChar, AdvGridStringResources_Responder.DBracketEndChar)
          End If

          If tempParam4.Contains(AdvGridStringResources_Responder.DBracketBeginReplaceChar) Then
            tempParam4 = tempParam4.Replace(AdvGridStringResources_Responder.DBracketBeginReplaceChar, AdvGridStringResources_Responder.DBracketBeginChar)
          End If

          If tempParam4.Contains(AdvGridStringResources_Responder.DBracketEndReplaceChar) Then
            tempParam4 = tempParam4.Replace(AdvGridStringResources_Responder.DBracketEndReplaceChar, AdvGridStringResources_Responder.DBracketEndChar)
          End If

          If tempParam3.Contains(AdvGridStringResources_Responder.DBracketBeginReplaceChar) Then
            tempParam3 = tempParam3.Replace(AdvGridStringResources_Responder.DBracketBeginReplaceChar, AdvGridStringResources_Responder.DBracketBeginChar)
          End If

          If tempParam3.Contains(AdvGridStringResources_Responder.DBracketEndReplaceChar) Then
            tempParam3 = tempParam3.Replace(AdvGridStringResources_Responder.DBracketEndReplaceChar, AdvGridStringResources_Responder.DBracketEndChar)
          End If

                        ' Empty first, second, third or fourth parts all report the same
                        ' ParamsMissing line, which the Contains guard adds once.
                        If String.IsNullOrEmpty(tempParam1) Then
                            If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart, StringComparer.InvariantCultureIgnoreCase) Then
                                listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart)
                            End If
                        End If
                        If String.IsNullOrEmpty(tempParam2) Then
                            If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart, StringComparer.InvariantCultureIgnoreCase) Then
                                listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart)
                            End If
                        Else
                            ' The comparison passes when it contains any one of the three
                            ' SameThreeOption values together with both RequiredPart values.
                            ' Containing an option with only one required part fails.
                            If Not ((tempParam2.Contains(AdvGridStringResources_Responder.Comparison_SameThreeOption1) AndAlso tempParam2.Contains(AdvGridStringResources_Responder.Comparison_RequiredPart1) AndAlso tempParam2.Contains(AdvGridStringResources_Responder.Comparison_RequiredPart2)) _
                               OrElse (tempParam2.Contains(AdvGridStringResources_Responder.Comparison_SameThreeOption2) AndAlso tempParam2.Contains(AdvGridStringResources_Responder.Comparison_RequiredPart1) AndAlso tempParam2.Contains(AdvGridStringResources_Responder.Comparison_RequiredPart2)) _
                               OrElse (tempParam2.Contains(AdvGridStringResources_Responder.Comparison_SameThreeOption3) AndAlso tempParam2.Contains(AdvGridStringResources_Responder.Comparison_RequiredPart1) AndAlso tempParam2.Contains(AdvGridStringResources_Responder.Comparison_RequiredPart2))) Then
                                If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.OperatorTypeExpected, StringComparer.InvariantCultureIgnoreCase) Then
                                    listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.InvalidOperatorType)
                                End If
                            End If
                        End If

                        If String.IsNullOrEmpty(tempParam4) Then
                            If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart, StringComparer.InvariantCultureIgnoreCase) Then
                                listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart)
                            End If
                        End If
                        If String.IsNullOrEmpty(tempParam3) Then
                            If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart, StringComparer.InvariantCultureIgnoreCase) Then
                                listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.ParamsMissing & keyword & AdvGridStringResources_Responder.ParantheseStart)
                            End If
                        End If
                    Else
                        If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.MethodParamMis & keyword & AdvGridStringResources_Responder.ParantheseEnd, StringComparer.InvariantCultureIgnoreCase) Then
                            listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.MethodParamMis & keyword & AdvGridStringResources_Responder.ParantheseEnd)
                        End If
                    End If
                ElseIf CharLimitednoCharNoQuotesParamsMethodArray.Contains(keyword, StringComparer.InvariantCultureIgnoreCase) Then
                    ' Any number of parts is allowed, but each must be non-empty once spaces and
                    ' quotes are stripped; for example a,,b fails on the middle part.
                    Try
                        Dim cntr As Integer = 0
                        For Each param As String In tmpChar
                            param = param.Trim().TrimStart(textChar).TrimEnd(textChar)
                            cntr = cntr + 1
                            If String.IsNullOrEmpty(param) Then
                                If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.MethodParamMis & keyword & AdvGridStringResources_Responder.ParantheseEnd, StringComparer.InvariantCultureIgnoreCase) Then
                                    listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.MethodParamMis & keyword & AdvGridStringResources_Responder.ParantheseEnd)
                                End If
                            End If
                        Next
                    Catch sysExcep As Exception
                        If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.ParantheseEnd, StringComparer.InvariantCultureIgnoreCase) Then
                            listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.InvalidOnlyLimitedParamValue & keyword & AdvGridStringResources_Responder.invalTextItemParam)
                        End If
                    End Try
                Else
                    ' Reached only for a name that is in AllMethodArray but in none of the group
                    ' arrays.
                    If Not listOfFormulaProblemLines.Contains(AdvGridStringResources_Responder.WrongMethodName, StringComparer.InvariantCultureIgnoreCase) Then
                        listOfFormulaProblemLines.Add(AdvGridStringResources_Responder.WrongMethodName)
                    End If
                End If
            End If
        Else
            ' Names outside AllMethodArray are returned rebuilt so that CheckForError can write
            ' them back; no problem is recorded for them here.
            strReturn = keyword & AdvGridStringResources_Responder.DBracketBeginChar & correspondingParamValues & AdvGridStringResources_Responder.DBracketEndChar
        End If
        Return strReturn

    End Function

    ''' <summary>
    ''' Joins the problem lines with CommaNewLine and puts each later line in front, so the report
    ''' lists the newest line first. For example, lines A, B and C added in that order give C, B, A.
    ''' Returns an empty string when the list is empty.
    ''' </summary>
    Private Function GetErrorMessage() As String
        Dim strMessage As String = String.Empty
        For Each strValue As String In listOfFormulaProblemLines
            ' The first line starts the message without a separator, so the result never begins or
            ' ends with CommaNewLine.
            If String.IsNullOrEmpty(strMessage) Then
                strMessage = strValue
            Else
                strMessage = strValue & AdvGridStringResources_Responder.CommaNewLine & strMessage
            End If
        Next
        Return strMessage
    End Function

    ''' <summary>
    ''' Case-insensitive exact match against AllMethodArray; CheckForColumnMissingSpace uses it to
    ''' accept a word before a bracket.
    ''' </summary>
    Private Function IsMethodName(ByVal word As String) As Boolean
        If AllMethodArray.Contains(word, StringComparer.InvariantCultureIgnoreCase) Then
            Return True
        End If
        Return False
    End Function
#End Region

    ''' <summary>
    ''' Repeatedly takes the leftmost name(params) match, validates it through wordTraversal and
    ''' replaces that text in formulaString until no match remains. The result is False when any
    ''' problem line exists.
    ''' </summary>
    Private Function CheckForError(ByVal formulaString As String) As Boolean
        Dim result As Boolean = True
        ' Group 1 is a run of letters, digits or underscores before '('. Group 2 is lazy, so it
        ' ends at the first ')' after that bracket.
        Regexex = New Regex("([a-zA-Z0-9_]+)\((.*?)\)", RegexOptions.IgnoreCase)
        ' Progress depends on each Replace removing the match from the text. Replace changes every
        ' occurrence of the same call text at once.
        While (Regexex.IsMatch(formulaString))
            Dim match As Match = Regexex.Match(formulaString)
            ' Group 1 is passed as the name and group 2 as the raw argument text.
            Dim methodNameResult As String = wordTraversal(match.Groups(1).Value, match.Groups(2).Value)
            ' An empty result means the name was known and has been checked. The call is collapsed
            ' to ErrorWordnoQuotes, which wordTraversal accepts as an argument value when the
            ' enclosing call is checked.
            If String.IsNullOrEmpty(methodNameResult) Then
                formulaString = formulaString.Replace(match.Value, AdvGridStringResources_Responder.ErrorWordnoQuotes)
                isMethodMatched = True
            Else
                ' Unknown name: its bracket characters are swapped for the replace characters
                ' before the call is written back. wordTraversal reverses the swap for the
                ' arguments it restores.
                If methodNameResult.Contains(AdvGridStringResources_Responder.DBracketBeginChar) Then
                    methodNameResult = methodNameResult.Replace(AdvGridStringResources_Responder.DBracketBeginChar, AdvGridStringResources_Responder.DBracketBeginReplaceChar)
                End If
                If methodNameResult.Contains(AdvGridStringResources_Responder.DBracketEndChar) Then
                    methodNameResult = methodNameResult.Replace(AdvGridStringResources_Responder.DBracketEndChar, AdvGridStringResources_Responder.DBracketEndReplaceChar)
                End If
                formulaString = formulaString.Replace(match.Value, methodNameResult)
                isMethodMatched = False
            End If
        End While
        ' The list is empty on entry from FormClosing, so a False result means wordTraversal added
        ' at least one line.
        If ((listOfFormulaProblemLines.Count > 0)) Then
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' A prefix test, not an exact match: returns True and sets methodName to the first listed name
    ''' that word starts with, ignoring case. The order of the tests therefore decides which name
    ''' wins when word starts with more than one. It tests fourteen names; LTrimMethod and
    ''' RTrimMethodText are not among them.
    ''' </summary>
    Private Function IsMethodName(ByVal word As String, ByRef methodName As String) As Boolean
        ' methodName receives the canonical constant, not the casing found in word.
        If word.StartsWith(AdvGridStringResources_Responder.ConcatenateMethod, StringComparison.InvariantCultureIgnoreCase) Then
            methodName = AdvGridStringResources_Responder.ConcatenateMethod
            Return True
        ElseIf word.StartsWith(AdvGridStringResources_Responder.LeftMethod, StringComparison.InvariantCultureIgnoreCase) Then
            methodName = AdvGridStringResources_Responder.LeftMethod
            Return True
        ElseIf word.StartsWith(AdvGridStringResources_Responder.RightMethod, StringComparison.InvariantCultureIgnoreCase) Then
            methodName = AdvGridStringResources_Responder.RightMethod
            Return True
        ElseIf word.StartsWith(AdvGridStringResources_Responder.LTrimMethodText, StringComparison.InvariantCultureIgnoreCase) Then
            methodName = AdvGridStringResources_Responder.LTrimMethodText
            Return True
        ElseIf word.StartsWith(AdvGridStringResources_Responder.RTrimMethod, StringComparison.InvariantCultureIgnoreCase) Then
            methodName = AdvGridStringResources_Responder.RTrimMethod
            Return True
        ElseIf word.StartsWith(AdvGridStringResources_Responder.GetDayMethod, StringComparison.InvariantCultureIgnoreCase) Then
            methodName = AdvGridStringResources_Responder.GetDayMethod
            Return True
        ElseIf word.StartsWith(AdvGridStringResources_Responder.GetMonthMethod, StringComparison.InvariantCultureIgnoreCase) Then
            methodName = AdvGridStringResources_Responder.GetMonthMethod
            Return True
        ElseIf word.StartsWith(AdvGridStringResources_Responder.GetYearMethod, StringComparison.InvariantCultureIgnoreCase) Then
            methodName = AdvGridStringResources_Responder.GetYearMethod
            Return True
        ElseIf word.StartsWith(AdvGridStringResources_Responder.GetDateDiffMethod, StringComparison.InvariantCultureIgnoreCase) Then
            methodName = AdvGridStringResources_Responder.GetDateDiffMethod
            Return True
        ElseIf word.StartsWith(AdvGridStringResources_Responder.SplitMethod, StringComparison.InvariantCultureIgnoreCase) Then
            methodName = AdvGridStringResources_Responder.SplitMethod
            Return True
        ElseIf word.StartsWith(AdvGridStringResources_Responder.GetStringMethod, StringComparison.InvariantCultureIgnoreCase) Then
            methodName = AdvGridStringResources_Responder.GetStringMethod
            Return True
        ElseIf word.StartsWith(AdvGridStringResources_Responder.GetFolderNameMethod, StringComparison.InvariantCultureIgnoreCase) Then
            methodName = AdvGridStringResources_Responder.GetFolderNameMethod
            Return True
        ElseIf word.StartsWith(AdvGridStringResources_Responder.IfMethod, StringComparison.InvariantCultureIgnoreCase) Then
            methodName = AdvGridStringResources_Responder.IfMethod
            Return True
        ElseIf word.StartsWith(AdvGridStringResources_Responder.GetTimeMethod, StringComparison.InvariantCultureIgnoreCase) Then
            methodName = AdvGridStringResources_Responder.GetTimeMethod
            Return True
        Else
            ' No prefix matched, and methodName keeps the value it was passed with.
            Return False
        End If
    End Function

End Class
End Namespace
