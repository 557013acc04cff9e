' Modal form that asks whether to copy settings, move them or leave them alone. Each button stores
' the choice, sets the form's DialogResult and closes the form. Callers read
' SettingsCopierConfirmationDialogResult once the dialog returns.
Namespace Pelvera.Dockit.UIManagement.Dialogs
Public Class SettingsCopierConfirmationDialog

    ''' <summary>
    ''' Starts as LeaveAsIs, so closing the form without pressing any button reports no change.
    ''' </summary>
    Private _settingsCopierConfirmationDialogResult As SettingsCopierConfirmationType = SettingsCopierConfirmationType.LeaveAsIs

    Private Sub CopyButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopyButton.Click

        _settingsCopierConfirmationDialogResult = SettingsCopierConfirmationType.CopySettings
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub MoveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoveButton.Click

        _settingsCopierConfirmationDialogResult = SettingsCopierConfirmationType.MoveSettings
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseButton.Click

        _settingsCopierConfirmationDialogResult = SettingsCopierConfirmationType.LeaveAsIs
        ' Cancel here, unlike OK from copy and move, lets callers branch on DialogResult alone.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

    Public ReadOnly Property SettingsCopierConfirmationDialogResult As SettingsCopierConfirmationType
        Get
            Return _settingsCopierConfirmationDialogResult
        End Get
    End Property

    Public Sub New()

        Me.InitializeComponent()

        ' The system question icon is scaled to 16x16 and turned into a bitmap; the temporary Icon
        ' is disposed once the bitmap exists.
        Using questionIcon As New Icon(SystemIcons.Question, 16, 16)
            QueryTypePictureBox.Image = questionIcon.ToBitmap()
        End Using

    End Sub

End Class
End Namespace
