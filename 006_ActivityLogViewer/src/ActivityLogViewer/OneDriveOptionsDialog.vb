' Shows a choice between two OneDrive import options and keeps the picked option as a string from
' Resources2, which callers read through SelectedOption. Clicking either button records its
' option, and clicking the subtitle label picks the default option and confirms with OK. Escape
' closes the form, and hovering a button shows a hand cursor.
Imports System.Windows.Forms
Imports Tasks

Namespace ActivityLogViewer
Public Class OneDriveOptionsDialog

    ''' <summary>
    ''' Starts equal to the explorer button's value, so that option is returned if no button is
    ''' clicked.
    ''' </summary>
    Private _chosenImportOption As String = Resources2.acb()

    Public ReadOnly Property SelectedOption() As String
        Get
            Return _chosenImportOption
        End Get
    End Property

    Public ReadOnly Property HelpText() As String
        Get
            Return ""
        End Get
    End Property

    Private _radioButton As RadioButton = Nothing

    Sub New()
        ' Lets the form's KeyDown handler see Escape even when a child control has focus.
        Me.KeyPreview = True

        'This method is 'required for Windows Forms designer.
        InitializeComponent()

    End Sub

    Private isEscPressed As Boolean = False

    Private Sub OnOneDriveExplorerButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OneDriveExplorerButton.Click
        _chosenImportOption = Resources2.acb()
    End Sub

    Private Sub OnOneDriveBatchButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OneDriveBatchButton.Click
        _chosenImportOption = Resources2.acc()
    End Sub

    Private Sub OnLabelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubtitleLabel.Click
        _chosenImportOption = Resources2.acb()
        ' On a modal form, setting DialogResult closes it and returns OK from ShowDialog.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub OnMouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OneDriveExplorerButton.MouseEnter, OneDriveBatchButton.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnMouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OneDriveExplorerButton.MouseLeave, OneDriveBatchButton.MouseLeave
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub OneDriveOptionsDialog_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Closing does not reset the choice, so SelectedOption keeps the last option picked.
            Close()
        End If
    End Sub

End Class
End Namespace
