' The site dashboard's connected site, a field that no half of the form declares: the web that the request manager's
' PrepareContextWrapper connected to (UpdateUI disposes it).
Namespace MetadataViewer

    Partial Public Class SiteConnectorForm

        Private currentSession As Pelvera.SharePoint.Remoting.SPWeb

    End Class

End Namespace

' The message texts the site dashboard shows (MessageResourcesNamespace.MessageResources), a string table no file holds:
' placeholders, their own names.
Namespace MessageResourcesNamespace

    Friend NotInheritable Class MessageResources

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property TITLE_REMOVE() As String
            Get
                Return NameOf(TITLE_REMOVE)
            End Get
        End Property

    End Class

End Namespace
