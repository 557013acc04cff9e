' The program's data paths under the name the mapping name dialog (App/CredentialPrompts/MappingDestinationDialog)
' calls, written from it: whether a name can be a template's file name (016's TaskManager.IsValidFileName).
Namespace App

    Friend NotInheritable Class AppDataPaths

        Private Sub New()
        End Sub

        Friend Shared Function __n6dbb310a0f34c2517729254c(ByVal name As String) As Boolean
            Return Pelvera.DMS.TaskManager.IsValidFileName(name)
        End Function

    End Class

End Namespace
