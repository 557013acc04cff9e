' The item-selection dialog's (Dialogs/SelectItemsDialog) site browser: its designers create
' Controls.SelectItemTreeView/SelectItemListView into fields of type ListControls.SourceTreeView/ItemListView.
' No file of the first commit holds them; they are 032's SPTreeView/SPListView (the site tree and the list of
' its items, which the tree fills), with the members that the dialog and its designer set and call.
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace ListControls

    Public Class SourceTreeView
        Inherits SPTreeView

        Private _listView As ItemListView

        ' Designer settings of the browser (kept; the tree reads its own connection).
        Public Property AdminCenterUrl As String
        Public Property EnableLeafNodeRefresh As Boolean
        Public Property ExcludeChildNodes As SPTreeNodeType
        Public Property IncludeChildFolders As Boolean
        Public Property IncludeSearchNode As Boolean
        Public Property MaxNodeCount As Integer
        Public Property MinimumNodeCount As Integer
        Public Property PassWord As String
        Public Property Path As String
        Public Property Proxy As System.Net.IWebProxy
        Public Property SearchText As String
        Public Property SearchSettings As Object
        Public Property SelectedPaths As List(Of String) = New List(Of String)
        Public Property ShowLeafNodes As Boolean
        Public Property ThrowExceptions As Boolean
        Public Property UserName As String
        Public Property Web As Guid

        ''' <summary>Whether a list's files are loaded (the tree's enumeration level File) or its folders only.</summary>
        Public Property IncludeChildFiles As Boolean
            Get
                Return EnumerationLevel = SPTreeNodeType.File
            End Get
            Set(value As Boolean)
                EnumerationLevel = If(value, SPTreeNodeType.File, SPTreeNodeType.Folder)
            End Set
        End Property

        ' The dialog's view menu: the chosen view (the tree lists its items through it), its site collection and whether
        ' hidden lists show.
        Private _selectedView As Pelvera.Dockit.AllList.UIManagement.ViewModel

        Public Property SelectedView As Pelvera.Dockit.AllList.UIManagement.ViewModel
            Get
                Return _selectedView
            End Get
            Set(value As Pelvera.Dockit.AllList.UIManagement.ViewModel)
                _selectedView = value
                ViewID = If(value Is Nothing, Guid.Empty, value.Id)
            End Set
        End Property
        Public Property RootSiteCollectionUrl As Guid
        Public Property ShowHiddenLists As Boolean
        Public Property IncludeHiddenLists As Boolean

        ''' <summary>The list that shows the selected node's items (the tree's sub view).</summary>
        Public Property ListView As ItemListView
            Get
                Return _listView
            End Get
            Set(value As ItemListView)
                _listView = value
                If value IsNot Nothing Then ChangeSubView(value)
            End Set
        End Property

        ''' <summary>The web whose tree is shown.</summary>
        Public Property RootWebUrl As String
            Get
                Return RootUrl
            End Get
            Set(value As String)
                RootUrl = value
            End Set
        End Property

        ''' <summary>Browses through the given connection.</summary>
        Public Sub LoadWeb(ByVal requestManager As HttpRequestManager)
            Me.RequestManager = requestManager
        End Sub

        ''' <summary>Builds the tree from RootWebUrl.</summary>
        Public Sub LoadRootNode()
            Load()
        End Sub

        Public Sub RefreshSelectedNode(ByVal node As SPTreeNode)
            Reload(node)
        End Sub

        ''' <summary>The views of the list that the tree has opened, as the dialog's view menus take them.</summary>
        Public Shadows Event ListChange(ByVal sender As Object, ByVal e As Pelvera.Dockit.AllList.UIManagement.ViewListChangeEventArgs)

        Private Sub OnTreeListChange(ByVal sender As Object, ByVal e As ListChangeEventArgs) Handles MyBase.ListChange
            Dim views As New List(Of Pelvera.Dockit.AllList.UIManagement.ViewModel)
            If e.Views IsNot Nothing Then
                For Each view As Pelvera.SharePoint.Remoting.SPView In e.Views
                    views.Add(New Pelvera.Dockit.AllList.UIManagement.ViewModel With {.Title = view.Title, .Id = view.ID})
                Next
            End If
            Dim args As New Pelvera.Dockit.AllList.UIManagement.ViewListChangeEventArgs(views)
            If InvokeRequired Then
                Invoke(New MethodInvoker(Sub() RaiseEvent ListChange(Me, args)))
            Else
                RaiseEvent ListChange(Me, args)
            End If
        End Sub

    End Class

    Public Class ItemListView
        Inherits SPListView

        ' Designer settings: a column kept out of sight, and whether the headers show.
        Public Property HiddenColumn As Integer = -1
        Public Property HiddenColumnName As String = String.Empty

        Public Property ShowColumnHeaders As Boolean
            Get
                Return HeaderStyle <> System.Windows.Forms.ColumnHeaderStyle.None
            End Get
            Set(value As Boolean)
                HeaderStyle = If(value, System.Windows.Forms.ColumnHeaderStyle.Clickable, System.Windows.Forms.ColumnHeaderStyle.None)
            End Set
        End Property

    End Class

End Namespace

Namespace Pelvera.Dockit.AllList.UIManagement.Controls

    Public Class SelectItemTreeView
        Inherits ListControls.SourceTreeView
    End Class

    Public Class SelectItemListView
        Inherits ListControls.ItemListView
    End Class

End Namespace

Namespace Pelvera.Dockit.AllList.UIManagement

    ''' <summary>A view of a list, as the dialog's view menu offers it.</summary>
    Public Class ViewModel
        Public Property Title As String = String.Empty
        Public Property Id As Guid
        Public Property RootSiteCollectionUrl As Guid
        Public Property IsHiddenList As Boolean
    End Class

    ''' <summary>The views of the list that the tree has opened.</summary>
    Public Class ViewListChangeEventArgs
        Inherits EventArgs

        Private ReadOnly _viewList As List(Of ViewModel)

        Public Sub New(ByVal viewList As IEnumerable(Of ViewModel))
            _viewList = New List(Of ViewModel)(viewList)
        End Sub

        Public ReadOnly Property ViewList As List(Of ViewModel)
            Get
                Return _viewList
            End Get
        End Property
    End Class

    ''' <summary>A menu entry for one view of the list; clicking it shows the list through that view.</summary>
    Public Class ViewMenuItem
        Inherits System.Windows.Forms.ToolStripMenuItem

        Private ReadOnly _view As ViewModel

        Public Sub New(ByVal view As ViewModel, ByVal onClick As EventHandler)
            MyBase.New(view.Title, Nothing, onClick)
            _view = view
        End Sub

        Public Function View() As ViewModel
            Return _view
        End Function

        Public Function RootSiteCollectionUrl() As Guid
            Return _view.RootSiteCollectionUrl
        End Function

        Public ReadOnly Property IsHiddenListClicked As Boolean
            Get
                Return _view.IsHiddenList
            End Get
        End Property
    End Class

    ''' <summary>Shows a message (a list of the items that could not be added) in a message box.</summary>
    Friend Module MessageDialogExtensions
        <System.Runtime.CompilerServices.Extension()>
        Friend Function ShowAsDialog(ByVal message As String) As System.Windows.Forms.DialogResult
            Return System.Windows.Forms.MessageBox.Show(message)
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Friend Function ShowAsDialog(ByVal message As System.Text.StringBuilder) As System.Windows.Forms.DialogResult
            Return System.Windows.Forms.MessageBox.Show(message.ToString())
        End Function
    End Module

End Namespace
