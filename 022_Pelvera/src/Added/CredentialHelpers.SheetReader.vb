' The sheet list that AllListUpdatingWizard/MetadataLookupView reads (CredentialHelpers.SheetReader), declared in no
' file: its twin (Wizards/UpdateViews/LookupFileView) reads 020's FileInfoFetcher.GetSheetNames at the same place.
Namespace CredentialHelpers

    Public NotInheritable Class SheetReader

        Private Sub New()
        End Sub

        Public Shared Function GetSheetNames(ByVal filePath As String) As List(Of String)
            Return Pelvera.DocKIT.FileInfoFetcher.GetSheetNames(filePath)
        End Function

    End Class

End Namespace
