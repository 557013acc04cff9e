' Lets the user choose one of three export modes with radio buttons or by clicking their
' description labels, and exposes the choice as a string through SelectedMode. The mode text comes
' from the Tag of the button that raised CheckedChanged.
Imports App
Namespace Global.ExportTaskDialogs
Public Class ExportOptionsForm

    ''' <summary>
    ''' Holds the mode until a tagged button's CheckedChanged sets it.
    ''' </summary>
    Private mSelectedMode As String = a.v.aag()

    Public ReadOnly Property SelectedMode() As String
        Get
            Return mSelectedMode
        End Get
    End Property

    Private Sub TaskOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BatchExportRadioButton.CheckedChanged, SearchExportRadioButton.CheckedChanged, ExportFilesAndMetadataRadioButton.CheckedChanged
        Dim selectedButton As RadioButton = CType(sender, RadioButton)
        ' A button with no Tag leaves the previous mode in place.
        If selectedButton.Tag IsNot Nothing Then
            mSelectedMode = CStr(selectedButton.Tag)
        End If
    End Sub

    ''' <summary>
    ''' Checking the button here raises its CheckedChanged, which updates mSelectedMode.
    ''' </summary>
    Private Sub ExportFilesAndMetadataDescLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportFilesAndMetadataDescLabel.Click
        ExportFilesAndMetadataRadioButton.Checked = True
    End Sub

    Private Sub BatchExportDescLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BatchExportDescLabel.Click
        BatchExportRadioButton.Checked = True
    End Sub

    Private Sub SearchDescriptionLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchDescriptionLabel.Click
        SearchExportRadioButton.Checked = True
    End Sub

End Class
End Namespace
