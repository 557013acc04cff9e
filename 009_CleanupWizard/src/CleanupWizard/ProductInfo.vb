Namespace CleanupWizard
''' <summary>
''' The folder chosen for the cleanup, shown by FolderSelectionPage.
''' </summary>
Friend NotInheritable Class ProductInfo
    Private Sub New()
    End Sub

    Friend Shared Property SelectedLocation As String
End Class
End Namespace
