' Represents a site area by its connection, its web, and a guid, title and address, built either
' from explicit values or from an AreaCollectResult. Reading SubAreas for the first time creates a
' SubAreaCollection owned by this area and dispatches a CollectSubArea request with that
' collection as the target. The collection exposes its owner's guid and url through
' IAreaCollector. Each result it receives in OnCollect becomes a child SubArea that shares the
' owner's connection, so the tree is fetched one level at a time as it is read.
Imports System.ServiceModel
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports App.SharePointSync
Namespace SiteManagement
Public Class SubArea
    Private oCtx As SharePointConnection = Nothing
    Dim oSite As SharePointWeb = Nothing
    Private name As Guid
    Private displayName As String
    Private internalName As String
    Friend Sub New(ByVal oCtx As SharePointConnection, ByVal oSite As SharePointWeb, ByVal guid As Guid, ByVal name As String, ByVal displayName As String)
        Me.oCtx = oCtx
        Me.oSite = oSite
        Me.name = guid
        Me.displayName = name
        Me.internalName = displayName

    End Sub

    ''' <summary>
    ''' AreaId feeds AreaGuid, AreaTitle feeds AreaName and AreaAddress feeds AreaUrl.
    ''' </summary>
    Public Sub New(ByVal oCtx As SharePointConnection, ByVal oSite As SharePointWeb, ByVal info As AreaCollectResult)

        Me.oCtx = oCtx
        Me.oSite = oSite
        Me.name = info.AreaId
        Me.displayName = info.AreaTitle
        Me.internalName = info.AreaAddress
    End Sub
    Public ReadOnly Property Session() As SharePointConnection
        Get
            Return oCtx
        End Get
    End Property
    Public ReadOnly Property Context() As SharePointWeb
        Get
            Return oSite
        End Get
    End Property
    Private oSubAreas As SubAreaCollection = Nothing
    Public ReadOnly Property SubAreas() As SubAreaCollection
        Get
            ' The collection is created and the request sent only once; later reads return the
            ' same cached instance without asking again.
            If oSubAreas Is Nothing Then
                oSubAreas = New SubAreaCollection(Me)
                ' The collection is passed as the request target, since it supplies this area's
                ' guid and url and takes results through OnCollect.
                oCtx.DispatchCollectRequest(RequestType.CollectSubArea, oSubAreas, False, "")
            End If
            Return oSubAreas
        End Get
    End Property
    Public ReadOnly Property AreaGuid() As Guid
        Get
            Return Me.name
        End Get
    End Property
    Public ReadOnly Property AreaName() As String
        Get
            Return Me.displayName
        End Get
    End Property
    Public ReadOnly Property AreaUrl() As String
        Get
            Return Me.internalName
        End Get
    End Property
    Public Function FindSubArea(ByVal strTitle As String) As SubArea
        Return Nothing
    End Function

End Class
Public Class SubAreaCollection
    Inherits CollectionBase
    Implements IAreaCollector
    Private area As SubArea
    Friend Sub New(ByVal area As SubArea)
        Me.area = area
    End Sub
    Default Public ReadOnly Property Item(ByVal Index As Integer) As SubArea
        Get
            ' InnerList stores Object, so the entry is converted to SubArea on return; an
            ' out-of-range Index throws from the underlying list.
            Return InnerList.Item(Index)
        End Get
    End Property
    Private Function AddArea(ByVal subArea As SubArea) As Integer
        ' Private, so entries are added only through OnCollect; returns the new entry's index.
        Return InnerList.Add(subArea)
    End Function
    Public ReadOnly Property AreaGuid() As System.Guid Implements IAreaCollector.AreaGuid
        Get
            Return Me.area.AreaGuid
        End Get
    End Property
    Public ReadOnly Property Url() As String Implements IAreaCollector.Url
        Get
            Return Me.area.AreaUrl
        End Get
    End Property
    Public Sub OnCollect(ByVal result As CollectResult2) Implements IAreaCollector.OnCollect
        ' Assumes the result is an AreaCollectResult; any other type fails at this conversion.
        Dim Info As AreaCollectResult = result
        ' Each child opens its own web at its address but reuses the owner's connection.
        Dim oSite As SharePointWeb = area.Session.LegacyCollector.ConnectWeb(Info.AreaAddress, Nothing, False)
        AddArea(New SubArea(area.Session, oSite, Info))

    End Sub
    Public ReadOnly Property Owner() As SubArea
        Get
            Return area
        End Get
    End Property
End Class
End Namespace
