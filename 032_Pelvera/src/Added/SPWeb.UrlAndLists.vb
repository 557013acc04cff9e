' The importer UI (part 027) and the exporter read a web's URL under the other version's hashed member name:
' the same meaning as SPWeb.Url. 027's library browser (LibraryBrowserForm) and site sign-in dialog
' (SharePointLoginForm) read the web's lists as GetLists.
Namespace Pelvera.SharePoint.Remoting

    Partial Public Class SPWeb
        Public Function GetObjectUrl() As String
            Return Url
        End Function

        Public Function GetLists() As SPListCollection
            Return Lists
        End Function
    End Class
End Namespace
