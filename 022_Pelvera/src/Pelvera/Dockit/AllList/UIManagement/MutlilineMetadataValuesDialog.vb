' Edits a block of text in a multiline box: the constructor loads the incoming values, OK stores
' the edited text and closes, and Cancel only closes, so callers read SelectedValues afterwards
' and get Nothing when the dialog was cancelled.
Imports System.Windows.Forms
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.Dockit.AllList.UIManagement
Friend Class MutlilineMetadataValuesDialog
    Private _selectedValues As String
    Private WithEvents processStatusUpdater As ProcessStatusUpdater = New _
                        ProcessStatusUpdater(winApplication.Mode, ProcessStartThreadUsage.IfApplicationIsClosed)

    Public Sub New(ByVal field As ISharePointField, ByVal fieldValues As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        MultiMetadataTextBox.Text = fieldValues

    End Sub
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelMetadataButton.Click
        Me.Close()

    End Sub
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' Captured only here, before Close, so SelectedValues reflects an OK press alone.
        _selectedValues = MultiMetadataTextBox.Text
        Me.Close()

    End Sub
    Public ReadOnly Property SelectedValues() As String
        Get
            Return _selectedValues
        End Get
    End Property

End Class
End Namespace
