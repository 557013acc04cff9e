' Shows a modal choice between copying settings, moving them or leaving them as they are. Each
' button stores its choice in a field, sets DialogResult and closes the form. The caller reads
' DialogResult and then ConfirmationType to learn what was picked.
Imports Pelvera.XPlica.UIManagement.Dialogs

Namespace MetadataViewer

    Public Class CopyConfirmationDialog

        ''' <summary>
        ''' Starts as LeaveAsIs, so a dialog closed any way other than by one of its buttons still
        ''' reports no change.
        ''' </summary>
        Private _copierDialogType As SettingsCopierConfirmationType = SettingsCopierConfirmationType.LeaveAsIs

        Public ReadOnly Property ConfirmationType() As SettingsCopierConfirmationType
            Get
                Return _copierDialogType
            End Get
        End Property

        Public Sub New()
            InitializeComponent()

            ' Convert the Question Mark icon to bitmap and assign its value to the 
            ' Property that you wish to set.
            Using questionIcon As New Icon(SystemIcons.Question, 16, 16)
                QueryTypePictureBox.Image = questionIcon.ToBitmap
            End Using
        End Sub

        Private Sub CopyButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyButton.Click
            _copierDialogType = SettingsCopierConfirmationType.CopySettings
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

        Private Sub MoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveButton.Click
            _copierDialogType = SettingsCopierConfirmationType.MoveSettings
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

        Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
            _copierDialogType = SettingsCopierConfirmationType.LeaveAsIs
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End Sub
    End Class
End Namespace
