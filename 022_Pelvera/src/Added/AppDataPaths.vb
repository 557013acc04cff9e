' The name check of the mapping destination dialog (App.CredentialPrompts.MappingDestinationDialog), by the program's
' hashed member name (039's schedule page checks a task name under the same name): whether the name can name a file
' and folder, as the dialog's twin SaveAsNewTemplete checks it (016's TaskManager.IsValidFileName).
Friend NotInheritable Class AppDataPaths

    Private Sub New()
    End Sub

    Friend Shared Function __n6dbb310a0f34c2517729254c(ByVal name As String) As Boolean
        Return Pelvera.DMS.TaskManager.IsValidFileName(name)
    End Function

End Class
