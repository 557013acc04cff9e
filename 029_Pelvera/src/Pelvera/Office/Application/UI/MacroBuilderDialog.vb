' A modal dialog lets the user build a text value by inserting macro names into a result text box.
' The macro names come from a dictionary shown as a two-column list. The constructors fill the
' list from the dictionary's keys and values, and they enable the Insert button only when entries
' exist. The result text can be preset through a constructor, the Result property or the
' ShowDialog overload. Pressing Insert or activating a list item wraps the focused item's key in
' the delimiters chosen by MacroBraceStyle and places it at the text box's selection. The OK
' button closes with DialogResult.OK only after the empty-value check passes, unless empty results
' were allowed.
Imports Pelvera.Office.Application.Logging

Namespace Pelvera.Office.Application.UI
Public NotInheritable Class MacroBuilderDialog
    
    ''' <summary>
    ''' Delimiter style used for each insertion; with this default, a focused key Date is inserted
    ''' as $(Date)$.
    ''' </summary>
    Dim mMacroBraceStyle As MacroFieldParenthesis = MacroFieldParenthesis.DollarAndParenthesis
    Dim EmptyValidationMessage As String = "Value cannot be empty"
    ''' <summary>
    ''' Set through CanResultBeEmpty; while it is False, the OK button runs ValidateResult and
    ''' rejects blank text.
    ''' </summary>
    Dim DoesEmptyRequired As Boolean = False
    

    Public Sub New()

        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Chains to the parameterless constructor first so the designer controls exist before the list
    ''' is filled and the Insert button's state is set from the item count.
    ''' </summary>
    Public Sub New(ByVal macrotionary As Dictionary(Of String, String))
        Me.New()
        InitializeMacrotionaryView(macrotionary)
        ToggleButtons()
    End Sub

    Public Sub New( _
            ByVal BannerText As String, _
            ByVal Result As String, _
            ByVal macrotionary As Dictionary(Of String, String))

        Me.New(macrotionary)

        Me.BannerLabel.Text = BannerText
        Me.ResultTextBox.Text = Result
    End Sub


    Public WriteOnly Property BannerName() As String
        Set(ByVal value As String)

            Me.BannerLabel.Text = value

        End Set
    End Property


    Public WriteOnly Property ResultName() As String
        Set(ByVal value As String)

            Me.ResultLabel.Text = value

        End Set
    End Property

    Public Property Result() As String
        Get
            Return Me.ResultTextBox.Text

        End Get
        Set(ByVal value As String)
            Me.ResultTextBox.Text = value

        End Set
    End Property


    Public WriteOnly Property CanResultBeEmpty() As Boolean
        Set(ByVal value As Boolean)

            Me.DoesEmptyRequired = value

        End Set
    End Property

    Public Property ResultEmptyValidateMessage() As String
        Get
            Return EmptyValidationMessage
        End Get
        Set(ByVal value As String)

            ' Null or whitespace-only messages are ignored, so the stored warning text is never
            ' replaced by a blank one.
            If value IsNot Nothing AndAlso _
                    value.Trim() <> String.Empty Then

                EmptyValidationMessage = value
            End If

        End Set
    End Property

    Public Property MacroBraceStyle() As MacroFieldParenthesis
        Get
            Return mMacroBraceStyle
        End Get
        Set(ByVal value As MacroFieldParenthesis)
            mMacroBraceStyle = value
        End Set
    End Property


    Public Sub SetMacroHeaderTitle( _
            ByVal MacroTitle As String, _
            ByVal ValueTitle As String)

        ' Clearing first means repeated calls replace the two headers instead of appending more
        ' columns; the first column shows each key and the second its value.
        Me.MacrotionaryView.Columns.Clear()
        Me.MacrotionaryView.Columns.Add(MacroTitle, 190)
        Me.MacrotionaryView.Columns.Add(ValueTitle, 190)

    End Sub


    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)

        Try

            ' Selecting and focusing the first item lets Insert work at once, because insertion
            ' reads FocusedItem; base OnShown runs in Finally so the Shown event is still raised
            ' if this fails.
            If Me.MacrotionaryView.Items.Count > 0 Then
                Me.MacrotionaryView.Items(0).Selected = True
                Me.MacrotionaryView.Items(0).Focused = True
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MacroBuilderDialog", "OnShown", ex.Message)
        Finally
            MyBase.OnShown(e)
        End Try
    End Sub

    Public Overloads Function ShowDialog(ByVal result As String, ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult
        ' The text is set before the modal call so the dialog opens showing the given value.
        Me.ResultTextBox.Text = result
        Return ShowDialog(owner)
    End Function

#Region "Private Methods"

    Private Sub minsertButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertButton.Click

        InsertMacroToResultString(mMacroBraceStyle)
    End Sub

    Private Sub msinsertMacronameListView_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MacrotionaryView.ItemActivate

        InsertMacroToResultString(mMacroBraceStyle)
    End Sub
    Private Sub midOKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

        ' OrElse skips validation entirely when empty results are allowed; otherwise a failed
        ' check leaves DialogResult unset and the dialog stays open.
        If Me.DoesEmptyRequired OrElse _
                ValidateResult() Then
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

#Region "Initialization"
    Private Sub InitializeMacrotionaryView(ByVal macrotionary As Dictionary(Of String, String))

        Try
            For Each macro As KeyValuePair(Of String, String) In macrotionary
                ' Each entry has its own handler, so one failing entry is logged and the rest are
                ' still added; the outer handler logs failures of the enumeration itself. The key
                ' becomes the item text with image index 0, and the value becomes its subitem.
                Try

                    Dim macroitemnode As ListViewItem = _
                        New ListViewItem(macro.Key, 0)

                    macroitemnode.SubItems.Add(macro.Value)

                    Me.MacrotionaryView.Items.AddRange(New ListViewItem() {macroitemnode})
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("MacroBuilderDialog", "InitializeMacrotionaryView", "Enumerating macrotionary", ex.Message)
                End Try
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MacroBuilderDialog", "InitializeMacrotionaryView", ex.Message)
        End Try

    End Sub

    Private Sub ToggleButtons()
        Me.InsertButton.Enabled = Me.MacrotionaryView.Items.Count > 0
    End Sub

#End Region

    Private Function ValidateResult() As Boolean

        ' Trim makes whitespace-only text count as empty; the warning uses the log writer's
        ' ProductName as its caption.
        If String.IsNullOrEmpty(Me.ResultTextBox.Text.Trim()) Then
            MessageBox.Show( _
                Me.EmptyValidationMessage, _
                ErrorLog.ActiveErrorLogWriter.ProductName, _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Return False
        End If
        Return True
    End Function

    Private Sub InsertMacroToResultString(ByVal bracestyle As MacroFieldParenthesis)
        Try
            ' With no focused item nothing is inserted, for every brace style.
            If Me.MacrotionaryView.FocusedItem Is Nothing Then Exit Sub

            Select Case bracestyle
                Case MacroFieldParenthesis.DollarAndParenthesis
                    ' Assigning SelectedText replaces the current selection, or inserts at the
                    ' caret when nothing is selected, so a macro can go into the middle of
                    ' existing text.
                    Me.ResultTextBox.SelectedText = "$(" + Me.MacrotionaryView.FocusedItem.Text + ")$"

                Case MacroFieldParenthesis.AngleParenthesis
                    Me.ResultTextBox.SelectedText = "<" + Me.MacrotionaryView.FocusedItem.Text + ">"

                Case MacroFieldParenthesis.SquareBrackets
                    Me.ResultTextBox.SelectedText = "[" + Me.MacrotionaryView.FocusedItem.Text + "]"

                Case MacroFieldParenthesis.FlowerBraces
                    Me.ResultTextBox.SelectedText = "{" + Me.MacrotionaryView.FocusedItem.Text + "}"

            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MacroBuilderDialog", "InsertMacroToResultString", ex.Message)
        End Try

    End Sub
#End Region

End Class
End Namespace
