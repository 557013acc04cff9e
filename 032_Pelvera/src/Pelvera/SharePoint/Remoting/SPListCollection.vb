' Holds the SPList objects of one web and also acts as the query request that fills it. Through
' IListCollectQueryRequest, its Url, CollectLibrariesOnly and Query properties describe what to
' fetch, and OnCollect appends one SPList per result passed in. Lookups by position, ID or title
' only read the stored lists.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Namespace Pelvera.SharePoint.Remoting
    Public Class SPListCollection
        Inherits System.Collections.CollectionBase
        Implements IListCollectQueryRequest
        Dim _parentWeb As SPWeb
        Dim _collectLibrariesOnly As Boolean = False
        ''' <summary>
        ''' Stays empty unless a constructor taking a query supplies one.
        ''' </summary>
        Dim _query As String = String.Empty


        Friend Sub New(ByVal web As SPWeb)
            _parentWeb = web
        End Sub


        Friend Sub New(ByVal web As SPWeb, ByVal collectLibrariesOnly As Boolean)
            _parentWeb = web
            _collectLibrariesOnly = collectLibrariesOnly
        End Sub


        Friend Sub New(ByVal web As SPWeb, ByVal query As String)
            _parentWeb = web
            _query = query
        End Sub


        Friend Sub New(ByVal web As SPWeb, ByVal collectLibrariesOnly As Boolean, ByVal query As String)
            _parentWeb = web
            _collectLibrariesOnly = collectLibrariesOnly
            _query = query
        End Sub

        Public Sub OnCollect(ByVal result As RequestManagement.RequestResult) Implements RequestManagement.IListCollectQueryRequest.OnCollect
            ' The cast requires each result passed here to be a ListRequestResultEx; any other
            ' type throws InvalidCastException.
            Dim lrResult As ListRequestResultEx = CType(result, ListRequestResultEx)
            Add(New SPList(lrResult.ListXmlNode, _parentWeb))
        End Sub

        Public ReadOnly Property Url As String Implements RequestManagement.IListCollectQueryRequest.Url
            Get
                ' The request targets the parent web's URL, so every collected list belongs to
                ' that web.
                Return Me._parentWeb.Url
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As SPList
            Get
                ' An index outside the stored range throws ArgumentOutOfRangeException from the
                ' inner list.
                Return CType(Me.InnerList(index), SPList)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Guid) As SPList
            Get
                Dim list As SPList = Nothing
                ' Linear search that returns the first list with a matching ID, or Nothing if none
                ' matches.
                For Each _list As SPList In Me.InnerList
                    If Object.Equals(_list.ID, index) Then
                        list = _list
                        Exit For
                    End If
                Next
                Return list
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal title As String) As SPList
            Get
                Dim list As SPList = Nothing
                For Each _list As SPList In Me.InnerList
                    ' Titles compare case-insensitively under the invariant culture; with
                    ' duplicate titles, the first stored list wins.
                    If String.Equals(title, _list.Title, StringComparison.InvariantCultureIgnoreCase) Then
                        list = _list
                        Exit For
                    End If
                Next
                Return list
            End Get
        End Property

        Public Function Add(ByVal list As SPList) As Integer
            ' Appends without checking for duplicates and returns the new item's index.
            Return Me.InnerList.Add(list)
        End Function

        Public ReadOnly Property ParentWeb() As SPWeb
            Get
                Return _parentWeb
            End Get
        End Property

        Public ReadOnly Property CollectLibrariesOnly As Boolean Implements IListCollectQueryRequest.CollectLibrariesOnly
            Get
                Return _collectLibrariesOnly
            End Get
        End Property

        Public ReadOnly Property Query As String Implements IListCollectQueryRequest.Query
            Get
                Return _query
            End Get
        End Property

        Public Sub OnInventoryCollectRequest(result As RequestResult) Implements IListCollectQueryRequest.OnInventoryCollectRequest

        End Sub
    End Class
End Namespace
