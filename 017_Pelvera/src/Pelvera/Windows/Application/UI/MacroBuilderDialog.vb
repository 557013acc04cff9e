Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Windows.Application.UI
Partial Public NotInheritable Class MacroBuilderDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fields use the dollar-and-parenthesis style unless MacroBraceStyle is set.
    ''' </summary>
    Dim _macroBraceStyle As MacroFieldParenthesis = MacroFieldParenthesis.DollarAndParenthesis
    Dim _resultEmptyValidateMessage As String = My.Resources.resEnterValue
    ''' <summary>
    ''' Empty results are rejected unless CanResultBeEmpty is set.
    ''' </summary>
    Dim _canResultBeEmpty As Boolean = False
    Dim _IsFile As Boolean
    Dim m_resourceManger As Resources.ResourceManager = Nothing
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()
    End Sub
    ''' <summary>
    ''' The Insert state depends on the rows loaded here.
    ''' </summary>
    Public Sub New(ByVal macrotionary As Dictionary(Of String, String))
        Me.New()
        Me.InitializeMacrotionaryView(macrotionary)
        Me.InvalidateInsertButton()
    End Sub
    Public Sub New(ByVal BannerText As String, ByVal Result As String, ByVal macrotionary As Dictionary(Of String, String))

        Me.New(macrotionary)
        BannerLabel.Text = BannerText
        ResultTextBox.Text = Result

    End Sub
    Public WriteOnly Property BannerName() As String

        Set(ByVal value As String)

            BannerLabel.Text = value

        End Set

    End Property
    Public Property IsFile() As Boolean
        Get
            Return _IsFile
        End Get
        Set(ByVal value As Boolean)
            _IsFile = value
        End Set
    End Property
    Public WriteOnly Property ResultName() As String

        Set(ByVal value As String)

            ResultLabel.Text = value

        End Set

    End Property
    Public WriteOnly Property Note() As String

        Set(ByVal value As String)

            lblNote.Text = value

        End Set

    End Property
    Public Property Result() As String


        Get

            Return ResultTextBox.Text

        End Get
        Set(ByVal value As String)

            ResultTextBox.Text = value

        End Set

    End Property


    Public WriteOnly Property CanResultBeEmpty() As Boolean

        Set(ByVal value As Boolean)

            _canResultBeEmpty = value

        End Set

    End Property
    Public Property ResultEmptyValidateMessage() As String

        Get

            Return _resultEmptyValidateMessage

        End Get
        Set(ByVal value As String)

            ' Nothing or a blank message keeps the previous one, so the prompt is never shown
            ' empty.
            If Not value Is Nothing AndAlso value.Trim() <> String.Empty Then _resultEmptyValidateMessage = value

        End Set

    End Property
    Public Property MacroBraceStyle() As MacroFieldParenthesis

        Get

            Return _macroBraceStyle
        End Get
        Set(ByVal value As MacroFieldParenthesis)

            _macroBraceStyle = value

        End Set
    End Property
    Public Sub SetMacroHeaderTitle(ByVal MacroTitle As String, ByVal ValueTitle As String)

        MacrotionaryView.Columns.Clear()
        ' This replaces the designer columns and their localized captions, with both widths fixed
        ' at 190.
        MacrotionaryView.Columns.Add(MacroTitle, 190)
        MacrotionaryView.Columns.Add(ValueTitle, 190)

    End Sub
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        Try
            ' With an empty dictionary, Items(0) would throw, so selection is only set when rows
            ' exist.
            If Me.MacrotionaryView.Items.Count > 0 Then

                Me.MacrotionaryView.Items(0).Selected = True
                Me.MacrotionaryView.Items(0).Focused = True

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.MacroBuilderDialog, _
                                                 My.Resources.resErrorOccured, ex.Message)

        Finally
            ' This is in Finally so the Shown event still fires if setting the selection fails.
            MyBase.OnShown(e)
        End Try
    End Sub

    Public Overloads Function ShowDialog(ByVal result As String, _
                                         ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult

        ' This is set just before showing, so it overrides any Result given to the constructor.
        Me.ResultTextBox.Text = result
        Return MyBase.ShowDialog(owner)
    End Function


    Private Sub InsertButton_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) _
                           Handles InsertButton.Click

        Me.InsertMacroToResultString(Me._macroBraceStyle)

    End Sub
    Private Sub MacrotionaryView_ItemActivate(ByVal sender As System.Object, _
                                              ByVal e As System.EventArgs) _
                                      Handles MacrotionaryView.ItemActivate

        Me.InsertMacroToResultString(Me._macroBraceStyle)

    End Sub
    Private Sub OKButton_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                       Handles OKButton.Click

        ' OKButton has no DialogResult of its own, so only this line closes the dialog with OK,
        ' also when Enter is pressed through AcceptButton. If empty results are allowed, the check
        ' is skipped entirely and whitespace-only text is accepted.
        If Me._canResultBeEmpty OrElse Me.ValidateOKButton() Then _
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub


    Private Sub InitializeMacrotionaryView(ByVal macrotionary As Dictionary(Of String, String))
        Try
            ' If the dictionary is Nothing, the outer Catch logs it and the view stays empty,
            ' which leaves Insert disabled.
            For Each macroinfo As KeyValuePair(Of String, String) In macrotionary
                ' A failing entry is logged and skipped, and the remaining entries still load.
                Try
                    ' The view sorts ascending, so rows appear in key order whatever the
                    ' dictionary's order.
                    Dim listItem As New System.Windows.Forms.ListViewItem(macroinfo.Key, 0)
                    listItem.SubItems.Add(macroinfo.Value)
                    Me.MacrotionaryView.Items.AddRange(New System.Windows.Forms.ListViewItem() {listItem})
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.MacroBuilderDialog, My.Resources.resDetailedLog, _
                                                             My.Resources.resErrorOccured, _
                                                             ex.Message)
                End Try

            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.MacroBuilderDialog, _
                                                     My.Resources.resDetailedLog, ex.Message)
        End Try

    End Sub

    Private Sub InvalidateInsertButton()

        ' This is evaluated once after loading, so rows added later do not enable the button.
        Me.InsertButton.Enabled = Me.MacrotionaryView.Items.Count > 0

    End Sub

    Private Function ValidateOKButton() As Boolean

        ' Trim makes whitespace-only text count as empty.
        If String.IsNullOrEmpty(Me.ResultTextBox.Text.Trim()) Then

            System.Windows.Forms.MessageBox.Show(Me._resultEmptyValidateMessage, ErrorLog.ActiveErrorLogWriter.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Return False

        End If

        Return True

    End Function
    Private Sub InsertMacroToResultString(ByVal Parenthesis As MacroFieldParenthesis)

        Try

            ' FocusedItem is used rather than the selection, so if no row has focus the click does
            ' nothing. OnShown focuses the first row so Insert works at once.
            If Me.MacrotionaryView.FocusedItem IsNot Nothing Then

                Select Case Parenthesis

                    Case MacroFieldParenthesis.DollarAndParenthesis

                        ' SelectedText replaces the current selection, or inserts at the caret
                        ' when nothing is selected, so the field lands where the user is editing
                        ' rather than at the end.
                        Me.ResultTextBox.SelectedText = My.Resources.resDollarBrace & Me.MacrotionaryView.FocusedItem.Text & My.Resources.resCloseBrace

                    Case MacroFieldParenthesis.AngleParenthesis

                        Me.ResultTextBox.SelectedText = My.Resources.resOpenAngleBrace & Me.MacrotionaryView.FocusedItem.Text & My.Resources.resCloseAngleBrace

                        ' In angle style, every double quote in the whole result is swapped for
                        ' the single-quote resource after each insert, not just in the new field.
                        If ResultTextBox.Text.Contains(My.Resources.resDoubleQuote) Then

                            Dim value As String = ResultTextBox.Text.Replace(My.Resources.resDoubleQuote, My.Resources.resSingleQuote)
                            ResultTextBox.Text = value

                        End If

                    Case MacroFieldParenthesis.SquareBrackets

                        Me.ResultTextBox.SelectedText = My.Resources.resOpenSqareBrace & Me.MacrotionaryView.FocusedItem.Text & My.Resources.resCloseSqareBrace

                    Case MacroFieldParenthesis.FlowerBraces

                        Me.ResultTextBox.SelectedText = My.Resources.resOpenFlowerBrace & Me.MacrotionaryView.FocusedItem.Text & My.Resources.resCloseFlowerBrace

                End Select

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.MacroBuilderDialog, _
                                                 My.Resources.resDetailedLog, ex.Message)
        End Try

    End Sub

    Private Sub UpdateUIControls()
        Try

            If m_resourceManger IsNot Nothing Then

                ' Captions are looked up by form name plus resSeperator plus control name, so
                ' renaming a control changes its key.
                Me.Text = m_resourceManger.GetString(Me.Name & My.Resources.resFormTemplate)
                Me.BannerLabel.Text = m_resourceManger.GetString(Me.Name & My.Resources.resSeperator & Me.BannerLabel.Name)
                Me.InsertButton.Text = m_resourceManger.GetString(Me.Name & My.Resources.resSeperator & Me.InsertButton.Name)
                Me.ResultLabel.Text = m_resourceManger.GetString(Me.Name & My.Resources.resSeperator & Me.ResultLabel.Name)
                Me.OKButton.Text = m_resourceManger.GetString(Me.Name & My.Resources.resSeperator & Me.OKButton.Name)
                Me.ActionCancelButton.Text = m_resourceManger.GetString(Me.Name & My.Resources.resSeperator & Me.ActionCancelButton.Name)
                Me.Macro.Text = m_resourceManger.GetString(My.Resources.resHeaderMacro)
                Me.Value.Text = m_resourceManger.GetString(My.Resources.resHeaderValue)

            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub OnLanguageChange(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.TextChanged, _
                                                                                        MyBase.VisibleChanged, _
                                                                                        MyBase.Click, _
                                                                                        MyBase.EnabledChanged
    End Sub
    Private Sub MacroBuilderDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Code 1041 selects resHebrewFilePath; any other code uses resEnglishFilePath. Both are
        ' read from the executing assembly.
        If ErrorLog.ActiveErrorLogWriter.ProductLanguageCode = 1041 Then
            m_resourceManger = New System.Resources.ResourceManager(My.Resources.resHebrewFilePath, System.Reflection.Assembly.GetExecutingAssembly())
        Else
            m_resourceManger = New System.Resources.ResourceManager(My.Resources.resEnglishFilePath, System.Reflection.Assembly.GetExecutingAssembly())
        End If


    End Sub
End Class
End Namespace
