' Shows the supplied string in a multi-line text box for editing and hands the edited text back
' through SelectedValues only when OK is clicked.
Imports Pelvera.Windows.Application.UI

Namespace BdcRecordLookup
Friend Class MultiLineInputForm

    Private WithEvents processStatusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.MainThread)

    Public Sub New(ByVal libraryService As FieldMapping, ByVal values As String)

        InitializeComponent()

        Me.MultiMetadataTextBox.Text = values

    End Sub

    Private Sub MetadataCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelMetadataButton.Click

        Me.Close()

    End Sub


    Private Sub MetadataOKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

        ' This is the only place the value is captured, so after Cancel or closing the window
        ' SelectedValues stays Nothing, which lets the caller tell confirmation from dismissal.
        m_SelectedValues = MultiMetadataTextBox.Text

        Me.Close()

    End Sub

    Private m_SelectedValues As String

    Public ReadOnly Property SelectedValues() As String
        Get
            Return m_SelectedValues
        End Get
    End Property

End Class
End Namespace
