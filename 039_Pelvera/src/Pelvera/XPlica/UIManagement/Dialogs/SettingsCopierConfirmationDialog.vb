' A three-button confirmation form. Each button records its choice in a field, sets the form's
' DialogResult and closes the form. The caller reads SettingsCopierConfirmationDialogResult once
' the form has closed.
Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class SettingsCopierConfirmationDialog

    Public Sub New()
        InitializeComponent()
        ' Asking for 16 by 16 picks that size from the system question icon; ToBitmap makes a new
        ' bitmap, so the Icon can be disposed.
        Using questionIcon As New System.Drawing.Icon(System.Drawing.SystemIcons.Question, 16, 16)
            Me.QueryTypePictureBox.Image = questionIcon.ToBitmap()
        End Using
    End Sub

    ''' <summary>
    ''' Stays LeaveAsIs if the form closes without any button being clicked.
    ''' </summary>
    Dim _settingsCopierConfirmationDialogResult As SettingsCopierConfirmationType = SettingsCopierConfirmationType.LeaveAsIs
    Private Sub CopyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyButton.Click
        _settingsCopierConfirmationDialogResult = SettingsCopierConfirmationType.CopySettings
        ' Copy and Move both give OK, so a caller must read the property to tell them apart.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub MoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveButton.Click
        _settingsCopierConfirmationDialogResult = SettingsCopierConfirmationType.MoveSettings
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        _settingsCopierConfirmationDialogResult = SettingsCopierConfirmationType.LeaveAsIs
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public ReadOnly Property SettingsCopierConfirmationDialogResult() As SettingsCopierConfirmationType
        Get
            Return _settingsCopierConfirmationDialogResult
        End Get
    End Property
End Class
End Namespace
