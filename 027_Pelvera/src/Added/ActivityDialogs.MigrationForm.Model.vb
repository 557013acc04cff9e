' The model the item-selection dialog of another version (ActivityDialogs/MigrationForm, another version of the built
' Dialogs.SelectItemsDialog) stands on and no file of the first commit holds, written from what its halves call:
' - its contracts (App2.ITaskForm: the task, its library columns and ILocalizable.Web; the empty role interfaces its
'   halves implement; ICheckDirtyManager.IsDirty);
' - ImportData: the items chosen for the task (010's ItemsToImport and its table, as the built dialog keeps them), the
'   task's site (ActiveProfileSettings) and the listed source items; TaskSettings2.GetInstance hands the task's;
' - the destination tree (DestinationTreeView2 over the built dialog's destination tree: the task's web and its
'   libraries, 032's SPWeb and SPList) and its nodes;
' - the shell's document types (ShellCacheAccess; IconEntry) and the destination's items (IImportSource), over the
'   destination web and the files on disk;
' - FileSystemUtilities' file and folder helpers the source tree calls (managed: Mono has no shell).
Imports System.Data
Imports System.Runtime.CompilerServices

Namespace App2

    ''' <summary>The holder of a task's settings, its destination web (ILocalizable.Web) and the web's library columns.</summary>
    Public Interface ITaskForm
        Inherits MappingWizard.ILocalizable
        Property Tasksettings As TaskSettings2
        Property FieldsList As Dictionary(Of String, Pelvera.SharePoint.Remoting.SPFieldCollection)
    End Interface

    ' The roles the dialog's halves take on (each half names one); none of them asks for a member.
    Public Interface IHostedForm
    End Interface

    Public Interface ISourceTreeHost
    End Interface

    Public Interface IUIManager
    End Interface

    Public Interface IProcessStatusHost
    End Interface

    Public Interface IProcessHost
    End Interface

    ''' <summary>A window whose content has changed since it was last loaded.</summary>
    Public Interface ICheckDirtyManager
        Property IsDirty As Boolean
    End Interface

    ''' <summary>An item chosen for import: its source and its destination (the key of the dialog's counts).</summary>
    Public Class ItemKey
        Private _source As String = String.Empty
        Private _destination As String = String.Empty

        Public Sub SetSource(ByVal value As String)
            _source = value
        End Sub

        Public Sub SetDestination(ByVal value As String)
            _destination = value
        End Sub

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim other As ItemKey = TryCast(obj, ItemKey)
            Return other IsNot Nothing AndAlso String.Equals(_source, other._source, StringComparison.OrdinalIgnoreCase) AndAlso
                String.Equals(_destination, other._destination, StringComparison.OrdinalIgnoreCase)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return StringComparer.OrdinalIgnoreCase.GetHashCode(_source) Xor StringComparer.OrdinalIgnoreCase.GetHashCode(_destination)
        End Function
    End Class

    ''' <summary>The counts of an item chosen for import, as the dialog last measured them.</summary>
    Public Class ItemUpdate
        Public ReadOnly Property FileCount As Integer
        Public ReadOnly Property FolderCount As Integer
        Public ReadOnly Property TotalSize As Long
        Public ReadOnly Property Summary As String

        Public Sub SetFileCount(ByVal value As Integer)
            _FileCount = value
        End Sub

        Public Sub SetFolderCount(ByVal value As Integer)
            _FolderCount = value
        End Sub

        Public Sub SetTotalSize(ByVal value As Long)
            _TotalSize = value
        End Sub

        Public Sub SetSummary(ByVal value As String)
            _Summary = value
        End Sub
    End Class

    Partial Public Class TaskSettings2

        ''' <summary>The task's items to import, as the item-selection dialog reads them (it becomes the current list).</summary>
        Public Function GetInstance() As ActivityDialogs.ImportData
            Return ActivityDialogs.ImportData.ForTask(Me)
        End Function

    End Class

End Namespace

Namespace Contracts

    Partial Public Interface ITaskSettings
        ''' <summary>The kind of task being configured, by which the item-selection dialog chooses its title and sorting.</summary>
        Function CurrentViewSelected() As String
    End Interface

