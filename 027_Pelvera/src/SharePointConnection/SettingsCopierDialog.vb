' Asks the user whether to copy settings, move them or leave them as they are. Each button records
' the choice, sets the dialog result and closes the form. The caller reads the choice from
' SettingsCopierConfirmationDialogResult after the dialog closes.
Namespace SharePointConnection
Partial Public Class SettingsCopierDialog

    ''' <summary>
    ''' Starts as LeaveAsIs, so a form closed without any of the three buttons reports that nothing
    ''' should change.
    ''' </summary>
    Private confirmationType As Pelvera.DocKIT.UIManagement.Dialogs.SettingsCopierConfirmationType = Pelvera.DocKIT.UIManagement.Dialogs.SettingsCopierConfirmationType.LeaveAsIs

    Private Sub CopyButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopyButton.Click
        confirmationType = Pelvera.DocKIT.UIManagement.Dialogs.SettingsCopierConfirmationType.CopySettings
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub MoveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoveButton.Click
        confirmationType = Pelvera.DocKIT.UIManagement.Dialogs.SettingsCopierConfirmationType.MoveSettings
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseButton.Click
        ' Returns Cancel rather than OK, so a caller that checks only DialogResult also treats
        ' this as no action.
        confirmationType = Pelvera.DocKIT.UIManagement.Dialogs.SettingsCopierConfirmationType.LeaveAsIs
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public ReadOnly Property SettingsCopierConfirmationDialogResult() As Pelvera.DocKIT.UIManagement.Dialogs.SettingsCopierConfirmationType
        Get
            Return confirmationType
        End Get
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Using questionIcon As New System.Drawing.Icon(System.Drawing.SystemIcons.Question, 16, 16)
            ' ToBitmap builds a separate bitmap, so the image stays usable after the Using block
            ' disposes the 16x16 icon.
            Me.QueryTypePictureBox.Image = questionIcon.ToBitmap
        End Using
    End Sub
End Class
End Namespace
