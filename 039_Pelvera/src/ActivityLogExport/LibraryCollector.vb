' Feeds site collection results into a login form. The collector holds a site connection and the
' form. Each OnCollect casts the result to a site result, pairs its SiteInfo with the connection
' as a CollectedSite and passes it to LoginForm.AddLibrary.
Imports Pelvera.SharePoint.Remoting
Namespace ActivityLogExport
Public Class LibraryCollector
    Implements CollectionModel.LibraryCollectorBase

    Private m_Site As SiteConnection = Nothing
    Private m_Handler As LoginForm = Nothing

    Public Sub New(ByVal oHandler As LoginForm, ByVal _Site As SiteConnection)
        m_Site = _Site
        m_Handler = oHandler
    End Sub

    Public ReadOnly Property CollectLibrariesOnly() As Boolean Implements CollectionModel.LibraryCollectorBase.CollectLibrariesOnly
        Get
            ' Reports no library-only restriction; Query likewise returns an empty string.
            Return False
        End Get
    End Property

    Public ReadOnly Property Url() As String Implements CollectionModel.LibraryCollectorBase.Url
        Get
            Return m_Site.SiteUrl()
        End Get
    End Property

    Public Sub OnCollect(ByVal result As CollectionModel.CollectResult) Implements CollectionModel.LibraryCollectorBase.OnCollect
        Try
            Dim objSite As CollectedSite = New CollectedSite(CType(result, CollectionModel.SiteCollectResult).SiteInfo(), m_Site)
            m_Handler.AddLibrary(objSite)
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.SiteLogSource(), ExportWizard.Strings2.SiteCollectError(), ex.Message)
        End Try
    End Sub

    Public ReadOnly Property Query() As String Implements CollectionModel.LibraryCollectorBase.Query
        Get
            Return String.Empty
        End Get
    End Property

End Class
End Namespace