End Namespace

Namespace App2

    Partial Public Class TaskSettings2

        ''' <summary>The task's type (the wizards' views are chosen by it).</summary>
        Public Function CurrentViewSelected() As String Implements Contracts.ITaskSettings.CurrentViewSelected
            Return TaskType
        End Function

    End Class

End Namespace

Namespace ActivityDialogs

    ''' <summary>The task's site as the item-selection dialog opens its destination tree.</summary>
    Public Class ProfileSettings
        Public Property SiteUrl As String = String.Empty
        Public Property RootPath As String
        Public ReadOnly Property Account As New Net.NetworkCredential()
    End Class

    ''' <summary>
    ''' The items chosen for import of the task the dialog works on: 010's ItemsToImport (its table is what the grid
    ''' binds, under each name the halves read it by), the task's site, and the source items listed so far.
    ''' </summary>
    Public Class ImportData
        Private Shared _current As ImportData
        Private Shared ReadOnly _sourceListing As New List(Of String)

        Private ReadOnly _items As Pelvera.Dockit.Importing.Model.ItemsToImport

        Private Sub New(ByVal items As Pelvera.Dockit.Importing.Model.ItemsToImport)
            _items = items
        End Sub

        ''' <summary>The task's list, made the current one; its site becomes ActiveProfileSettings.</summary>
        Public Shared Function ForTask(ByVal task As Pelvera.Dockit.Importing.Model.TaskSettings) As ImportData
            If _current Is Nothing OrElse _current._items IsNot task.ItemsToImport Then _current = New ImportData(task.ItemsToImport)
            ActiveProfileSettings = New ProfileSettings()
            If task.Site IsNot Nothing Then
                ActiveProfileSettings.SiteUrl = If(task.Site.URL, String.Empty)
                ActiveProfileSettings.Account.UserName = task.Site.DomainUserName
            End If
            Return _current
        End Function

        ''' <summary>The site of the current task.</summary>
        Public Shared Property ActiveProfileSettings As New ProfileSettings()

        Public Shared Function GetInstance() As ImportData
            Return _current
        End Function

        Public Shared Function Instance() As ImportData
            Return _current
        End Function

        Public Shared Function GetImportList() As ImportData
            Return _current
        End Function

        ''' <summary>The user's folders listed under the source tree's root (the rows' MyDocumentsText column).</summary>
        Public Shared Function GetFolderList() As ImportData
            Return _current
        End Function

        ''' <summary>The source items listed so far (cleared when the source root is reloaded).</summary>
        Public Shared Function SourceListing() As List(Of String)
            Return _sourceListing
        End Function

        Public Function GetAllRows() As DataTable
            Return _items.ContentTable
        End Function

        Public Function GetAddedItems() As DataTable
            Return _items.ContentTable
        End Function

        Public Function GetDataTable() As DataTable
            Return _items.ContentTable
        End Function

        Public Function ItemsView() As DataTable
            Return _items.ContentTable
        End Function

        Public Function GetImportTracking() As DataTable
            Return _items.ContentTable
        End Function

        ''' <summary>Adds an item (its source to its destination) with its counts.</summary>
        Public Sub AddItem(ByVal sourcePath As String, ByVal destinationPath As String)
            Dim contentSize As Long
            _items.Add(Nothing, sourcePath, destinationPath, False, String.Empty, String.Empty, String.Empty, contentSize, String.Empty, String.Empty)
        End Sub

        ''' <summary>Keeps an item's import options (its top-level folder and folder traversal).</summary>
        Public Sub ModifyOptions(ByVal sourcePath As String, ByVal destinationPath As String, ByVal createTopLevelFolder As String, ByVal folderTraversal As String)
            _items.ModifyOptions(sourcePath, destinationPath, createTopLevelFolder, folderTraversal)
        End Sub

        ''' <summary>The files, folders and bytes under a source (010's count of an item's content).</summary>
        Public Function CountContent(ByVal sourcePath As String, ByRef files As Integer, ByRef folders As Integer, ByRef contentSize As Long) As String
            Return _items.GetContentValues(sourcePath, String.Empty, files, folders, contentSize)
        End Function
    End Class

End Namespace

Namespace ActivityDialogs

    ''' <summary>
    ''' The destination web the dialog opens (its requests and its libraries as entries) and the document types of the
    ''' files it lists (by extension).
    ''' </summary>
    Public Class ShellCacheAccess
        Implements IDisposable

        Private Shared _current As New ShellCacheAccess(Nothing)
        Private ReadOnly _request As DestinationNodes.DestinationRequest
        Private ReadOnly _types As New Dictionary(Of String, ImportModel.IconEntry)(StringComparer.OrdinalIgnoreCase)
        Private _entries As List(Of ImportModel.IconEntry)

        Private Sub New(ByVal web As Pelvera.SharePoint.Remoting.SPWeb)
            If web IsNot Nothing Then _request = New DestinationNodes.DestinationRequest(web)
        End Sub

        ''' <summary>The access of a destination web, made the current one; Nothing without a web.</summary>
        Public Shared Function ForWeb(ByVal web As Pelvera.SharePoint.Remoting.SPWeb) As ShellCacheAccess
            If web Is Nothing Then Return Nothing
            If _current._request Is Nothing OrElse _current._request.Web IsNot web Then _current = New ShellCacheAccess(web)
            Return _current
        End Function

        Public Shared Function GetInstance() As ShellCacheAccess
            Return _current
        End Function

        ''' <summary>The current destination web's requests.</summary>
        Public Shared ReadOnly Property RequestManager As DestinationNodes.DestinationRequest
            Get
                Return _current._request
            End Get
        End Property

        ''' <summary>The item of the current destination web at an address.</summary>
        Public Shared Function GetItemRequest(ByVal url As String) As ImportModel.IImportSource
            Return New ImportSources.WebItemSource(If(_current._request IsNot Nothing, _current._request.Web, Nothing), url)
        End Function

        ''' <summary>The document type of an extension (kept once looked up).</summary>
        Public Function FindEntry(ByVal extension As String) As ImportModel.IconEntry
            If String.IsNullOrEmpty(extension) Then Return Nothing
            Dim entry As ImportModel.IconEntry = Nothing
            If Not _types.TryGetValue(extension, entry) Then
                Dim versions As New ImportModel.SupportedVersions()
                versions.Add(extension.ToLowerInvariant())
                entry = New ImportModel.IconEntry(extension.ToLowerInvariant(), versions)
                _types.Add(extension, entry)
            End If
            Return entry
        End Function

        ''' <summary>The destination web's libraries (Kind 1), read again after Dispose.</summary>
        Public ReadOnly Property Entries As List(Of ImportModel.IconEntry)
            Get
                If _entries Is Nothing Then
                    _entries = New List(Of ImportModel.IconEntry)()
                    If _request IsNot Nothing Then
                        For Each list As Pelvera.Dockit.RemoteList In New Pelvera.Dockit.Web(_request.Web).Lists
                            _entries.Add(New ImportModel.IconEntry(list.Url, Nothing) With {.Kind = 1, .DisplayName = list.GetTitle(), .Url = list.Url})
                        Next
                    End If
                End If
                Return _entries
            End Get
        End Property

        ''' <summary>Drops the entries read so far.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            _entries = Nothing
        End Sub
    End Class

End Namespace

Namespace DestinationNodes

    ''' <summary>The kinds of destination node: the web, a library, a folder in a library.</summary>
    Public Enum DestinationNodeType
        Site = 0
        Shelf = 1
        ShelfFolder = 2
    End Enum

    ''' <summary>A node of the destination tree: a web, a library or a folder, with its address.</summary>
    Public Class DestinationTreeNode
        Inherits TreeNode

        Public Sub New(ByVal text As String, ByVal url As String, ByVal serverRelativeUrl As String, ByVal type As DestinationNodeType)
            MyBase.New(text)
            URLPath = url
            _serverRelativeUrl = serverRelativeUrl
            NodeType = type
        End Sub

        Private ReadOnly _serverRelativeUrl As String

        Public ReadOnly Property URLPath As String
        Public ReadOnly Property NodeType As DestinationNodeType

        ''' <summary>The node's kind as the dialog compares it with the mapping kinds (ImportModel.NodeType).</summary>
        Public ReadOnly Property NodeKind As ImportModel.NodeType
            Get
                Return ImportModel.NodeType.Library
            End Get
        End Property

        Public Function Path() As String
            Return URLPath
        End Function

        Public Function GetPath() As String
            Return URLPath
        End Function

        Public Function GetDocKITServerRelativeUrl() As String
            Return _serverRelativeUrl
        End Function
    End Class

    ''' <summary>
    ''' The destination tree of the other version's dialog: the built dialog's destination tree (the task's web and its
    ''' libraries) with the settings this designer sets, filled from the web it is handed.
    ''' </summary>
    Public Class DestinationTreeView2
        Inherits Pelvera.Dockit.UIManagement.DestinationTreeView

        Public Property ClientId As Object
        Public Property EnableContextMenu As Boolean
        Public Property IncludeHiddenLists As Boolean
        Public Property ListsPageCount As Integer
        Public Property NodeToolTipFormat As String
        Public Property RootPath As String
        Public Property RequestManager As DestinationRequest
        Public Property NodeTextTruncateLimit As Integer
        Public Property RoleDefinitionName As String
        Public Property SearchOptions As Object
        Public Property SelectedMasterPageGalleryName As List(Of String)
        Public Property SourceNodeFilter As Object
        Public Property UseImageLoader As Boolean
        Public Property UserToken As Guid
        Public Property TreeNodeHandler As Object
        Public Property FinalTreeLocation As String = String.Empty
        Public Property Currentaccessnode As String = String.Empty
        Public ReadOnly Property ExpandList As New List(Of String)

        ''' <summary>Fills the tree from the web the request hands: the web, then its libraries and their folders.</summary>
        Public Sub fillNodes(ByVal request As DestinationRequest)
            If request IsNot Nothing Then RequestManager = request
            Nodes.Clear()
            If RequestManager Is Nothing OrElse RequestManager.Web Is Nothing Then Return
            Dim web As New Pelvera.Dockit.Web(RequestManager.Web)
            Dim root As New DestinationTreeNode(web.Url, web.Url, New Uri(web.Url).AbsolutePath, DestinationNodeType.Site)
            For Each list As Pelvera.Dockit.RemoteList In web.Lists
                If String.IsNullOrEmpty(list.Url) Then Continue For
                root.Nodes.Add(New DestinationTreeNode(list.GetTitle(), list.Url, New Uri(list.Url).AbsolutePath, DestinationNodeType.Shelf))
            Next
            Nodes.Add(root)
        End Sub

        ''' <summary>Selects the node whose address is the path or the longest one above it.</summary>
        Public Sub FindNearestPath(ByVal path As String)
            Dim nearest As DestinationTreeNode = Nothing
            For Each node As DestinationTreeNode In AllNodes(Nodes)
                If path.StartsWith(node.URLPath, StringComparison.OrdinalIgnoreCase) AndAlso
                   (nearest Is Nothing OrElse node.URLPath.Length > nearest.URLPath.Length) Then nearest = node
            Next
            If nearest IsNot Nothing Then
                SelectedNode = nearest
                If Not ExpandList.Contains(nearest.URLPath) Then ExpandList.Add(nearest.URLPath)
            End If
        End Sub

        ''' <summary>The account the tree is browsed with.</summary>
        Public Sub FindCurrentAccessNode(ByVal userName As String)
            Currentaccessnode = If(userName, String.Empty)
        End Sub

        Public Sub SortTrees()
            If Sorted Then Sort()
        End Sub

        Private Shared Iterator Function AllNodes(ByVal nodes As TreeNodeCollection) As IEnumerable(Of DestinationTreeNode)
            For Each node As TreeNode In nodes
                If TypeOf node Is DestinationTreeNode Then Yield DirectCast(node, DestinationTreeNode)
                For Each child As DestinationTreeNode In AllNodes(node.Nodes)
                    Yield child
                Next
            Next
        End Function
    End Class

    ''' <summary>The destination web the tree is filled from, and where it was last opened.</summary>
    Public Class DestinationRequest
        Public Sub New(ByVal web As Pelvera.SharePoint.Remoting.SPWeb)
            Me.Web = web
        End Sub

        Public ReadOnly Property Web As Pelvera.SharePoint.Remoting.SPWeb
        Public Property FinalTreeLocation As String = String.Empty

        ''' <summary>The web whose folder content is asked for (the same web: its items are read by path).</summary>
        Public Function CreateFolderContentRequest(ByVal folderUrl As String, ByVal query As String, ByVal state As Object) As Pelvera.SharePoint.Remoting.SPWeb
            Return Web
        End Function
    End Class

End Namespace

Namespace ImportModel

    ''' <summary>The kinds of node of the other version's mapping sources (the dialog tests a destination against two).</summary>
    Public Enum NodeType
        Library = 0
        XML_MAP = 1
        DX_FILES = 2
    End Enum

    ''' <summary>An item of the destination: whether it is there, its name and its children.</summary>
    Public Interface IImportSource
        Inherits IDisposable
        Function Exists() As Boolean
        ReadOnly Property DisplayName As String
        Function Children() As ItemListIndex
    End Interface

    ''' <summary>The children of a destination item.</summary>
    Public Class ItemListIndex
        Inherits List(Of IImportSource)
    End Class

    ''' <summary>A document type the shell knows (the dialog caches the types of the files it lists), or a destination entry.</summary>
    Public Class IconEntry
        Public Property Kind As Integer
        Public Property IsHidden As Boolean
        Public Property DisplayName As String
        Public Property Url As String
        Private ReadOnly _path As String
        Private ReadOnly _versions As SupportedVersions

        Public Sub New(ByVal path As String, ByVal versions As SupportedVersions)
            _path = path
            _versions = versions
        End Sub

        Public Function GetPath() As String
            Return _path
        End Function

        Public Function GetSupportedVersions() As SupportedVersions
            Return _versions
        End Function
    End Class

    ''' <summary>The file extensions a document type is known under.</summary>
    Public Class SupportedVersions
        Inherits List(Of String)
    End Class

End Namespace

Namespace ImportSources

    ''' <summary>A file or folder of the destination web, by its address.</summary>
    Public Class WebItemSource
        Implements ImportModel.IImportSource

        Private ReadOnly _web As Pelvera.SharePoint.Remoting.SPWeb
        Private ReadOnly _url As String

        Public Sub New(ByVal web As Pelvera.SharePoint.Remoting.SPWeb, ByVal url As String)
            _web = web
            _url = url
        End Sub

        Public ReadOnly Property DisplayName As String Implements ImportModel.IImportSource.DisplayName
            Get
                Return _url.Substring(_url.TrimEnd("/"c).LastIndexOf("/"c) + 1)
            End Get
        End Property

        Public Function Exists() As Boolean Implements ImportModel.IImportSource.Exists
            If _web Is Nothing Then Return False
            Dim file As Pelvera.SharePoint.Remoting.SPFile = _web.GetFile(_url)
            If file IsNot Nothing AndAlso file.Exists Then Return True
            Dim folder As Pelvera.SharePoint.Remoting.SPFolder = _web.GetFolder(_url)
            Return folder IsNot Nothing AndAlso folder.Exists
        End Function

        Public Function Children() As ImportModel.ItemListIndex Implements ImportModel.IImportSource.Children
            Return New ImportModel.ItemListIndex()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Module WebItemRequests

        ''' <summary>The item of the web at an address.</summary>
        <Extension()>
        Public Function GetItemRequest(ByVal web As Pelvera.SharePoint.Remoting.SPWeb, ByVal url As String) As ImportModel.IImportSource
            Return New WebItemSource(web, url)
        End Function

    End Module

End Namespace
