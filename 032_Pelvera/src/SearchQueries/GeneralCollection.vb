' Holds search results in two shapes: a full item with title, URL, folder and hidden flags and a
' description, and a simple item with only title, URL and description. Each collection implements
' a collector interface whose OnCollect receives a CollectResult2, downcasts it to the matching
' result class, and copies its values into a new item stored in the inner list. The result classes
' carry data in, and the item classes, whose constructors are Friend, are what the collections
' keep. The prepare and end callbacks do nothing, so items accumulate only through OnCollect or
' AddItem.
Namespace SearchQueries
    Public Class SearchItemCollection
        Inherits System.Collections.CollectionBase
        Implements App.SharePointSync.ISearchItemCollector

        ''' <summary>
        ''' Stored as given and only handed back through Url. Nothing here checks or normalizes it.
        ''' </summary>
        Private _url As String

        Public Sub New(url As String)
            _url = url
        End Sub

        Public Sub AddItem(item As SearchItem)
            ' Adds straight to the inner list, so Nothing and repeated items are kept as they are.
            Me.InnerList.Add(item)
        End Sub

        ''' <summary>
        ''' Shadows CollectionBase.Count to satisfy the interface. Both report the size of the same
        ''' inner list.
        ''' </summary>
        Public Shadows ReadOnly Property Count As Integer Implements App.SharePointSync.ISearchItemCollector.Count
            Get
                Return Me.InnerList.Count
            End Get
        End Property

        Public Sub OnCollect(result As App.SharePointSync.CollectResult2) Implements App.SharePointSync.ISearchItemCollector.OnCollect
            ' DirectCast throws InvalidCastException for any other CollectResult2 subtype,
            ' including SimpleResultItem. A Nothing result passes the cast, and the property reads
            ' on the next line then throw NullReferenceException.
            Dim currentResult = DirectCast(result, ResultItem)
            ' Arguments are matched by property here because the two constructors differ in order.
            ' SearchItem takes folder, hidden, then description, while ResultItem takes
            ' description first and hidden before folder.
            InnerList.Add(New SearchItem(currentResult.Title, currentResult.Url, currentResult.IsFolder, currentResult.IsHidden, currentResult.Description))
        End Sub

        Public ReadOnly Property Url As String Implements App.SharePointSync.ISearchItemCollector.Url
            Get
                Return _url
            End Get
        End Property

        ''' <summary>
        ''' The total is ignored, and no capacity is reserved and nothing is cleared. Collecting
        ''' twice into one instance therefore appends to the earlier items.
        ''' </summary>
        Public Sub OnPrepareCollect(total As Integer) Implements App.SharePointSync.ISearchItemCollector.OnPrepareCollect
        End Sub

        ''' <summary>
        ''' Does nothing, so the collection is usable as soon as each OnCollect returns.
        ''' </summary>
        Public Sub OnEndCollect() Implements App.SharePointSync.ISearchItemCollector.OnEndCollect
        End Sub
    End Class

    Public Class ResultItem
        Inherits App.SharePointSync.CollectResult2

        Private _title As String
        Private _url As String
        Private _isFolder As Boolean
        Private _isHidden As Boolean
        Private _description As String


        ''' <summary>
        ''' Takes description before the two flags and hidden before folder, the reverse of
        ''' SearchItem. Both flags are Boolean, so swapping them still compiles.
        ''' </summary>
        Public Sub New(title As String, url As String, description As String, isHidden As Boolean, isFolder As Boolean)
            ' Passes 0 to the CollectResult2 constructor for every result built here.
            MyBase.New(0)
            _title = title
            _url = url
            _isFolder = isFolder
            _isHidden = isHidden
            _description = description
        End Sub

        Public ReadOnly Property Title As String
            Get
                Return _title
            End Get
        End Property

        Public ReadOnly Property Url As String
            Get
                Return _url
            End Get
        End Property

        Public ReadOnly Property IsFolder As Boolean
            Get
                Return _isFolder
            End Get
        End Property

        Public ReadOnly Property IsHidden As Boolean
            Get
                Return _isHidden
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return _description
            End Get
        End Property
    End Class

    Public Class SearchItem
        Private _title As String
        Private _url As String
        Private _isFolder As Boolean
        Private _isHidden As Boolean
        Private _description As String

        ''' <summary>
        ''' Friend, so only code in this assembly, such as OnCollect, creates items. The fields have
        ''' no setters, so the values stay as constructed.
        ''' </summary>
        Friend Sub New(title As String, url As String, isFolder As Boolean, isHidden As Boolean, description As String)
            _title = title
            _url = url
            _isFolder = isFolder
            _isHidden = isHidden
            _description = description
        End Sub

        Public ReadOnly Property Title As String
            Get
                Return _title
            End Get
        End Property

        Public ReadOnly Property Url As String
            Get
                Return _url
            End Get
        End Property

        Public ReadOnly Property IsFolder As Boolean
            Get
                Return _isFolder
            End Get
        End Property

        Public ReadOnly Property IsHidden As Boolean
            Get
                Return _isHidden
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return _description
            End Get
        End Property
    End Class

    Public Class SimpleItemCollection
        Inherits System.Collections.CollectionBase
        Implements App.SharePointSync.ISimpleItemCollector

        Private _url As String

        Public Sub New(url As String)
            _url = url
        End Sub

        Public Sub AddItem(item As SimpleItem)
            Me.InnerList.Add(item)
        End Sub

        Public Shadows ReadOnly Property Count As Integer Implements App.SharePointSync.ISimpleItemCollector.Count
            Get
                Return Me.InnerList.Count
            End Get
        End Property

        Public Sub OnCollect(result As App.SharePointSync.CollectResult2) Implements App.SharePointSync.ISimpleItemCollector.OnCollect
            ' Same cast rule as the full collection: only a SimpleResultItem is accepted, and a
            ' ResultItem passed here throws InvalidCastException.
            Dim currentResult = DirectCast(result, SimpleResultItem)
            InnerList.Add(New SimpleItem(currentResult.Title, currentResult.Url, currentResult.Description))
        End Sub

        Public ReadOnly Property Url As String Implements App.SharePointSync.ISimpleItemCollector.Url
            Get
                Return _url
            End Get
        End Property

        ''' <summary>
        ''' Like its counterpart, ignores the total and keeps any items already collected.
        ''' </summary>
        Public Sub OnPrepareCollect(total As Integer) Implements App.SharePointSync.ISimpleItemCollector.OnPrepareCollect
        End Sub

        Public Sub OnEndCollect() Implements App.SharePointSync.ISimpleItemCollector.OnEndCollect
        End Sub
    End Class

    Public Class SimpleResultItem
        Inherits App.SharePointSync.CollectResult2
        Private _title As String
        Private _url As String
        Private _description As String

        Public Sub New(title As String, url As String, description As String)
            ' Also passes 0 to the base constructor, matching ResultItem.
            MyBase.New(0)
            _title = title
            _url = url
            _description = description
        End Sub

        Public ReadOnly Property Title As String
            Get
                Return _title
            End Get
        End Property

        Public ReadOnly Property Url As String
            Get
                Return _url
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return _description
            End Get
        End Property
    End Class

    Public Class SimpleItem
        Private _title As String
        Private _url As String
        Private _description As String

        ''' <summary>
        ''' Friend for the same reason as SearchItem; items are read-only once made.
        ''' </summary>
        Friend Sub New(title As String, url As String, description As String)
            _title = title
            _url = url
            _description = description
        End Sub

        Public ReadOnly Property Title As String
            Get
                Return _title
            End Get
        End Property

        Public ReadOnly Property Url As String
            Get
                Return _url
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return _description
            End Get
        End Property
    End Class

End Namespace
