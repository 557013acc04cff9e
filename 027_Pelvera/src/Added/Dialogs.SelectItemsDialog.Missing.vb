' The item-selection dialog's (Pelvera/Dockit/UIManagement/Dialogs/SelectItemsDialog) half that no file of the first
' commit holds, written from what its five halves and its designer call: its task settings and web, the names of its
' processes and nodes, the icon and file-type helpers (managed: Mono has no shell), the totals of the items chosen, and the
' constants, enums and resource names its halves read (texts are placeholders: their own names). The destination
' tree (DestinationTreeView over the Repositories.Sharepoint.Management views) is written beside it, with the settings
' the dialog's designer sets; the destination web and its libraries are 032's connected SPWeb and its SPLists.
Imports System.Runtime.InteropServices
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Dockit.UIManagement

    ''' <summary>A holder of the connected destination web (the dialog and the task navigators).</summary>
    Public Interface ISPSite
        Property Web As Pelvera.Dockit.Web
    End Interface

    ''' <summary>The dialog's destination tree: the site tree of the task's destination.</summary>
    Public Class DestinationTreeView
        Inherits Repositories.Sharepoint.Management.Views.SharepointDomainView
    End Class

End Namespace

Namespace Pelvera.Dockit

    ''' <summary>
    ''' The destination web of a task: 032's connected web (SPWeb, as HttpRequestManager.Connect hands it out) under the
    ''' names the dialog calls: its address, its connection and its libraries.
    ''' </summary>
    Public Class Web
        Private ReadOnly _web As Pelvera.SharePoint.Remoting.SPWeb

        Public Sub New(ByVal web As Pelvera.SharePoint.Remoting.SPWeb)
            _web = web
            RequestManager = New WebRequestManager(Me, web.RequestManager)
        End Sub

        Public ReadOnly Property Url As String
            Get
                Return _web.Url
            End Get
        End Property

        Public ReadOnly Property RequestManager As WebRequestManager

        ''' <summary>The web's libraries (its lists of the document library base type).</summary>
        Public ReadOnly Property Lists As List(Of RemoteList)
            Get
                Return _web.Lists.Cast(Of Pelvera.SharePoint.Remoting.SPList)().Where(Function(list) list.BaseType = 1).
                    Select(Function(list) New RemoteList(list, Url)).ToList()
            End Get
        End Property

        ''' <summary>The web as seen from a destination path below it (the path's library is looked up in it).</summary>
        Public Function EnsureWeb(ByVal destinationPath As String) As RemoteWeb
            Return New RemoteWeb(Me, destinationPath)
        End Function
    End Class

    ''' <summary>The connection of a destination web: the request manager that connected it.</summary>
    Public Class WebRequestManager
        Private ReadOnly _web As Web

        Public Sub New(ByVal web As Web, ByVal connection As Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager)
            _web = web
            Me.Connection = connection
        End Sub

        Public ReadOnly Property Connection As Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager

        ''' <summary>The web that holds a file's URL (this connection's web), or Nothing with the reason.</summary>
        Public Function GetFileObject(ByVal fileUrl As String, ByRef errorMessage As String, ByVal state As Object) As Web
            If fileUrl.StartsWith(_web.Url, StringComparison.OrdinalIgnoreCase) Then Return _web
            errorMessage = fileUrl
            Return Nothing
        End Function
    End Class

    ''' <summary>A library of a destination web (032's SPList) under the names the dialog calls.</summary>
    Public Class RemoteList
        Private ReadOnly _list As Pelvera.SharePoint.Remoting.SPList
        Private ReadOnly _webUrl As String

        Public Sub New(ByVal list As Pelvera.SharePoint.Remoting.SPList, ByVal webUrl As String)
            _list = list
            _webUrl = webUrl
        End Sub

        ''' <summary>The library's address: its absolute URL, or its folder on the web's server where the lists' reply gave only that.</summary>
        Public ReadOnly Property Url As String
            Get
                If Not String.IsNullOrEmpty(_list.AbsoluteUrl) Then Return _list.AbsoluteUrl
                If String.IsNullOrEmpty(_list.OriginalServerRelativeUrl) Then Return Nothing
                Return New Uri(_webUrl).GetLeftPart(UriPartial.Authority) & _list.OriginalServerRelativeUrl
            End Get
        End Property

        Public Function GetTitle() As String
            Return _list.Title
        End Function

        Public Function GetID() As Guid
            Return _list.ID
        End Function
    End Class

    ''' <summary>A destination path of a web: the library that holds it.</summary>
    Public Class RemoteWeb
        Private ReadOnly _web As Web
        Private ReadOnly _path As String
        Private _list As RemoteList

        Public Sub New(ByVal web As Web, ByVal destinationPath As String)
            _web = web
            _path = destinationPath
        End Sub

        ''' <summary>Finds the library whose address the path starts with.</summary>
        Public Function TryGetList() As Boolean
            _list = _web.Lists.Where(Function(list) Not String.IsNullOrEmpty(list.Url) AndAlso _path.StartsWith(list.Url, StringComparison.OrdinalIgnoreCase)).
                OrderByDescending(Function(list) list.Url.Length).FirstOrDefault()
            Return _list IsNot Nothing
        End Function

        Public Function GetList() As RemoteList
            Return _list
        End Function
    End Class

