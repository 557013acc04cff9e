' The form in which 027's column manager dialog (ColumnManagerDialog, compiled in this project) opens the library-list
' dialog: no task, the site's address and the user's name. The federated flag and the user's name choose nothing here
' (the dialog signs in as the user it shows on its sign-in button).
Namespace Pelvera.Dockit.AllList.UIManagement

    Partial Public Class SharePointLibraryLists

        Public Sub New(ByVal settings As Pelvera.Dockit.AllList.Updating.Model.TaskSettings, ByVal isFederatedSite As Boolean, ByVal webUrl As String, ByVal userName As String)
            Me.New(settings, CType(Nothing, System.Net.ICredentials))
            _webUrl = webUrl
        End Sub

    End Class

End Namespace
