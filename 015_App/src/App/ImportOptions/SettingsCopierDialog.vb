' Asks whether settings should be copied, moved or left as they are, and keeps the choice for the
' caller to read after the dialog closes. Each button stores its choice in one field before
' closing, and the read-only property exposes that field.
Namespace App.ImportOptions
Public Class SettingsCopierDialog

    ''' <summary>
    ''' Starts as LeaveAsIs, so closing the window by any means other than the three buttons reports
    ''' that no change was chosen.
    ''' </summary>
    Private m_settingsCopierConfirmationDialogType As Pelvera.SPListX.UIManagement.SettingsCopierConfirmationType = Pelvera.SPListX.UIManagement.SettingsCopierConfirmationType.LeaveAsIs

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Using questionIcon As New Icon(System.Drawing.SystemIcons.Question, 16, 16)
            Me.QueryTypePictureBox.Image = questionIcon.ToBitmap()
        End Using

    End Sub

    Private Sub CopyButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyButton.Click

        ' Copy and Move both return OK, so callers can tell them apart only through
        ' SettingsCopierConfirmationDialogResult.
        Me.m_settingsCopierConfirmationDialogType = Pelvera.SPListX.UIManagement.SettingsCopierConfirmationType.CopySettings

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub MoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveButton.Click

        Me.m_settingsCopierConfirmationDialogType = Pelvera.SPListX.UIManagement.SettingsCopierConfirmationType.MoveSettings

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click

        Me.m_settingsCopierConfirmationDialogType = Pelvera.SPListX.UIManagement.SettingsCopierConfirmationType.LeaveAsIs

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Public ReadOnly Property SettingsCopierConfirmationDialogResult() As Pelvera.SPListX.UIManagement.SettingsCopierConfirmationType
        Get
            Return Me.m_settingsCopierConfirmationDialogType
        End Get
    End Property

End Class
End Namespace