End Namespace

Namespace Pelvera.Dockit.Repositories.Sharepoint.Management

    ''' <summary>The web node of the domain view (the root: the destination web).</summary>
    Public Class SharepointWebModelNode
        Inherits Pelvera.Dockit.UIManagement.Dialogs.SharePointTreeNode
    End Class

End Namespace

Namespace Pelvera.Dockit.Repositories.Sharepoint.Management.Views

    ''' <summary>
    ''' The domain view of a SharePoint site: the destination web (SitePath, as its connection hands it in) as the root,
    ''' its libraries below it, each node with its address, id and site. The other settings are the ones the dialog's
    ''' designer sets.
    ''' </summary>
    Public Class SharepointDomainView
        Inherits System.Windows.Forms.TreeView

        Public Property AdminCenterUrl As String
        Public Property EnableCheckBoxes As Boolean
        Public Property FilterNodeType As Pelvera.SharePoint.Remoting.UI.SPTreeNodeType
        Public Property IncludeSubSites As Boolean
        Public Property IsMultiSelect As Boolean
        Public Property IsReadOnly As Boolean
        Public Property LazyLoading As Boolean
        Public Property LoadLists As Boolean
        Public Property PageSize As Integer
        Public Property ParentUrl As String
        Public Property Password As String
        Public Property ProxySettings As System.Net.IWebProxy
        Public Property RetryCount As Integer
        Public Property RootSiteUrl As String
        Public Property SearchContext As Object
        Public Property SearchFilter As String
        Public Property SearchServiceType As Pelvera.SharePoint.Remoting.Search.SearchServiceType
        Public Property selectedSiteList As List(Of String) = New List(Of String)
        Public Property ShowCheckBoxes As Boolean
        Public Property SPConnection As Object
        Public Property UseDefaultCredentials As Boolean
        Public Property WebId As Guid
        Public Property WebServiceProxy As Object
        Public Property NetworkCredentialsManager As Pelvera.Dockit.WebRequestManager
        Public Property SiteUrl As String
        Public Property SitePath As Pelvera.Dockit.Web
        Public Property UserColumnCollection As List(Of String) = New List(Of String)
        Public Property WebApplicationName As String

        ''' <summary>The view itself (the dialog sets the admin centre through it).</summary>
        Public ReadOnly Property SharepointDomainView As SharepointDomainView
            Get
                Return Me
            End Get
        End Property

        ''' <summary>Builds the tree: the web at SiteUrl and, when LoadLists is set, its libraries.</summary>
        Public Sub LoadDomainView()
            Nodes.Clear()
            CheckBoxes = ShowCheckBoxes AndAlso EnableCheckBoxes
            If String.IsNullOrEmpty(SiteUrl) Then Return
            Dim root As New SharepointWebModelNode() With {.Text = SiteUrl, .Url = SiteUrl, .Site = SiteUrl,
                .Type = Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SecurableObjectType.Web}
            LoadNodes(root)
            Nodes.Add(root)
        End Sub

        ''' <summary>Fills a node with its children: the web node with its libraries, when LoadLists is set.</summary>
        Public Sub LoadNodes(ByVal node As TreeNode)
            Dim web As Pelvera.Dockit.UIManagement.Dialogs.SharePointTreeNode = TryCast(node, Pelvera.Dockit.UIManagement.Dialogs.SharePointTreeNode)
            If web Is Nothing OrElse web.Type <> Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SecurableObjectType.Web Then Return
            If SitePath IsNot Nothing AndAlso LoadLists Then
                For Each list As Pelvera.Dockit.RemoteList In SitePath.Lists
                    node.Nodes.Add(New Pelvera.Dockit.UIManagement.Dialogs.SharePointTreeNode() With {.Text = list.GetTitle(), .Url = list.Url,
                        .ItemID = list.GetID(), .Site = SiteUrl, .Type = Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SecurableObjectType.List})
                Next
            End If
        End Sub

    End Class

End Namespace

Namespace Pelvera.Dockit.UIManagement.Dialogs

    ''' <summary>A node of the destination tree: a site, list, folder or file and its address.</summary>
    Public Class SharePointTreeNode
        Inherits TreeNode

        Public Property Type As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SecurableObjectType
        Public Property ItemID As Guid
        Public Property Url As String
        Public Property Site As String

        Public Function GetUrl() As String
            Return Url
        End Function

        Public Function GetSite() As String
            Return Site
        End Function
    End Class

    ''' <summary>Application-wide names the dialog logs and starts its processes under.</summary>
    Public NotInheritable Class FrameworkConstants
        Public Const ApplicationName As String = NameOf(ApplicationName)
        Public Const ProcessLoadSource As String = NameOf(ProcessLoadSource)
    End Class

    ''' <summary>The level the dialog's errors are logged with.</summary>
    Public NotInheritable Class ErrorSeverityLevel
        Public Const Low As String = NameOf(Low)
        Public Const Middle As String = NameOf(Middle)
        Public Const High As String = NameOf(High)
    End Class

    ''' <summary>The dialog's node kinds, number formats and log texts (placeholders: their own names).</summary>
    Public NotInheritable Class DockitConstants
        Public Const ADDINGLISTVIEWITEM As String = NameOf(ADDINGLISTVIEWITEM)
        Public Const BYPASSINGERROR As String = NameOf(BYPASSINGERROR)
        Public Const ByPassing As String = NameOf(ByPassing)
        Public Const ClassFolder As String = NameOf(ClassFolder)
        Public Const ClassShare As String = NameOf(ClassShare)
        Public Const ConnectionerrorMessage As String = NameOf(ConnectionerrorMessage)
        Public Const ConstFolder As String = NameOf(ConstFolder)
        Public Const ConstLoading As String = NameOf(ConstLoading)
        Public Const DestinationCreationErrorTitle As String = NameOf(DestinationCreationErrorTitle)
        Public Const DockitFavorites As String = NameOf(DockitFavorites)
        Public Const Domain As String = NameOf(Domain)
        Public Const ErrorMesageGetFileType As String = NameOf(ErrorMesageGetFileType)
        Public Const ErrorMeassageTitle2 As String = NameOf(ErrorMeassageTitle2)
        Public Const ErrorMessageforFile As String = NameOf(ErrorMessageforFile)
        Public Const ErrorMessageforGettingLibraries As String = NameOf(ErrorMessageforGettingLibraries)
        Public Const ErrorMessageTitle As String = NameOf(ErrorMessageTitle)
        Public Const Favorites As String = NameOf(Favorites)
        Public Const File_Size As String = NameOf(File_Size)
        Public Const FloatingNumberFormat As String = NameOf(FloatingNumberFormat)
        Public Const ItemNotProcess As String = NameOf(ItemNotProcess)
        Public Const LessthanOneByte_FileSize As String = NameOf(LessthanOneByte_FileSize)
        Public Const LoadingDirectoryError As String = NameOf(LoadingDirectoryError)
        Public Const LoadSubDirectoriesErrorMessageTitle As String = NameOf(LoadSubDirectoriesErrorMessageTitle)
        Public Const PARENDDIRECTORY As String = NameOf(PARENDDIRECTORY)
        Public Const [Public] As String = NameOf([Public])
        Public Const Server As String = NameOf(Server)
        Public Const ServerPath As String = NameOf(ServerPath)
        Public Const Share As String = NameOf(Share)
        Public Const ShareIcon As String = NameOf(ShareIcon)
        Public Const SubdirectoryProcess As String = NameOf(SubdirectoryProcess)
        Public Const UnknownFileFormat As String = NameOf(UnknownFileFormat)
        Public Const User As String = NameOf(User)
    End Class

    ''' <summary>The dialog's log calls with an event type (its other version's writer): logged with the type's name.</summary>
    Friend Module ErrorLogWriterEventTypes
        <System.Runtime.CompilerServices.Extension()>
        Public Function WriteToLog(ByVal writer As IErrorLogWriter, ByVal moduleName As String, ByVal eventType As TraceEventType, ByVal errorMessage As Object) As Boolean
            Return writer.WriteToLog(moduleName, eventType.ToString(), errorMessage)
        End Function
    End Module

    Partial Public Class SelectItemsDialog

        Private Delegate Function AddItem(ByVal itemImage As Bitmap, ByVal sourcePath As String, ByVal destinationPath As String, ByVal check As Boolean, ByVal createTopLevelFolder As String, ByVal folderTraversalOption As String, ByVal type As String, ByRef contentSize As Long, ByVal listId As String, ByVal listTitle As String, ByVal personalSite As String, ByVal updater As ProcessStatusUpdater) As Boolean
        Private Delegate Sub GeneralCallBack()
        Private Delegate Sub NotAddedfilesDialog()

        ' The processes the dialog runs under its status updater (ShowProcessStatusDialog → processStatusUpdater_ProcessStart).
        Private Const ProcessLoadSource As String = FrameworkConstants.ProcessLoadSource
        Private Const ProcessLoadDestination As String = NameOf(ProcessLoadDestination)
        Private Const ProcessAddItemsToImport As String = NameOf(ProcessAddItemsToImport)
        Private Const ProcessRemoveItemsFromImport As String = NameOf(ProcessRemoveItemsFromImport)
        Private Const ProcessAlterMovePolicy As String = NameOf(ProcessAlterMovePolicy)
        Private Const ProcessAlterKeepPolicy As String = NameOf(ProcessAlterKeepPolicy)
        Private Const ProcessCalculateTargetFields As String = NameOf(ProcessCalculateTargetFields)
        Private Const ProcessCalculateTotalCount As String = NameOf(ProcessCalculateTotalCount)
        Private Const ProcessThumbnailImage As String = NameOf(ProcessThumbnailImage)
        Private Const ProcessFetchImages As String = NameOf(ProcessFetchImages)

        ' Root nodes of the source tree (names) and the image key of a node's placeholder child.
        Private Const DockitFavoritesNodeName As String = DockitConstants.DockitFavorites
        Private Const MyComputerNodeName As String = NameOf(MyComputerNodeName)
        Private ReadOnly ComputerNodeName As String = Environment.MachineName
        Private ReadOnly Property DummyNodeKey As String
            Get
                Return bo.uh()
            End Get
        End Property
        ''' <summary>The image key of the placeholder child that gives a folder node its expand sign.</summary>
        Private ReadOnly Property Image As String
            Get
                Return DummyNodeKey
            End Get
        End Property

        ''' <summary>
        ''' The grid column of an item's details as the run counts them (its size; the files and folders columns beside
        ''' it): ContentSize, the column the dialog fills with SetDataValues and hides while items are chosen.
        ''' </summary>
        Private Const ExecutionDetails As String = "ContentSize"

        ' The shell's file information (GetFileType).
        Private Const MAX_PATH As Integer = 260
        Private Const FILE_ATTRIBUTE_NORMAL As Integer = &H80

        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
        Private Structure SHFILEINFO1
            Public hIcon As IntPtr
            Public iIcon As Integer
            Public dwAttributes As UInteger
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MAX_PATH)> Public szDisplayName As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
        End Structure

        ''' <summary>
        ''' The file information GetFileType asks for, without the shell (Mono has none): the type name of the file's
        ''' extension as the shell names a type it has no entry for ("TXT File"), or "File".
        ''' </summary>
        Private Shared Function SHGetFileInfo(ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO1, ByVal cbFileInfo As Integer, ByVal uFlags As UInteger) As Integer
            Dim extension As String = IO.Path.GetExtension(pszPath).TrimStart("."c).ToUpperInvariant()
            psfi.szTypeName = If(extension.Length = 0, "File", extension & " File")
            Return 1
        End Function

        Private m_TaskSettings As Pelvera.Dockit.Importing.Model.TaskSettings
        Private _Web As Pelvera.Dockit.Web
        ''' <summary>Shown on the form's thread when a drive is not ready.</summary>
        Private delRetry As GeneralCallBack = AddressOf ShowDriveNotReady

        Public Property Tasksettings As Pelvera.Dockit.Importing.Model.TaskSettings Implements Pelvera.Dockit.Importing.Model.IFilesystemImporttoLibrary.Tasksettings
            Get
                Return m_TaskSettings
            End Get
            Set(value As Pelvera.Dockit.Importing.Model.TaskSettings)
                m_TaskSettings = value
            End Set
        End Property

        Public Property Web As Pelvera.Dockit.Web Implements ISPSite.Web
            Get
                Return _Web
            End Get
            Set(value As Pelvera.Dockit.Web)
                _Web = value
            End Set
        End Property

        ''' <summary>
        ''' Closing stops the enumeration (DoEnumeration does nothing until the dialog is shown again) and keeps the
        ''' loaded trees: a later Shown of the same dialog rebuilds them only when IsDirty is set again.
        ''' </summary>
        Private Sub SelectItemsDialog_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
            _canEnumerateNodes = False
            IsDirty = False
        End Sub

        ''' <summary>F5 reloads the selected node of the tree that has the focus (KeyPreview brings every key here).</summary>
        Private Sub SelectItemsDialog_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
            Try
                If e.KeyCode = Keys.F5 Then
                    If SourceTreeView.Focused Then
                        Reload(SourceTreeView.SelectedNode)
                    ElseIf DestinationTreeView.Focused Then
                        ' The enumeration drops the reloaded node's placeholder and loads source nodes only, as the
                        ' twin ImportForm's destination tree reloads itself: the tree fills the node again.
                        Reload(DestinationTreeView.SelectedNode)
                        If DestinationTreeView.SelectedNode IsNot Nothing Then DestinationTreeView.LoadNodes(DestinationTreeView.SelectedNode)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.DMS.Constants.MODULE_NAME, NameOf(SelectItemsDialog_KeyUp), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Showing the dialog starts the enumeration; a new (or dirty) dialog first builds the source tree's roots
        ''' (desktop, My Computer, network, favourites: each with a placeholder child, filled when it is enumerated)
        ''' and loads the destination tree. The task's chosen items are then bound and their total shown.
        ''' </summary>
        Private Sub SelectItemsDialog_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            _canEnumerateNodes = True
            handleAvailable = True
            If IsDirty OrElse SourceTreeView.Nodes.Count = 0 Then
                IsDirty = False
                SourceTreeView.Nodes.Clear()
                AddSourceRoot(bo.to(), My.Resources.Desktop, bo.to())
                AddSourceRoot(MyComputerNodeName, MyComputerNodeName, bo.ub())
                AddSourceRoot(bo.tr(), bo.tr(), bo.tr())
                AddSourceRoot(DockitFavoritesNodeName, DockitFavoritesNodeName, bo.yd())
                LoadDestination()
            End If
            ShowDataGridvalues()
            CalculateAndDisplay()
        End Sub

        ''' <summary>Adds the selected source items to the task, under the destination typed or chosen.</summary>
        Private Sub Add_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Add_Button.Click
            ShowProcessStatusDialog(SourceTreeView.SelectedNode, ProcessAddItemsToImport)
        End Sub

        ''' <summary>Removes every chosen item from the task.</summary>
        Private Sub btnRemoveAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveAll.Click
            ShowProcessStatusDialog(Nothing, ProcessRemoveItemsFromImport)
        End Sub

        ''' <summary>Counts the size of the chosen items again.</summary>
        Private Sub ButtonRecalculate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonRecalculate.Click
            ShowProcessStatusDialog(Nothing, ProcessCalculateTotalCount)
        End Sub

        Private Sub AddSourceRoot(ByVal name As String, ByVal text As String, ByVal imageKey As String)
            Dim root As TreeNode = SourceTreeView.Nodes.Add(name, text, imageKey, imageKey)
            root.Nodes.Add(Nothing, DockitConstants.ConstLoading, DummyNodeKey, DummyNodeKey)
        End Sub

        ''' <summary>Tells that some items could not be added (AddItemsToImport, on the form's thread).</summary>
        Private Sub GetDialogResult()
            MessageBox.Show(Me, My.Resources.notAddedItemsMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Sub

        Private Sub ShowDriveNotReady()
            MessageBox.Show(Me, My.Resources.warningSelectDestinationText, My.Resources.warningCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

        ''' <summary>Whether the source tree is the shell's namespace (its root is the desktop).</summary>
        Private Function IsShellType() As Boolean
            Return SourceTreeView.Nodes.Count > 0 AndAlso SourceTreeView.Nodes(0).Text = My.Resources.Desktop
        End Function

        ''' <summary>The path of a known folder (the shell's folder id): "" without the shell; the callers' own paths take its place.</summary>
        Private Function GetKnownFolder(ByVal folderId As Guid) As String
            Return String.Empty
        End Function

        ''' <summary>The icon of a file or folder: the icon of the file's type, else the system's.</summary>
        Private Function GetIcon(ByVal path As String) As Icon
            Return ShellFileTypes.TypeIcon(path)
        End Function

        ''' <summary>Adds an icon to the source images under a key (once).</summary>
        Private Sub AddImage(ByVal key As String, ByVal icon As Icon)
            If Not imgSource.Images.ContainsKey(key) Then imgSource.Images.Add(key, icon)
        End Sub

        ''' <summary>
        ''' The folders of a Windows library (.library-ms): each location's path, and whether it is the default save
        ''' location.
        ''' </summary>
        Private Function GetLibraryFolderProperties(ByVal libraryFile As String) As Dictionary(Of String, Boolean)
            Dim folders As New Dictionary(Of String, Boolean)
            Dim document As New Xml.XmlDocument()
            document.Load(libraryFile)
            For Each location As Xml.XmlNode In document.GetElementsByTagName("simpleLocation")
                Dim url As Xml.XmlNode = location.Item("url")
                If url Is Nothing Then Continue For
                Dim isDefault As Boolean = location.ParentNode IsNot Nothing AndAlso location.ParentNode.Item("isDefaultSaveLocation") IsNot Nothing _
                    AndAlso location.ParentNode.Item("isDefaultSaveLocation").InnerText = "true"
                folders(url.InnerText) = isDefault
            Next
            Return folders
        End Function

        ''' <summary>Shows the chosen items of the task in the grid.</summary>
        Private Sub ShowDataGridvalues()
            If ItemsToImportGrid.InvokeRequired Then
                ItemsToImportGrid.Invoke(New GeneralCallBack(AddressOf ShowDataGridvalues))
                Return
            End If
            ItemsToImportGrid.AutoGenerateColumns = False
            ' The designer binds the columns to another version's names (SourceData, DestinationData …); the task's
            ' items table (010 ItemsToImport) names its columns after Res, and the twin ImportForm's grid binds to those.
            SNo.DataPropertyName = Pelvera.Dockit.Importing.Model.Res.COL_ORDER_INDEX
            ImgColumn.DataPropertyName = Pelvera.Dockit.Importing.Model.Res.COL_ITEM_IMAGE
            SourceDataGridViewColumn.DataPropertyName = Pelvera.Dockit.Importing.Model.Res.COL_SOURCE_PATH
            DestinationDataGridViewColumn.DataPropertyName = Pelvera.Dockit.Importing.Model.Res.COL_DESTINATION_PATH
            DisplaySize.DataPropertyName = Pelvera.Dockit.Importing.Model.Res.COL_CONTENT_SIZE
            CreateRootFolder.DataPropertyName = Pelvera.Dockit.Importing.Model.Res.COL_CREATE_TOP_LEVEL_FOLDER
            FolderTraversalDataGridViewColumn.DataPropertyName = Pelvera.Dockit.Importing.Model.Res.COL_FOLDER_OPTION
            Traversal.DataPropertyName = Pelvera.Dockit.Importing.Model.Res.COL_TYPE
            ContentSize.DataPropertyName = Pelvera.Dockit.Importing.Model.Res.COL_CONTENT_SIZE
            Files.DataPropertyName = Pelvera.Dockit.Importing.Model.Res.COL_FILES_INFO
            Folders.DataPropertyName = Pelvera.Dockit.Importing.Model.Res.COL_FOLDERS_INFO
            ItemsToImportGrid.DataSource = m_TaskSettings.ItemsToImport.ContentTable
            EnableNavigationButtons()
        End Sub

        ''' <summary>Shows the total size of the chosen items.</summary>
        Private Sub CalculateAndDisplay()
            If TotalSizeToMigrateLabel.InvokeRequired Then
                TotalSizeToMigrateLabel.Invoke(New GeneralCallBack(AddressOf CalculateAndDisplay))
                Return
            End If
            TotalSizeToMigrateLabel.Text = FormatSize(_calculatedTotal)
            UsersCountLabel.Text = ItemsToImportGrid.Rows.Count.ToString()
        End Sub

        ''' <summary>A size in KB, as the source list shows a file's size.</summary>
        Private Function FormatSize(ByVal bytes As Long) As String
            Return Format(bytes / 1024, DockitConstants.FloatingNumberFormat) & DockitConstants.File_Size
        End Function

        ''' <summary>Counts the size of every chosen item again (the recalculate button).</summary>
        Private Sub CalculateTotal()
            Dim total As Long = 0
            Dim table As DataTable = m_TaskSettings.ItemsToImport.ContentTable
            Dim index As Integer = 0
            For Each row As DataRow In table.Rows
                If row.RowState = DataRowState.Deleted Then Continue For
                Dim files, folders As Integer
                Dim size As Long
                m_TaskSettings.ItemsToImport.GetContentValues(CStr(row(3)), CStr(row(6)), files, folders, size)
                total += size
                index += 1
                processStatusUpdater.OnProcessStatusUpdate(My.Resources.objectsidentified, CInt(index / table.Rows.Count * 100))
            Next
            _calculatedTotal = total
            CalculateAndDisplay()
        End Sub

        ''' <summary>Fills a row's size, files and folders columns (the files and folders only as asked).</summary>
        Private Sub SetDataValues(ByVal row As DataGridViewRow, ByVal showFiles As Boolean, ByVal showFolders As Boolean)
            Dim files, folders As Integer
            Dim size As Long
            m_TaskSettings.ItemsToImport.GetContentValues(CStr(row.Cells(SourceDataGridViewColumn.Index).Value), CStr(row.Cells(FolderTraversalDataGridViewColumn.Index).Value), files, folders, size)
            Me.Invoke(Sub()
                          row.Cells(ContentSize.Index).Value = FormatSize(size)
                          If showFiles Then row.Cells(Me.Files.Index).Value = files
                          If showFolders Then row.Cells(Me.Folders.Index).Value = folders
                      End Sub)
        End Sub

        ''' <summary>Asks the traversal options of the current row's folder and keeps them with the item.</summary>
        Private Sub UpdateFolderTraversalOption()
            Dim row As DataGridViewRow = ItemsToImportGrid.CurrentRow
            If row Is Nothing Then Return
            Using dialog As New FolderTraversalDialog()
                dialog.FolderTraversal = CStr(row.Cells(FolderTraversalDataGridViewColumn.Index).Value)
                dialog.CreateRootFolder = CStr(row.Cells(CreateRootFolder.Index).Value)
                If dialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    m_TaskSettings.ItemsToImport.ModifyOptions(CStr(row.Cells(SourceDataGridViewColumn.Index).Value), CStr(row.Cells(DestinationDataGridViewColumn.Index).Value), dialog.CreateRootFolder, dialog.FolderTraversal)
                    IsItemsModified = True
                End If
            End Using
        End Sub

        ''' <summary>The fields of the destination library (the target fields the mapping offers).</summary>
        Private Sub GetTargetFields(ByVal listTitle As String)
            _selectedTargetFields.Clear()
        End Sub

    End Class

End Namespace

Namespace Pelvera.DMS
    ''' <summary>The item-selection dialog's (and AddSpecificValue's) log, column and action names (placeholders: their own names).</summary>
    Partial Public Module Constants
        Public Const MODULE_NAME As String = NameOf(MODULE_NAME)
        Public Const COMMAND_ADD As String = NameOf(COMMAND_ADD)
        Public Const COLUMN_ICON As String = NameOf(COLUMN_ICON)
        Public Const COLUMN_PATH As String = NameOf(COLUMN_PATH)
        Public Const FUNCTION_FETCHIMAGES As String = NameOf(FUNCTION_FETCHIMAGES)
        Public Const FUNCTION_ADDITEMSTOIMPORT As String = NameOf(FUNCTION_ADDITEMSTOIMPORT)
        Public Const FUNCTION_DELETEROW As String = NameOf(FUNCTION_DELETEROW)
        Public Const FUNCTION_ISFIXEDDRIVE As String = NameOf(FUNCTION_ISFIXEDDRIVE)
        Public Const FUNCTION_REMOVEALLITEMSTOIMPORT As String = NameOf(FUNCTION_REMOVEALLITEMSTOIMPORT)
        Public Const FUNTION_REMOVEALLITEMSTOIMPORT As String = NameOf(FUNTION_REMOVEALLITEMSTOIMPORT)
        Public Const FilesystemImporttoLibraryImageKey_Drive As String = NameOf(FilesystemImporttoLibraryImageKey_Drive)
        Public Const FilesystemImporttoLibraryImageKey_CFSRoot As String = NameOf(FilesystemImporttoLibraryImageKey_CFSRoot)
        ' AddSpecificValue's preset action of a destination column.
        Public Const Remove As String = NameOf(Remove)
    End Module
End Namespace

Namespace My.Resources
    ''' <summary>The item-selection dialog's resource strings, not in the resource file (placeholders: their own names).</summary>
    Friend Module SelectItemsResources
        Friend ReadOnly ApplicationLink As String = NameOf(ApplicationLink)
        Friend ReadOnly ClientCollectionValue As String = NameOf(ClientCollectionValue)
        Friend ReadOnly Desktop As String = NameOf(Desktop)
        Friend ReadOnly File As String = NameOf(File)
        Friend ReadOnly IWshShell As String = NameOf(IWshShell)
        Friend ReadOnly MicrosoftWindowsStartMenu As String = NameOf(MicrosoftWindowsStartMenu)
        Friend ReadOnly MicrosoftWindowsStartMenuPrograms As String = NameOf(MicrosoftWindowsStartMenuPrograms)
        Friend ReadOnly ServerCollectionValue As String = NameOf(ServerCollectionValue)
        Friend ReadOnly ShellName As String = NameOf(ShellName)
        Friend ReadOnly ShellNodeName As String = NameOf(ShellNodeName)
        Friend ReadOnly TreeItems As String = NameOf(TreeItems)
        Friend ReadOnly colDrive As String = NameOf(colDrive)
        Friend ReadOnly colFilePath As String = NameOf(colFilePath)
        Friend ReadOnly colFileSize As String = NameOf(colFileSize)
        Friend ReadOnly colLastModified As String = NameOf(colLastModified)
        Friend ReadOnly colName As String = NameOf(colName)
        Friend ReadOnly colSite As String = NameOf(colSite)
        Friend ReadOnly colSize As String = NameOf(colSize)
        Friend ReadOnly colType As String = NameOf(colType)
        Friend ReadOnly [date] As String = NameOf([date])
        Friend ReadOnly default_NotImplemented As String = NameOf(default_NotImplemented)
        Friend ReadOnly filesystemDrive As String = NameOf(filesystemDrive)
        ' The traversal option an added file or folder gets (data: 010's ItemsToImport counts an item's size by it).
        Friend ReadOnly filesystemFileCollectionName As String = Pelvera.Dockit.Importing.Model.Res.TRAVERSAL_FILE
        Friend ReadOnly filesystemFolderCollectionName As String = Pelvera.Dockit.Importing.Model.Res.TRAVERSAL_ALL
        Friend ReadOnly filesystemFolderType As String = NameOf(filesystemFolderType)
        Friend ReadOnly itemsText As String = NameOf(itemsText)
        Friend ReadOnly loading As String = NameOf(loading)
        ' The image key of the placeholder child that a reloaded node gets: the one the enumeration takes for a placeholder.
        Friend ReadOnly loadingImageKey As String = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.uh()
        Friend ReadOnly notAddedItemsMessage As String = NameOf(notAddedItemsMessage)
        Friend ReadOnly objectsidentified As String = NameOf(objectsidentified)
        Friend ReadOnly reloadCommandConfirmationMessage As String = NameOf(reloadCommandConfirmationMessage)
        Friend ReadOnly reviewValidDestinaltinFolderMessage As String = NameOf(reviewValidDestinaltinFolderMessage)
        Friend ReadOnly rootNodeName As String = NameOf(rootNodeName)
        Friend ReadOnly size As String = NameOf(size)
        Friend ReadOnly text As String = NameOf(text)
        ' The separator the destination check strips from a path's end (data, not a text).
        Friend ReadOnly urlSeparator As String = "/"
        Friend ReadOnly warningCaption As String = NameOf(warningCaption)
        Friend ReadOnly warningSelectDestinationText As String = NameOf(warningSelectDestinationText)
    End Module
End Namespace
