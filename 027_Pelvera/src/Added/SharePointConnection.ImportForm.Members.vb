' The other version's items dialog (SharePointConnection.ImportForm, the twin of Dialogs.SelectItemsDialog): the types
' and members it names through hashed names and that no file holds, joined to what the twin reads – the task's items
' (010's ItemsToImport), the task's site (SiteDetails), the connected destination web (Pelvera.Dockit.Web over 032's
' SPWeb) and its libraries (SPList) – and the Add work and delegates the dialog calls but does not hold.
Imports System.Runtime.CompilerServices
Imports Pelvera.SharePoint.Remoting.UI

Namespace ImportModel

    ''' <summary>The holder of a task's settings, as ImportForm implements it (its opener sets the task).</summary>
    Public Interface ITaskSettingsForm
        Inherits ITaskSettingsOwner
    End Interface

End Namespace

Namespace ActivityExport

    ''' <summary>A holder of the connected destination web (ImportForm; the task wizard's pages hand it on).</summary>
    Public Interface IImportView
        Property Web As RemoteSiteModel.SiteDataResult
    End Interface

End Namespace

Namespace RemoteSiteModel

    ''' <summary>The connected destination web (032's SPWeb through Pelvera.Dockit.Web) under the names ImportForm calls.</summary>
    Public Class SiteDataResult
        Inherits Pelvera.Dockit.Web
        Implements IDisposable

        Private ReadOnly _site As Pelvera.SharePoint.Remoting.SPWeb

        Public Sub New(ByVal web As Pelvera.SharePoint.Remoting.SPWeb)
            MyBase.New(web)
            _site = web
        End Sub

        ''' <summary>The web's lists, each with its base type (1: document library).</summary>
        Public Function GetLists() As List(Of SharedItem)
            Return _site.Lists.Cast(Of Pelvera.SharePoint.Remoting.SPList)().Select(Function(list) New SharedItem(list, Url)).ToList()
        End Function

        ''' <summary>The library that holds a destination path of this web, or Nothing.</summary>
        Public Function Ifpm9(ByVal destinationPath As String) As LibraryFolder
            Dim path As Pelvera.Dockit.RemoteWeb = EnsureWeb(destinationPath)
            If Not path.TryGetList() Then Return Nothing
            Return New LibraryFolder(path.GetList())
        End Function

        ''' <summary>Nothing is held beyond the connected web, whose lists are read again on each call.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A list of the destination web.</summary>
    Public Class SharedItem
        Private ReadOnly _list As Pelvera.SharePoint.Remoting.SPList
        Private ReadOnly _library As Pelvera.Dockit.RemoteList

        Public Sub New(ByVal list As Pelvera.SharePoint.Remoting.SPList, ByVal webUrl As String)
            _list = list
            _library = New Pelvera.Dockit.RemoteList(list, webUrl)
        End Sub

        ''' <summary>The list's base type.</summary>
        Public Function __n44743630dc4ac83e8f128480() As Integer
            Return _list.BaseType
        End Function

        ''' <summary>Whether the list is hidden.</summary>
        Public Function IsHidden() As Boolean
            Return _list.Hidden
        End Function

        Public Function RpBinZ() As String
            Return _list.Title
        End Function

        ''' <summary>The list as a folder of the tree (its node's tag).</summary>
        Public Function RootFolder() As LibraryFolder
            Return New LibraryFolder(_library)
        End Function
    End Class

    ''' <summary>A library (or folder) of the destination web.</summary>
    Public Class LibraryFolder
        Implements IDisposable

        Public Sub New(ByVal library As Pelvera.Dockit.RemoteList)
            Me.Library = library
        End Sub

        Public ReadOnly Property Library As Pelvera.Dockit.RemoteList

        ''' <summary>Whether the library stands on the web.</summary>
        Public Function ObjectExists() As Boolean
            Return Library IsNot Nothing AndAlso Library.GetID() <> Guid.Empty
        End Function

        Public Function RpBinZ() As String
            Return Library.GetTitle()
        End Function

        ''' <summary>Its sub-folders: the stand-in's web model lists libraries, not their folders.</summary>
        Public Function GetSubFolders() As SubFolderList
            Return New SubFolderList()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A folder's sub-folders.</summary>
    Public Class SubFolderList
        Inherits List(Of LibraryFolder)
    End Class

End Namespace

Namespace DestinationTrees

    ''' <summary>
    ''' The destination tree of ImportForm: 032's SPTreeView under the other version's hashed names. The setters its
    ''' designer calls feed SPTreeView's properties (in the designer's order: EnableFolderCaching, EnumerationLevel,
    ''' LoadLibrariesOnly, RequestManager, RootUrl, SearchQuery, SearchServiceType, ShowByTitle, SubView,
    ''' UsePortalAreaHierarchy, ViewID, ViewQuery); the load call is its Load. Its nodes are SPTreeNode
    ''' (032 Added/SPTreeNode.DestinationTreeNode.vb).
    ''' </summary>
    Public Class DestinationTreeControl
        Inherits Pelvera.SharePoint.Remoting.UI.SPTreeView

        ''' <summary>The connection of the destination web (its request manager).</summary>
        Public Sub SetConnection(ByVal connection As Pelvera.Dockit.WebRequestManager)
            RequestManager = If(connection Is Nothing, Nothing, connection.Connection)
        End Sub

        Public Sub SetRootUrl(ByVal siteUrl As String)
            RootUrl = siteUrl
        End Sub

        Public Sub LoadTree()
            Load()
        End Sub

        Public Sub SetEnableFolderCaching(ByVal value As Boolean)
            EnableFolderCaching = value
        End Sub
        Public Sub SetEnumerationLevel(ByVal value As SPTreeNodeType)
            EnumerationLevel = value
        End Sub
        Public Sub SetLoadLibrariesOnly(ByVal value As Boolean)
            LoadLibrariesOnly = value
        End Sub
        Public Sub SetSearchQuery(ByVal value As Pelvera.SharePoint.Remoting.Search.Query)
            SearchQuery = value
        End Sub
        Public Sub SetSearchServiceType(ByVal value As Pelvera.SharePoint.Remoting.Search.SearchServiceType)
            SearchServiceType = value
        End Sub
        Public Sub SetShowByTitle(ByVal value As Boolean)
            ShowByTitle = value
        End Sub
        Public Sub SetSubView(ByVal value As SPListView)
            SubView = value
        End Sub
        Public Sub SetUsePortalAreaHierarchy(ByVal value As Boolean)
            UsePortalAreaHierarchy = value
        End Sub
        Public Sub SetViewId(ByVal value As Guid)
            ViewID = value
        End Sub
        Public Sub SetViewQuery(ByVal value As Pelvera.SharePoint.Remoting.SPQuery)
            ViewQuery = value
        End Sub
    End Class

End Namespace

Namespace AppEnvironmentHost

    Partial Public NotInheritable Class GridNativeHelper
        ''' <summary>The painting lock, as ImportForm names it around its Remove all.</summary>
        Public Shared Sub LockWindowPainting(ByVal handle As IntPtr)
            Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Sub
    End Class

End Namespace

Namespace SharePointConnection

    ''' <summary>The task's items and site under the names ImportForm calls.</summary>
    Friend Module ImportFormNames

        <Extension()>
        Public Function GetImportItems(ByVal task As ImportModel.ContentSource) As Pelvera.Dockit.Importing.Model.ItemsToImport
            Return task.ItemsToImport
        End Function

        <Extension()>
        Public Function GetContentTable(ByVal items As Pelvera.Dockit.Importing.Model.ItemsToImport) As DataTable
            Return items.ContentTable
        End Function

        <Extension()>
        Public Sub RemoveItem(ByVal items As Pelvera.Dockit.Importing.Model.ItemsToImport, ByVal sourcePath As String, ByVal destinationPath As String)
            items.Remove(sourcePath, destinationPath)
        End Sub

        <Extension()>
        Public Function GetSite(ByVal task As ImportModel.ContentSource) As Pelvera.Dockit.Importing.Model.SiteDetails
            Return task.Site
        End Function

        <Extension()>
        Public Function GetUrl(ByVal site As Pelvera.Dockit.Importing.Model.SiteDetails) As String
            Return site.URL
        End Function

    End Module

    Partial Public Class ImportForm

        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Auto)>
        Private Structure SHFILEINFO
            Public hIcon As IntPtr
            Public iIcon As Integer
            Public dwAttributes As UInteger
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
        End Structure

        ''' <summary>
        ''' The shell's file information without the shell (Mono has none), as the twin SelectItemsDialog reads it: the icon
        ''' of the file's type (&amp;H100 asked), else the system's; the type name of the file's extension ("TXT File"), or "File".
        ''' </summary>
        Private Shared Function SHGetFileInfo(ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As UInteger) As Integer
            If (uFlags And &H100UI) <> 0 Then
                psfi.hIcon = ShellFileTypes.TypeIcon(pszPath).Handle
            End If
            psfi.szTypeName = ShellFileTypes.TypeName(pszPath)
            Return 1
        End Function

        ''' <summary>The icon's handle is the managed icon's, released with it.</summary>
        Private Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
            Return True
        End Function

        Private Delegate Sub ClearNodeNodes()
        Private Delegate Function AddNodeTree(ByVal node As TreeNode) As Integer
        Private Delegate Function ResultDelegate(Of T)() As T
        Private Delegate Sub RefreshStatesCallback()
        Private Delegate Function AddItem(ByVal itemImage As Bitmap, ByVal sourcePath As String, ByVal destinationPath As String, ByVal check As Boolean, ByVal createTopLevelFolder As String, ByVal folderTraversal As String, ByVal type As String, ByRef contentSize As Long, ByVal listID As String, ByVal listTitle As String, ByVal personalSite As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As Boolean

        ''' <summary>
        ''' The Add work (its process, started by Add): the selected source folder or file – the tree's selected node, or
        ''' the list's selected items when the list had the focus – goes into the task's items under the destination
        ''' URL, with the library of the selected destination node (or the library of the typed URL).
        ''' </summary>
        Private Sub AddImportingFolderstoGrid()
            Dim destinationPath As String = CStr(Me.Invoke(New ResultDelegate(Of String)(Function() DestinationURLTextBox.Text.Trim())))
            If Not ValidateSourcePath(destinationPath) Then Return
            Dim library As Pelvera.Dockit.RemoteList = Nothing
            Dim typed As RemoteSiteModel.LibraryFolder = _web.Ifpm9(destinationPath)
            If typed IsNot Nothing Then library = typed.Library
            Dim listID As String = If(library Is Nothing, String.Empty, library.GetID().ToString())
            Dim listTitle As String = If(library Is Nothing, String.Empty, library.GetTitle())
            Dim sources As New List(Of String)
            If sourceFocused OrElse SourceListView.SelectedItems.Count = 0 Then
                Dim node As TreeNode = CType(Me.Invoke(New ResultDelegate(Of TreeNode)(Function() SourceTreeView.SelectedNode)), TreeNode)
                If node IsNot Nothing AndAlso node.Tag IsNot Nothing AndAlso CStr(node.Tag) <> String.Empty Then sources.Add(CStr(node.Tag))
            Else
                For Each item As ListViewItem In SourceListView.SelectedItems
                    If item.Tag IsNot Nothing AndAlso CStr(item.Tag) <> String.Empty Then sources.Add(CStr(item.Tag))
                Next
            End If
            Dim failed As New List(Of String)
            Me.Invoke(New ResultDelegate(Of Object)(Function()
                                                        ItemsToImportGrid.DataSource = Nothing
                                                        Return Nothing
                                                    End Function))
            For Each source As String In sources
                Dim isFolder As Boolean = System.IO.Directory.Exists(source)
                If Not isFolder AndAlso Not System.IO.File.Exists(source) Then
                    failed.Add(source)
                    Continue For
                End If
                Dim size As Long = 0
                Dim icon As Bitmap = GetImage(source).ToBitmap()
                If Not CBool(Me.Invoke(New AddItem(AddressOf _taskSettings.ItemsToImport.Add), icon, source, destinationPath, False,
                        If(isFolder, My.Resources.ClientCollectionValue, My.Resources.ServerCollectionValue),
                        If(isFolder, My.Resources.filesystemFolderCollectionName, My.Resources.filesystemFileCollectionName),
                        My.Resources.default_NotImplemented, size, listID, listTitle, String.Empty, processStatusUpdater)) Then
                    failed.Add(source)
                End If
            Next
            If failed.Count > 0 Then
                Me.Invoke(New ResultDelegate(Of DialogResult)(Function() MessageBox.Show(String.Join(Environment.NewLine, failed), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)))
            End If
        End Sub

    End Class

End Namespace
