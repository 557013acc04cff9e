' Written (declared in no file): the site browser of CredentialDialogs/ItemSelectionForm, the fuller twin of the built
' Dialogs/SelectItemsDialog, whose designer creates Pelvera.DocKIT.AllList.UI.ConnectorTree/ConnectorListView. They are
' the twin's browser controls (022 ListControls.SourceTreeView/ItemListView, over 032's SPTreeView/SPListView) under
' this version's names, with the members that the form and its designer set and call; the tree's nodes are 032's
' SPTreeNode (ConnectorTreeNode, project import), its list's columns 032's SPColumnHeader (ConnectorColumnHeader).
Imports Pelvera.SharePoint.Remoting.UI

Namespace Pelvera.DocKIT.AllList.UI

    Public Class ConnectorTree
        Inherits ListControls.SourceTreeView

        ''' <summary>Raised with the views of the list whose items the tree shows (its view menu).</summary>
        Public Event ViewListLoaded(ByVal sender As Object, ByVal e As ViewListLoadedEventArgs)

        ' Designer settings of the browser (kept; the tree reads its own connection).
        Public Property FocusVisible As Boolean
        Public Property FolderType As SPTreeNodeType
        Public Property IncludeFolders As Boolean
        Public Property SearchService As Object
        Public Property ShowFiles As Boolean
        Public Property UseCheckBox As Boolean

        ''' <summary>The chosen view of the shown list: its details, id and whether it is the list's default view.</summary>
        Public Property ViewListInfo As ViewDetail
        ''' <summary>The chosen view's id: the tree lists the list's items through it (its ViewID).</summary>
        Public Property ViewListId As Guid
            Get
                Return ViewID
            End Get
            Set(ByVal value As Guid)
                ViewID = value
            End Set
        End Property
        Public Property IncludeAllItems As Boolean

        ''' <summary>The web or folder whose tree is shown.</summary>
        Public Property RootFolder As String
            Get
                Return RootWebUrl
            End Get
            Set(ByVal value As String)
                RootWebUrl = value
            End Set
        End Property

        ''' <summary>Builds the tree from RootFolder.</summary>
        Public Sub PopulateTreeNodes()
            LoadRootNode()
        End Sub

        ''' <summary>Shows the node's items again (after the view or the browse level changed).</summary>
        Public Sub PopulateExplorerResult(ByVal node As SPTreeNode)
            If node IsNot Nothing Then RefreshSelectedNode(node)
        End Sub

        Protected Overridable Sub OnViewListLoaded(ByVal e As ViewListLoadedEventArgs)
            RaiseEvent ViewListLoaded(Me, e)
        End Sub

        ''' <summary>The views of the list that the tree has opened (its browser's ListChange) go to the view menu.</summary>
        Private Sub OnBrowserListChange(ByVal sender As Object, ByVal e As Pelvera.Dockit.AllList.UIManagement.ViewListChangeEventArgs) Handles MyBase.ListChange
            OnViewListLoaded(New ViewListLoadedEventArgs(e.ViewList.Select(Function(view) New ViewDetail With {.Title = view.Title, .Id = view.Id})))
        End Sub

    End Class

    Public Class ConnectorListView
        Inherits ListControls.ItemListView
    End Class

    ''' <summary>One view of a list, as the view menu offers it (the twin's view, and whether it is the list's default).</summary>
    Public Class ViewDetail
        Inherits Pelvera.Dockit.AllList.UIManagement.ViewModel
        Public Property IsDefaultView As Boolean
    End Class

    Public Class ViewListLoadedEventArgs
        Inherits EventArgs

        Private ReadOnly _viewLists As List(Of ViewDetail)

        Public Sub New(ByVal viewLists As IEnumerable(Of ViewDetail))
            _viewLists = New List(Of ViewDetail)(viewLists)
        End Sub

        Public ReadOnly Property ViewLists As List(Of ViewDetail)
            Get
                Return _viewLists
            End Get
        End Property
    End Class

    ''' <summary>A view menu entry (the twin's ViewMenuItem); clicking it shows the list through that view.</summary>
    Public Class ViewlistMenuItem
        Inherits Pelvera.Dockit.AllList.UIManagement.ViewMenuItem

        Public Sub New(ByVal view As ViewDetail, ByVal onClick As EventHandler)
            MyBase.New(view, onClick)
        End Sub

        Public ReadOnly Property ViewInfo As ViewDetail
            Get
                Return DirectCast(View(), ViewDetail)
            End Get
        End Property

        Public ReadOnly Property ViewId As Guid
            Get
                Return View().Id
            End Get
        End Property

        Public ReadOnly Property IsDefaultView As Boolean
            Get
                Return ViewInfo.IsDefaultView
            End Get
        End Property
    End Class

End Namespace
