' Records the names of items reported while collecting over one site URL. The constructor fixes
' the URL, version family and definition type, which the collector reports through its properties.
' Each OnCollect logs the item's name and URL and appends the name to a list that callers read
' through CollectedItems.
Imports Pelvera.SharePoint.Remoting
Namespace MetadataViewer
Public Class SiteCollector
    Implements CollectionModel.CollectorBase

    Private m_Type As CollectionModel.ListDefinitions.DefinitionType = Nothing
    Private m_CollectedItems As New List(Of String)
    Private m_Url As String
    Private m_Family As SPVersionFamily

    Public Sub New(ByVal siteUrl As String, ByVal family As SPVersionFamily, ByVal definitionType As CollectionModel.ListDefinitions.DefinitionType)
        m_Url = siteUrl
        m_Family = family
        m_Type = definitionType
    End Sub

    Public Sub OnCollect(ByVal result As CollectionModel.CollectResult) Implements CollectionModel.CollectorBase.OnCollect
        Dim oLibraryInfo As CollectionModel.ItemCollectResult
        ' Assigning the base result to the derived type is an implicit conversion; a result of
        ' another type raises InvalidCastException, which, unlike in LibraryCollector, isn't
        ' caught here.
        oLibraryInfo = result
        Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LibraryLogSource(), ExportWizard.Strings2.LibraryCollectedMessage(), oLibraryInfo.ItemName(), oLibraryInfo.ItemUrl())
        ' Names are appended in arrival order, and duplicates are kept.
        m_CollectedItems.Add(oLibraryInfo.ItemName())
    End Sub
    Public ReadOnly Property Name() As String Implements CollectionModel.CollectorBase.Name
        Get
        End Get
    End Property

    Public ReadOnly Property Type() As CollectionModel.ListDefinitions.DefinitionType Implements CollectionModel.CollectorBase.Type
        Get
            Return m_Type
        End Get
    End Property

    Public ReadOnly Property Family() As SPVersionFamily Implements CollectionModel.CollectorBase.Family
        Get
            Return m_Family
        End Get
    End Property

    Public ReadOnly Property Url() As String Implements CollectionModel.CollectorBase.Url
        Get
            Return m_Url
        End Get
    End Property

    Public ReadOnly Property CollectedItems() As List(Of String)
        Get
            ' Returns the list itself rather than a copy, so a caller's changes alter this
            ' collector's list.
            Return m_CollectedItems
        End Get
    End Property
End Class
End Namespace
