' Formula-entry dialog that shows a column name and an editable formula, and checks the edited
' text only when the dialog is closed with OK. On FormClosing the editor text is copied into
' _formula and tokenized with TextTokenizer. CheckValideFormula, CheckDoubleQuotes and
' CheckFormula then add messages to the shared errorList, CheckBracket runs only if that list is
' still empty, and IsMatchFormula last rewrites each regex-matched call through the
' parameter-checking CheckFormula overload. Any collected messages are joined by PrintError into
' one message box and the close is cancelled, so the user stays in the editor. Option Compare Text
' makes the = comparisons of strings in this file, such as formulaName = bo.btn, ignore case.
Option Compare Text

Imports Pelvera.DMS
Imports System.Text.RegularExpressions
Imports Pelvera.DMS.Controls
Imports Pelvera.Dockit.UIManagement.Dialogs

Namespace Pelvera.Dockit.UIManagement
''' <summary>
''' Dialog whose Formula property carries the text in through the constructor and, after a
''' successful OK, back out without its leading '=' characters.
''' </summary>
Public Class FunctionBuilder

    ''' <summary>
    ''' formula must not be Nothing, because StartsWith is called on it before any other check;
    ''' columnName is only stored for display in the Load handler.
    ''' </summary>
    Sub New(ByVal formula As String, ByVal columnName As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        If Not formula.StartsWith(bo.bhj) Then
            ' Adds the bo.bhj prefix so a formula passed in without it still passes the prefix
            ' test in CheckValideFormula when the user presses OK without editing.
            _formula = bo.bhj + formula
        Else
            _formula = formula
        End If

        _column = columnName

    End Sub

    Private Sub FunctionWriter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The question icon is also the hover target for the tooltip and the click target that
        ' opens FunctionMessager.
        Me.QuestionImage.Image = SystemIcons.Question.ToBitmap

        Me.lblColumnName.Text = _column

        ' _formula can only be empty here if the Formula property was set after construction,
        ' since the constructor always prepends bo.bhj.
        If Not String.IsNullOrEmpty(_formula) Then
            textEditor.Text = _formula
        End If
        ' The editor gets focus before SetCursorPosition is called, so the user can type into the
        ' loaded text at once.
        Me.textEditor.Focus()
        Me.textEditor.SetCursorPosition()

    End Sub

    ''' <summary>
    ''' The menu opens at Point(Width, 0) relative to the button, which is the button's top-right
    ''' corner, so the list of functions appears beside it.
    ''' </summary>
    Private Sub FunctionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FunctionButton.Click
        Me.FormulaMenuStrip.Show(Me.FunctionButton, New Point(Me.FunctionButton.Width, 0))
    End Sub

    ''' <summary>
    ''' The editor text replaces _formula and is tokenized on every close, so Formula returns the
    ''' edited text even after Cancel; the checks and any cancelling of the close happen only when
    ''' DialogResult is OK.
    ''' </summary>
    Private Sub FunctionWriter_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim strText As String = String.Empty
        Try
            _formula = Me.textEditor.Text
            ' tokenList must be filled before the checks below, since CheckFormula, CheckBracket
            ' and IsBalancedBracketChecker read it rather than the raw text.
            tokenList = TextTokenizer.Tokenize(_formula)

            If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then

                ' These three checks always run one after another and each adds its own messages,
                ' so a single OK can report several problems at once.
                Me.CheckValideFormula()

                Me.CheckDoubleQuotes()

                Me.CheckFormula()

                ' The empty-bracket check is skipped once any error exists; inside it,
                ' IsBalancedBracketChecker can still add its own message if the bracket counts
                ' differ.
                If errorList.Count < 1 Then
                    Me.CheckBracket()
                End If

                If errorList.Count < 1 Then
                    ' The text passed on to IsMatchFormula is rebuilt by joining the token texts,
                    ' then trimmed and stripped of leading '=' characters, so for example "  ==X "
                    ' reaches IsMatchFormula as "X".
                    Dim result As String = String.Empty
                    For Each item As TextToken In tokenList
                        result = result + item.Text
                    Next

                    ' IsMatchFormula returns False whenever its CheckFormula calls have added
                    ' messages, so this branch shows them and keeps the dialog open.
                    If Me.IsMatchFormula(result.Trim.TrimStart(CChar("="))) = False Then
                        MessageBox.Show(Me.PrintError, bo.dvz, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                        errorList.Clear()
                        e.Cancel = True
                    Else
                        ' The stored result comes from the raw editor text with only leading '='
                        ' removed: "=ABC" becomes "ABC", while " =ABC" stays unchanged because the
                        ' space comes first.
                        _formula = Me.textEditor.Text.TrimStart(CChar("="))
                    End If
                Else
                    ' Clearing the list after showing it stops messages from the current attempt
                    ' from appearing again when the user fixes the text and presses OK once more.
                    MessageBox.Show(Me.PrintError, bo.dvz, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                    errorList.Clear()
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            ' Any exception from tokenizing or from the checks is shown as a message and cancels
            ' the close only for OK; for other results the exception is dropped and the form
            ' closes.
            If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
                MessageBox.Show(ex.Message, bo.dvz, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                errorList.Clear()
                e.Cancel = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Passes the clicked item's ToString value to the editor's SetFunctionValue, which inserts the
    ''' chosen function into the formula text.
    ''' </summary>
    Private Sub FormulaMenuStrip_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles FormulaMenuStrip.ItemClicked
        If e.ClickedItem IsNot Nothing Then
            Me.textEditor.SetFunctionValue(e.ClickedItem.ToString())
        End If
    End Sub

    ''' <summary>
    ''' The help dialog is modal and owned by this form; the Using block disposes it once it closes.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuestionImage.Click
        Using myFunctionMessage As New FunctionMessager
            myFunctionMessage.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Created on the first hover and released in FormClosed, so one ToolTip serves all later
    ''' hovers.
    ''' </summary>
    Private toolTipControl As ToolTip

    ''' <summary>
    ''' The tooltip text is attached once; later hovers find toolTipControl already set and do
    ''' nothing, and the ToolTip shows the text by itself.
    ''' </summary>
    Private Sub QuestionImage_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuestionImage.MouseHover
        If toolTipControl Is Nothing Then
            toolTipControl = New ToolTip
            toolTipControl.SetToolTip(Me.QuestionImage, bo.dvy)
        End If
    End Sub

    ''' <summary>
    ''' Disposes the ToolTip made on hover and clears the field, so a form closed without any hover
    ''' has nothing to release.
    ''' </summary>
    Private Sub FunctionWriter_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If toolTipControl IsNot Nothing Then
            toolTipControl.Dispose()
            toolTipControl = Nothing
        End If
    End Sub

#Region "Properites"

    Private _formula As String = String.Empty
    ''' <summary>
    ''' Callers read this after the dialog closes; the setter does not add the bo.bhj prefix that
    ''' the constructor adds.
    ''' </summary>
    Public Property Formula() As String
        Get
            Return _formula
        End Get
        Set(ByVal value As String)
            _formula = value
        End Set
    End Property

#End Region

#Region "Private Variables"

    ''' <summary>
    ''' Shared by all checks in one OK attempt; each message is added only if not already present,
    ''' compared ignoring case, so a problem found more than once is reported once.
    ''' </summary>
    Private errorList As New List(Of String)
    Private errorDictionary As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Filled in FormClosing before any check runs; the bracket and name checks read token Type,
    ''' Text and Index from it.
    ''' </summary>
    Private tokenList As List(Of TextToken)

    ''' <summary>
    ''' These five arity lists choose the branch of CheckFormula(name, parameters) that checks a
    ''' known name's arguments, and their names together make up formulaList.
    ''' </summary>
    Private oneParameterFormulaList As String() = New String() {bo.bti}

    ''' <summary>
    ''' Twelve names that take exactly two arguments; those also in secondIntegerList need an
    ''' Integer second argument, and the rest each have their own branch in CheckFormula.
    ''' </summary>
    Private twoParameterFormulaList As String() = New String() {bo.bst, bo.bso, bo.bsy, bo.dtu, bo.btd, bo.dwa, bo.btz, bo.btt,
                                                                bo.btn, bo.buf, bo.buq, bo.buw}

    Private threeParameterFormulaList As String() = New String() {bo.buj}

    Private fourParameterFormulaList As String() = New String() {bo.bvh}

    ''' <summary>
    ''' Names in this list take any number of arguments, each of which must be non-empty after
    ''' trimming.
    ''' </summary>
    Private multiParameterFormulaList As String() = New String() {bo.bvc}

    ''' <summary>
    ''' Every name listed here counts as known: IsCorrectFormula tests membership ignoring case, and
    ''' CheckFormula returns an empty string for these names instead of rebuilding the call text.
    ''' </summary>
    Private formulaList As String() = New String() {bo.btz, bo.btn, bo.bst,
                                                    bo.bso, bo.bsy, bo.btd, bo.dtu, bo.dwa, bo.btt,
                                                    bo.bti, bo.buf, bo.buq, bo.buw,
                                                    bo.buj, bo.bvh, bo.bvc}

    ''' <summary>
    ''' Two-argument names whose second argument must parse with Integer.TryParse, so "10" passes
    ''' while "1.5" or "abc" add a message.
    ''' </summary>
    Private secondIntegerList As String() = New String() {bo.bso, bo.bst, bo.bsy, bo.dtu, bo.btd, bo.dwa, bo.buw}

    Private stringInputFunctionList As String() = New String() {bo.btn, bo.btt, bo.buf, bo.btz}

    ''' <summary>
    ''' A new Regex is built from bo.dtv on each IsMatchFormula call and stored here.
    ''' </summary>
    Private regexFunction As Regex
    Private _ismatch As Boolean = False
    Private _column As String = String.Empty

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' This method checks wheather formula is valid or not
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckValideFormula()
        ' Checks run in a fixed order and stop at the first failure: empty text, missing bo.bhj
        ' prefix, text made only of '=', and text with neither bo.bfl nor bo.xz.
        If String.IsNullOrEmpty(_formula) Then
            If Not errorList.Contains(bo.dvv, StringComparer.InvariantCultureIgnoreCase) Then
                errorList.Add(bo.dvv)
            End If
        Else
            ' _formula here is the editor text copied in FormClosing, so removing the prefix in
            ' the editor is caught here even though the constructor added it.
            If Not _formula.StartsWith(bo.bhj) Then
                If Not errorList.Contains(bo.dvw, StringComparer.InvariantCultureIgnoreCase) Then
                    errorList.Add(bo.dvw)
                End If
            Else
                ' Once the prefix test passes, text made only of '=' characters, such as "==",
                ' trims to empty and gets the same bo.dvv message as an empty formula.
                If String.IsNullOrEmpty(_formula.TrimStart("="c)) Then
                    If Not errorList.Contains(bo.dvv, StringComparer.InvariantCultureIgnoreCase) Then
                        errorList.Add(bo.dvv)
                    End If
                Else
                    ' Finding either bo.bfl or bo.xz is enough to pass; the message is added only
                    ' when both are absent.
                    If Not _formula.Contains(bo.bfl) AndAlso (Not _formula.Contains(bo.xz)) Then
                        If Not errorList.Contains(bo.dvx, StringComparer.InvariantCultureIgnoreCase) Then
                            errorList.Add(bo.dvx)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This method checks wheather the function names written before the brackets are valid
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckFormula()
        ' For each left-bracket token, collects the letters just before it and reports bo.dvu when
        ' they do not form a name in formulaList.
        Dim strFormula As String = Me.Formula
        ' Holds each left-bracket token's Index value; the scan below starts from that value minus
        ' one in tokenList and reads the character at the same position of strFormula.
        Dim indexList As New List(Of Integer)
        For i As Integer = 0 To tokenList.Count - 1
            If tokenList(i).Type = TextTokenType.LeftBracket Then
                indexList.Add(tokenList(i).Index)
            End If
        Next
        For Each item As Integer In indexList
            Dim beforeOperator As String = String.Empty
            Dim isQuestionMark As Boolean = False
            ' Walking backwards, Text tokens add their letter to the front of the name while
            ' non-letters are skipped; an Operator, LeftBracket or Comma token ends the name, and
            ' any other type ends the scan without a report.
            For i As Integer = item - 1 To 0 Step -1
                If tokenList(i).Type = TextTokenType.Text Then
                    If Char.IsLetter(strFormula(i)) Then
                        beforeOperator = strFormula(i) + beforeOperator
                    End If
                ElseIf tokenList(i).Type = TextTokenType.Operator OrElse tokenList(i).Type = TextTokenType.LeftBracket OrElse tokenList(i).Type = TextTokenType.Comma Then
                    ' Tokens [Operator, Text a, Text b, LeftBracket] give "ab" with isQuestionMark
                    ' True, so "ab" is reported if it is not a known name; a scan that reaches
                    ' index 0 leaves the flag False and nothing is reported.
                    isQuestionMark = True
                    Exit For
                Else
                    Exit For
                End If
            Next

            ' An empty name, such as a bracket that directly follows an operator, is never
            ' reported here.
            If Not String.IsNullOrEmpty(beforeOperator) Then
                If IsCorrectFormula(beforeOperator) = False Then
                    If isQuestionMark Then
                        If Not errorList.Contains(bo.dvu, StringComparer.InvariantCultureIgnoreCase) Then
                            errorList.Add(bo.dvu)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' This method checks wheather formula is balanced or not
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckBracket()
        ' Collects the text of Text tokens since the last left bracket, so the message can name
        ' the function whose brackets are empty.
        Dim strFormula As String = String.Empty
        ' This runs only when the counts of left and right brackets match. A left bracket may
        ' still be the last token, so the look-ahead below checks the bound.
        If Me.IsBalancedBracketChecker(Me.Formula) Then
            For i As Integer = 0 To tokenList.Count - 1
                If tokenList(i).Type = TextTokenType.Text Then
                    strFormula = strFormula + tokenList(i).Text
                ElseIf tokenList(i).Type = TextTokenType.LeftBracket Then
                    ' A left bracket followed directly by a right bracket gives bo.dua + name +
                    ' bo.dub; for tokens Text F, Text N, LeftBracket, RightBracket the name part
                    ' is "FN".
                    If i + 1 < tokenList.Count AndAlso tokenList(i + 1).Type = TextTokenType.RightBracket Then
                        If Not errorList.Contains(bo.dua + strFormula + bo.dub, StringComparer.InvariantCultureIgnoreCase) Then
                            errorList.Add(bo.dua + strFormula + bo.dub)
                        End If
                    End If
                    ' The collected name is reset only at a left bracket, so Text tokens on both
                    ' sides of an operator or comma are joined into the next reported name.
                    strFormula = String.Empty
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' This method checks wheather formula contains even double quotes
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckDoubleQuotes()
        ' Quotes are checked on the raw Formula text, not on the tokens: an odd count fails at
        ' once, otherwise each quote is judged as opening or closing by its position in the count.
        Dim formulaText As String = Me.Formula
        Try
            Dim startIndex As Integer = 0
            Dim totalDoubleQuote As Integer = 0
            ' Counts the Chr(34) characters; the Let clause does not change the count.
            totalDoubleQuote = Aggregate item In formulaText.ToCharArray Where item = Chr(34)
                               Let beforeOperatorItem = item
                               Select beforeOperatorItem Into Count()
            ' A formula with no quotes at all passes this check without a message.
            If totalDoubleQuote > 0 Then
                If totalDoubleQuote Mod 2 <> 0 Then
                    If Not errorList.Contains(bo.dvs, StringComparer.InvariantCultureIgnoreCase) Then
                        errorList.Add(bo.dvs)
                    End If
                Else
                    For i As Integer = 0 To formulaText.Length - 1
                        If formulaText(i) = Chr(34) Then
                            startIndex = startIndex + 1
                            ' An even running count marks a closing quote, which must be followed
                            ' by ')' or ChrW(44); a following quote, letter or digit gives bo.dvt
                            ' and any other character gives bo.dvs.
                            If startIndex Mod 2 = 0 Then
                                ' The bound is Length, so a closing quote in the last position
                                ' is not examined.
                                If i + 1 < formulaText.Length AndAlso
                                        formulaText(i + 1) <> ")"c AndAlso formulaText(i + 1) <> ChrW(44) Then
                                    ' For F("a","b") the quotes at positions 2, 4, 6 and 8 all
                                    ' pass, while in F("a"b) the second quote is followed by 'b'
                                    ' and adds bo.dvt.
                                    If formulaText(i + 1) = ChrW(34) Or Char.IsLetterOrDigit(formulaText(i + 1)) Then
                                        If Not errorList.Contains(bo.dvt, StringComparer.InvariantCultureIgnoreCase) Then
                                            errorList.Add(bo.dvt)
                                        End If
                                    Else
                                        If Not errorList.Contains(bo.dvs, StringComparer.InvariantCultureIgnoreCase) Then
                                            errorList.Add(bo.dvs)
                                        End If
                                    End If
                                End If
                            Else
                                ' An odd running count marks an opening quote, which must come
                                ' after '(' or ChrW(44); a quote at position 0 has nothing before
                                ' it and is not tested.
                                If i - 1 >= 0 AndAlso formulaText(i - 1) <> "("c AndAlso formulaText(i - 1) <> ChrW(44) Then
                                    If Not errorList.Contains(bo.dvs, StringComparer.InvariantCultureIgnoreCase) Then
                                        errorList.Add(bo.dvs)
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch
            ' Any exception during the scan is reported as the same bo.dvs message as an odd quote
            ' count.
            If Not errorList.Contains(bo.dvs, StringComparer.InvariantCultureIgnoreCase) Then
                errorList.Add(bo.dvs)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' This method checks wheather main formula is valid or not
    ''' </summary>
    ''' <param name="formulaName">Formula Name</param>
    ''' <param name="parameters">Parameters of the formula</param>
    ''' <returns>The formula text if the formula name is not a known function, else an empty string</returns>
    ''' <remarks></remarks>
    Private Function CheckFormula(ByVal formulaName As String, ByVal parameters As String) As String
        ' Returns an empty string for a known name after adding any argument messages to
        ' errorList, and for an unknown name returns the call rebuilt as name + bo.bfl +
        ' parameters + bo.xz so IsMatchFormula can put it back.
        Dim formulaValue As String = String.Empty
        Dim quoteChar As Char() = New Char() {ChrW(34)}
        If formulaList.Contains(formulaName, StringComparer.InvariantCultureIgnoreCase) Then
            ' Only Nothing or an empty string fails here; whitespace-only parameters go on to the
            ' arity checks.
            If String.IsNullOrEmpty(parameters) Then
                If Not errorList.Contains(bo.dua + formulaName + bo.dub, StringComparer.InvariantCultureIgnoreCase) Then
                    errorList.Add(bo.dua + formulaName + bo.dub)
                End If
            Else
                ' The argument list is split on every ChrW(44) with no notion of quoting, and the
                ' part count is what each arity branch compares against.
                Dim paraList As String() = parameters.Split(ChrW(44))
                Dim dateValue As DateTime

                If oneParameterFormulaList.Contains(formulaName, StringComparer.InvariantCultureIgnoreCase) Then
                    If paraList.Count = 1 Then
                        ' Each argument is trimmed and then stripped of all leading and trailing
                        ' quotes, so ` "abc" ` and `""abc""` both become abc.
                        Dim firstPara As String = paraList(0).Trim.TrimStart(quoteChar).TrimEnd(quoteChar)

                        If String.IsNullOrEmpty(firstPara) Then
                            If Not errorList.Contains(bo.dua + formulaName + bo.dub, StringComparer.InvariantCultureIgnoreCase) Then
                                errorList.Add(bo.dua + formulaName + bo.dub)
                            End If
                        Else
                            ' An argument passes the value test if it contains bo.duc or bo.dud,
                            ' parses as a DateTime, or equals bo.due or bo.dtw; bo.dtw is what
                            ' IsMatchFormula puts in place of a nested known call that was already
                            ' checked.
                            If Not firstPara.Contains(bo.duc) AndAlso Not firstPara.Contains(bo.dud) _
                                AndAlso Not DateTime.TryParse(firstPara, dateValue) _
                                AndAlso (Not firstPara = bo.due) AndAlso (Not firstPara = bo.dtw) AndAlso
                                    Not errorList.Contains(bo.duf + firstPara + bo.dug + formulaName + bo.duh, StringComparer.InvariantCultureIgnoreCase) Then
                                errorList.Add(bo.duf + firstPara + bo.dug + formulaName + bo.duh)
                            End If
                        End If
                    Else
                        ' A wrong argument count gives bo.dui + name + bo.duh for every
                        ' fixed-arity name.
                        If Not errorList.Contains(bo.dui + formulaName + bo.duh, StringComparer.InvariantCultureIgnoreCase) Then
                            errorList.Add(bo.dui + formulaName + bo.duh)
                        End If
                    End If

                ElseIf twoParameterFormulaList.Contains(formulaName, StringComparer.InvariantCultureIgnoreCase) Then
                    If paraList.Count = 2 Then
                        ' When the untrimmed second argument equals bo.dtw, meaning a nested call
                        ' already checked, only the first argument is checked in the Else branch
                        ' below; surrounding spaces make it miss this test and take the full
                        ' check.
                        If Not bo.dtw = paraList(1) Then
                            Dim firstPara, secondPara As String
                            firstPara = paraList(0).Trim.TrimStart(quoteChar).TrimEnd(quoteChar)
                            secondPara = paraList(1).Trim.TrimStart(quoteChar).TrimEnd(quoteChar)
                            ' For these names the first argument only has to be non-empty and the
                            ' second must parse as an Integer.
                            If secondIntegerList.Contains(formulaName, StringComparer.InvariantCultureIgnoreCase) Then
                                If String.IsNullOrEmpty(firstPara) Then
                                    If Not errorList.Contains(bo.dua + formulaName + bo.dub, StringComparer.InvariantCultureIgnoreCase) Then
                                        errorList.Add(bo.dua + formulaName + bo.dub)
                                    End If
                                End If
                                Dim secondPart As Integer = 0
                                If Not Integer.TryParse(secondPara, secondPart) Then
                                    If Not errorList.Contains(bo.duj + formulaName + bo.duk, StringComparer.InvariantCultureIgnoreCase) Then
                                        errorList.Add(bo.duj + formulaName + bo.dul)
                                    End If
                                End If
                            Else
                                If String.IsNullOrEmpty(firstPara) Then
                                    If Not errorList.Contains(bo.dua + formulaName + bo.dub, StringComparer.InvariantCultureIgnoreCase) Then
                                        errorList.Add(bo.dua + formulaName + bo.dub)
                                    End If
                                Else
                                    ' bo.btn needs a first argument that passes the value test and
                                    ' a second argument equal to one of bo.dum, bo.dun or bo.duo,
                                    ' compared ignoring case under Option Compare Text.
                                    If formulaName = bo.btn Then
                                        If Not firstPara.Contains(bo.duc) AndAlso Not firstPara.Contains(bo.dud) _
                                            AndAlso Not DateTime.TryParse(firstPara, dateValue) _
                                            AndAlso (Not firstPara = bo.due) AndAlso (Not firstPara = bo.dtw) AndAlso
                                                Not errorList.Contains(bo.duf + firstPara + bo.dug + formulaName + bo.duh, StringComparer.InvariantCultureIgnoreCase) Then
                                            errorList.Add(bo.duf + firstPara + bo.dug + formulaName + bo.duh)
                                        End If
                                        If Not secondPara = bo.dum AndAlso Not secondPara = bo.dun AndAlso
                                            Not secondPara = bo.duo _
                                            AndAlso Not errorList.Contains(bo.duj + formulaName + bo.dup, StringComparer.InvariantCultureIgnoreCase) Then
                                            errorList.Add(bo.duj + formulaName + bo.duq)
                                        End If
                                    ElseIf formulaName = bo.btt Then

                                        If Not firstPara.Contains(bo.duc) AndAlso Not firstPara.Contains(bo.dud) _
                                            AndAlso Not DateTime.TryParse(firstPara, dateValue) _
                                            AndAlso (Not firstPara = bo.due) AndAlso (Not firstPara = bo.dtw) AndAlso
                                                Not errorList.Contains(bo.duf + firstPara + bo.dug + formulaName + bo.duh, StringComparer.InvariantCultureIgnoreCase) Then
                                            errorList.Add(bo.duf + firstPara + bo.dug + formulaName + bo.duh)
                                        End If
                                        If Not secondPara = bo.dur AndAlso Not secondPara = bo.dus AndAlso
                                            Not errorList.Contains(bo.duj + formulaName + bo.dut, StringComparer.InvariantCultureIgnoreCase) Then
                                            errorList.Add(bo.duj + formulaName + bo.duu)
                                        End If
                                    ElseIf formulaName = bo.btz Then
                                        If Not firstPara.Contains(bo.duc) AndAlso Not firstPara.Contains(bo.dud) _
                                            AndAlso Not DateTime.TryParse(firstPara, dateValue) _
                                            AndAlso (Not firstPara = bo.due) AndAlso (Not firstPara = bo.dtw) AndAlso
                                                Not errorList.Contains(bo.duf + firstPara + bo.dug + formulaName + bo.duh, StringComparer.InvariantCultureIgnoreCase) Then
                                            errorList.Add(bo.duf + firstPara + bo.dug + formulaName + bo.duh)
                                        End If
                                        ' String.Equals compares ordinally and is not affected by
                                        ' Option Compare Text, so this list of eleven allowed
                                        ' second arguments is matched with case taken into
                                        ' account.
                                        If Not String.Equals(secondPara, bo.duv) AndAlso Not String.Equals(secondPara, bo.duw) AndAlso
                                            Not String.Equals(secondPara, bo.dux) AndAlso
                                            Not String.Equals(secondPara, bo.byn) AndAlso Not String.Equals(secondPara, bo.duy) AndAlso
                                            Not String.Equals(secondPara, bo.duz) AndAlso Not String.Equals(secondPara, bo.dva) AndAlso
                                            Not String.Equals(secondPara, bo.dvb) AndAlso Not String.Equals(secondPara, bo.dvc) AndAlso
                                            Not String.Equals(secondPara, bo.dvd) AndAlso Not String.Equals(secondPara, bo.dve) _
                                            AndAlso Not errorList.Contains(bo.duj + formulaName + bo.dvf, StringComparer.InvariantCultureIgnoreCase) Then
                                            errorList.Add(bo.duj + formulaName + bo.dvg)
                                        End If

                                    ElseIf formulaName = bo.buf Then
                                        If Not firstPara.Contains(bo.duc) AndAlso Not firstPara.Contains(bo.dud) _
                                            AndAlso Not DateTime.TryParse(firstPara, dateValue) _
                                            AndAlso (Not firstPara = bo.due) AndAlso (Not firstPara = bo.dtw) AndAlso
                                                Not errorList.Contains(bo.duf + firstPara + bo.dug + formulaName + bo.duh, StringComparer.InvariantCultureIgnoreCase) Then
                                            errorList.Add(bo.duf + firstPara + bo.dug + formulaName + bo.duh)
                                        End If
                                        If Not secondPara.Contains(bo.duc) AndAlso Not secondPara.Contains(bo.dud) _
                                            AndAlso Not DateTime.TryParse(secondPara, dateValue) _
                                            AndAlso (Not secondPara = bo.due) AndAlso (Not secondPara = bo.dtw) AndAlso
                                                Not errorList.Contains(bo.duf + secondPara + bo.dug + formulaName + bo.duh, StringComparer.InvariantCultureIgnoreCase) Then
                                            errorList.Add(bo.duf + secondPara + bo.dug + formulaName + bo.duh)
                                        End If
                                    ElseIf formulaName = bo.buq Then
                                        ' The second argument is used as a regular expression;
                                        ' bo.dtx and bo.dty are turned back into bo.bfl and bo.xz,
                                        ' undoing the swap that IsMatchFormula makes in rebuilt
                                        ' unknown calls.
                                        Dim actualRegex As String = secondPara
                                        If actualRegex.Contains(bo.dtx) Then
                                            actualRegex = actualRegex.Replace(bo.dtx, bo.bfl)
                                        End If
                                        If actualRegex.Contains(bo.dty) Then
                                            actualRegex = actualRegex.Replace(bo.dty, bo.xz)
                                        End If
                                        If firstPara.Contains(bo.dtx) Then
                                            firstPara = firstPara.Replace(bo.dtx, bo.bfl)
                                        End If
                                        If firstPara.Contains(bo.dty) Then
                                            firstPara = firstPara.Replace(bo.dty, bo.xz)
                                        End If
                                        ' The pattern is judged only by whether the Regex
                                        ' constructor throws; the object is not used, and both
                                        ' arguments must be non-empty to get that far.
                                        If Not String.IsNullOrEmpty(firstPara) AndAlso
                                            Not String.IsNullOrEmpty(actualRegex) Then
                                            Try
                                                Dim regexExpression As New Regex(actualRegex, RegexOptions.IgnoreCase)
                                            Catch
                                                If Not errorList.Contains(bo.duj + formulaName + bo.dvh, StringComparer.InvariantCultureIgnoreCase) Then
                                                    errorList.Add(bo.duj + formulaName + bo.dvi)
                                                End If
                                            End Try
                                        Else
                                            If Not errorList.Contains(bo.dua + formulaName + bo.dub, StringComparer.InvariantCultureIgnoreCase) Then
                                                errorList.Add(bo.dua + formulaName + bo.dub)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Second argument is a checked nested call, so only the first is
                            ' tested: non-empty always, and the value test only for bo.btn,
                            ' bo.btz, bo.btt and bo.buf.
                            Dim firstPara As String
                            firstPara = paraList(0).Trim.TrimStart(quoteChar).TrimEnd(quoteChar)
                            If String.IsNullOrEmpty(firstPara) Then
                                If Not errorList.Contains(bo.dua + formulaName + bo.dub, StringComparer.InvariantCultureIgnoreCase) Then
                                    errorList.Add(bo.dua + formulaName + bo.dub)
                                End If
                            Else
                                If formulaName = bo.btn Or formulaName = bo.btz Or formulaName = bo.btt Or formulaName = bo.buf Then
                                    If Not firstPara.Contains(bo.duc) AndAlso Not firstPara.Contains(bo.dud) _
                                        AndAlso Not DateTime.TryParse(firstPara, dateValue) _
                                        AndAlso (Not firstPara = bo.due) AndAlso (Not firstPara = bo.dtw) AndAlso
                                            Not errorList.Contains(bo.duf + firstPara + bo.dug + formulaName + bo.duh, StringComparer.InvariantCultureIgnoreCase) Then

                                        errorList.Add(bo.duf + firstPara + bo.dug + formulaName + bo.duh)
                                    End If
                                End If
                            End If
                        End If
                    Else
                        If Not errorList.Contains(bo.dui + formulaName + bo.duh, StringComparer.InvariantCultureIgnoreCase) Then
                            errorList.Add(bo.dui + formulaName + bo.duh)
                        End If
                    End If
                ElseIf threeParameterFormulaList.Contains(formulaName, StringComparer.InvariantCultureIgnoreCase) Then
                    ' The first two arguments get the bracket swap undone before the empty tests;
                    ' the third must be non-empty and, unless it is bo.dtw, parse as an Integer.
                    If paraList.Count = 3 Then
                        Dim firstPara, secondPara, thirdPara As String
                        firstPara = paraList(0).Trim.TrimStart(quoteChar).TrimEnd(quoteChar)
                        secondPara = paraList(1).Trim.TrimStart(quoteChar).TrimEnd(quoteChar)
                        thirdPara = paraList(2).Trim.TrimStart(quoteChar).TrimEnd(quoteChar)

                        If firstPara.Contains(bo.dtx) Then
                            firstPara = firstPara.Replace(bo.dtx, bo.bfl)
                        End If
                        If firstPara.Contains(bo.dty) Then
                            firstPara = firstPara.Replace(bo.dty, bo.xz)
                        End If

                        If secondPara.Contains(bo.dtx) Then
                            secondPara = secondPara.Replace(bo.dtx, bo.bfl)
                        End If
                        If secondPara.Contains(bo.dty) Then
                            secondPara = secondPara.Replace(bo.dty, bo.xz)
                        End If

                        If String.IsNullOrEmpty(firstPara) Then
                            If Not errorList.Contains(bo.dua + formulaName + bo.dub, StringComparer.InvariantCultureIgnoreCase) Then
                                errorList.Add(bo.dua + formulaName + bo.dub)
                            End If
                        End If
                        If String.IsNullOrEmpty(secondPara) Then
                            If Not errorList.Contains(bo.duj + formulaName + bo.dvj, StringComparer.InvariantCultureIgnoreCase) Then
                                errorList.Add(bo.duj + formulaName + bo.dvk)
                            End If
                        End If
                        If String.IsNullOrEmpty(thirdPara) Then
                            If Not errorList.Contains(bo.dua + formulaName + bo.dub, StringComparer.InvariantCultureIgnoreCase) Then
                                errorList.Add(bo.dua + formulaName + bo.dub)
                            End If
                        Else
                            If Not thirdPara = bo.dtw Then
                                Dim thirdParaCount As Integer = 0
                                If Not Integer.TryParse(thirdPara, thirdParaCount) Then
                                    If Not errorList.Contains(bo.duj + formulaName + bo.duk, StringComparer.InvariantCultureIgnoreCase) Then
                                        errorList.Add(bo.duj + formulaName + bo.dul)
                                    End If
                                End If
                            End If
                        End If
                    Else
                        If Not errorList.Contains(bo.dui + formulaName + bo.duh, StringComparer.InvariantCultureIgnoreCase) Then
                            errorList.Add(bo.dui + formulaName + bo.duh)
                        End If
                    End If
                ElseIf fourParameterFormulaList.Contains(formulaName, StringComparer.InvariantCultureIgnoreCase) Then
                    If paraList.Count = 4 Then
                        Dim firstPara, secondPara, thirdPara, fourthPara As String
                        firstPara = paraList(0).Trim.TrimStart(quoteChar).TrimEnd(quoteChar)
                        ' The second argument is lower-cased before the quotes are trimmed, so the
                        ' Contains tests below see lower-case text while the other three arguments
                        ' keep their case.
                        secondPara = paraList(1).Trim.ToLower.TrimStart(quoteChar).TrimEnd(quoteChar)
                        thirdPara = paraList(2).Trim.TrimStart(quoteChar).TrimEnd(quoteChar)
                        fourthPara = paraList(3).Trim.TrimStart(quoteChar).TrimEnd(quoteChar)

                        If firstPara.Contains(bo.dtx) Then
                            firstPara = firstPara.Replace(bo.dtx, bo.bfl)
                        End If

                        If firstPara.Contains(bo.dty) Then
                            firstPara = firstPara.Replace(bo.dty, bo.xz)
                        End If

                        If secondPara.Contains(bo.dtx) Then
                            secondPara = secondPara.Replace(bo.dtx, bo.bfl)
                        End If

                        If secondPara.Contains(bo.dty) Then
                            secondPara = secondPara.Replace(bo.dty, bo.xz)
                        End If

                        If thirdPara.Contains(bo.dtx) Then
                            thirdPara = thirdPara.Replace(bo.dtx, bo.bfl)
                        End If

                        If thirdPara.Contains(bo.dty) Then
                            thirdPara = thirdPara.Replace(bo.dty, bo.xz)
                        End If

                        If fourthPara.Contains(bo.dtx) Then
                            fourthPara = fourthPara.Replace(bo.dtx, bo.bfl)
                        End If

                        If fourthPara.Contains(bo.dty) Then
                            fourthPara = fourthPara.Replace(bo.dty, bo.xz)
                        End If

                        If String.IsNullOrEmpty(firstPara) Then
                            If Not errorList.Contains(bo.dua + formulaName + bo.dub, StringComparer.InvariantCultureIgnoreCase) Then
                                errorList.Add(bo.dua + formulaName + bo.dub)
                            End If
                        End If

                        If String.IsNullOrEmpty(secondPara) Then
                            If Not errorList.Contains(bo.dua + formulaName + bo.dub, StringComparer.InvariantCultureIgnoreCase) Then
                                errorList.Add(bo.dua + formulaName + bo.dub)
                            End If
                        Else
                            ' The second argument passes if it contains bo.bfr, bo.bgc and at
                            ' least one of bo.dvl, bo.dvm, bo.dvn or bo.dvo; the message is added
                            ' only when all four nested tests fail.
                            If Not secondPara.Contains(bo.dvl) OrElse Not secondPara.Contains(bo.bfr) _
                                OrElse Not secondPara.Contains(bo.bgc) Then
                                If Not secondPara.Contains(bo.dvm) OrElse Not secondPara.Contains(bo.bfr) _
                                    OrElse Not secondPara.Contains(bo.bgc) Then
                                    If Not secondPara.Contains(bo.dvn) OrElse Not secondPara.Contains(bo.bfr) _
                                        OrElse Not secondPara.Contains(bo.bgc) Then
                                        If Not secondPara.Contains(bo.dvo) OrElse Not secondPara.Contains(bo.bfr) _
                                            OrElse Not secondPara.Contains(bo.bgc) Then
                                            If Not errorList.Contains(bo.duj + formulaName + bo.eal, StringComparer.InvariantCultureIgnoreCase) Then
                                                errorList.Add(bo.duj + formulaName + bo.dvp)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Else
                        If Not errorList.Contains(bo.dui + formulaName + bo.duh, StringComparer.InvariantCultureIgnoreCase) Then
                            errorList.Add(bo.dui + formulaName + bo.duh)
                        End If
                    End If
                ElseIf multiParameterFormulaList.Contains(formulaName, StringComparer.InvariantCultureIgnoreCase) Then
                    ' Every part of the split list must be non-empty after trimming, so "a,,b" or
                    ' a trailing separator adds bo.dui + name + bo.duh once.
                    Try
                        Dim paraListCount As Integer = 0
                        For Each item As String In paraList
                            Dim paraListItem As String = item.Trim.TrimStart(quoteChar).TrimEnd(quoteChar)
                            paraListCount = paraListCount + 1
                            If String.IsNullOrEmpty(paraListItem) Then
                                If Not errorList.Contains(bo.dui + formulaName + bo.duh, StringComparer.InvariantCultureIgnoreCase) Then
                                    errorList.Add(bo.dui + formulaName + bo.duh)
                                End If
                            End If
                        Next
                    Catch ex As Exception
                        If Not errorList.Contains(bo.duj + formulaName + bo.duh, StringComparer.InvariantCultureIgnoreCase) Then
                            errorList.Add(bo.duj + formulaName + bo.dvq)
                        End If
                    End Try
                Else
                    ' Names that are in formulaList but in none of the arity lists end here.
                    If Not errorList.Contains(bo.dvr, StringComparer.InvariantCultureIgnoreCase) Then
                        errorList.Add(bo.dvr)
                    End If
                End If
            End If
        Else
            ' Unknown names come back as text so the caller can reinsert the call; no message is
            ' added for them here.
            formulaValue = formulaName + bo.bfl + parameters + bo.xz
        End If
        Return formulaValue
    End Function

    ''' <summary>
    ''' This method printed the errors list
    ''' </summary>
    ''' <returns>The Error List Value</returns>
    ''' <remarks></remarks>
    Private Function PrintError() As String
        ' Joins the messages with bo.ajx, placing each later item in front, so errors A, B, C
        ' print as C, B, A; an empty list gives an empty string.
        Dim errorValues As String = String.Empty
        For Each item As String In errorList
            If String.IsNullOrEmpty(errorValues) Then
                errorValues = item
            Else
                errorValues = item + bo.ajx + errorValues
            End If
        Next
        Return errorValues
    End Function

    ''' <summary>
    ''' This method validates whether formula is valid or not
    ''' </summary>
    ''' <param name="formulaText">The formula to be validated</param>
    ''' <returns>True if the formula is valid, else false</returns>
    ''' <remarks></remarks>
    Private Function IsCorrectFormula(ByVal formulaText As String) As Boolean
        ' Case-insensitive membership in formulaList; CheckFormula() uses it for the letters found
        ' before each left bracket.
        If formulaList.Contains(formulaText, StringComparer.InvariantCultureIgnoreCase) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' This method validates wheather brackets in a formula is balanced or not
    ''' </summary>
    ''' <param name="formulaText">The formula to be validated</param>
    ''' <returns>True if the formula's brackets are balanced, else false</returns>
    ''' <remarks></remarks>
    Private Function IsBalancedBracketChecker(ByVal formulaText As String) As Boolean
        Dim isBalanced As Boolean = True
        Dim beforeOperatorValue As Integer = 0
        Dim afterOperatorValue As Integer = 0

        ' Counts left-bracket tokens whose Text equals bo.bfl and right-bracket tokens whose Text
        ' equals bo.xz, compared ordinally; tokens of those types with other text are not counted.
        Dim beforeOperatorCount As IEnumerable(Of TextToken) = From leftCharItem In tokenList
                                                               Where leftCharItem.Type = TextTokenType.LeftBracket AndAlso
                                                                        String.Equals(leftCharItem.Text, bo.bfl)
                                                               Let beforeOperatorItem = leftCharItem
                                                               Select beforeOperatorItem
        Dim afterOperatorCount As IEnumerable(Of TextToken) = From rightCharItem In tokenList
                                                              Where rightCharItem.Type = TextTokenType.RightBracket AndAlso
                                                                        String.Equals(rightCharItem.Text, bo.xz)
                                                              Let afterOperatorItem = rightCharItem
                                                              Select afterOperatorItem

        ' Count() runs the deferred queries here; only the two totals are compared, not the order,
        ' so equal counts pass even if a right bracket comes first.
        beforeOperatorValue = beforeOperatorCount.Count()
        afterOperatorValue = afterOperatorCount.Count()

        ' Unequal counts add bo.dtz and return False, which also stops CheckBracket from looking
        ' for empty brackets.
        If beforeOperatorValue <> afterOperatorValue Then
            If Not errorList.Contains(bo.dtz, StringComparer.InvariantCultureIgnoreCase) Then
                errorList.Add(bo.dtz)
            End If
            Return False
        End If

        Return isBalanced
    End Function

    ''' <summary>
    ''' This method validates wheather formula matches pattern
    ''' </summary>
    ''' <param name="formulaText">The formula to be validated</param>
    ''' <returns>True if the formula matches pattern, else false</returns>
    ''' <remarks></remarks>
    Private Function IsMatchFormula(ByVal formulaText As String) As Boolean
        Dim ismatch As Boolean = True
        ' Group 1 of each bo.dtv match is taken as the function name and group 2 as its argument
        ' text, both passed to CheckFormula.
        regexFunction = New Regex(bo.dtv, RegexOptions.IgnoreCase)
        ' Each pass takes the first match and replaces its text, and the loop keeps going until
        ' bo.dtv no longer matches the rewritten text.
        While regexFunction.IsMatch(formulaText)
            Dim getmatch As Match = regexFunction.Match(formulaText)
            Dim result As String = CheckFormula(getmatch.Groups(1).Value, getmatch.Groups(2).Value)
            If String.IsNullOrEmpty(result) Then
                ' String.Replace swaps every copy of the matched call for bo.dtw, so identical
                ' calls are checked once; if a known inner call N(x) is replaced first, the outer
                ' call then sees bo.dtw as an argument and its value tests accept it.
                formulaText = formulaText.Replace(getmatch.Value, bo.dtw)
                _ismatch = True
            Else
                ' The rebuilt text of an unknown call has its bo.bfl and bo.xz swapped for bo.dtx
                ' and bo.dty before it is put back; CheckFormula undoes this swap for the
                ' arguments it reads as text or patterns.
                If result.Contains(bo.bfl) Then
                    result = result.Replace(bo.bfl, bo.dtx)
                End If
                If result.Contains(bo.xz) Then
                    result = result.Replace(bo.xz, bo.dty)
                End If
                formulaText = formulaText.Replace(getmatch.Value, result)
                _ismatch = False
            End If
        End While
        ' Any message added by the CheckFormula calls in this loop makes the result False;
        ' FormClosing calls this only when errorList was empty.
        If errorList.Count > 0 Then
            Return False
        End If
        Return ismatch
    End Function

    ''' <summary>
    ''' This method validates wheather formula is correct formula or not
    ''' </summary>
    ''' <param name="formulaText">Formula to check</param>
    ''' <param name="formulaName">Formula Name</param>
    ''' <returns>True if formula is correct, else false</returns>
    ''' <remarks></remarks>
    Private Function IsCorrectFormula(ByVal formulaText As String, ByRef formulaName As String) As Boolean
        ' Tests prefixes in the order listed and returns the first hit through formulaName, so
        ' when one name starts another the one listed earlier wins; bo.bsy and bo.dwa are not
        ' among the fourteen names tested.
        If formulaText.StartsWith(bo.bvc, StringComparison.InvariantCultureIgnoreCase) Then
            formulaName = bo.bvc
            Return True
        ElseIf formulaText.StartsWith(bo.bso, StringComparison.InvariantCultureIgnoreCase) Then
            formulaName = bo.bso
            Return True
        ElseIf formulaText.StartsWith(bo.bst, StringComparison.InvariantCultureIgnoreCase) Then
            formulaName = bo.bst
            Return True
        ElseIf formulaText.StartsWith(bo.dtu, StringComparison.InvariantCultureIgnoreCase) Then
            formulaName = bo.dtu
            Return True
        ElseIf formulaText.StartsWith(bo.btd, StringComparison.InvariantCultureIgnoreCase) Then
            formulaName = bo.btd
            Return True
        ElseIf formulaText.StartsWith(bo.bti, StringComparison.InvariantCultureIgnoreCase) Then
            formulaName = bo.bti
            Return True
        ElseIf formulaText.StartsWith(bo.btn, StringComparison.InvariantCultureIgnoreCase) Then
            formulaName = bo.btn
            Return True
        ElseIf formulaText.StartsWith(bo.btt, StringComparison.InvariantCultureIgnoreCase) Then
            formulaName = bo.btt
            Return True
        ElseIf formulaText.StartsWith(bo.buf, StringComparison.InvariantCultureIgnoreCase) Then
            formulaName = bo.buf
            Return True
        ElseIf formulaText.StartsWith(bo.buj, StringComparison.InvariantCultureIgnoreCase) Then
            formulaName = bo.buj
            Return True
        ElseIf formulaText.StartsWith(bo.buq, StringComparison.InvariantCultureIgnoreCase) Then
            formulaName = bo.buq
            Return True
        ElseIf formulaText.StartsWith(bo.buw, StringComparison.InvariantCultureIgnoreCase) Then
            formulaName = bo.buw
            Return True
        ElseIf formulaText.StartsWith(bo.bvh, StringComparison.InvariantCultureIgnoreCase) Then
            formulaName = bo.bvh
            Return True
        ElseIf formulaText.StartsWith(bo.btz, StringComparison.InvariantCultureIgnoreCase) Then
            formulaName = bo.btz
            Return True
        End If
        ' No listed prefix matched, and formulaName is left as the caller passed it.
        Return False
    End Function

#End Region

End Class
End Namespace
