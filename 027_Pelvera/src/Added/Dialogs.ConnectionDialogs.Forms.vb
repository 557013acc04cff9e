' The connection dialogs' own members that no file holds (Dialogs/SharePointConnectForm, Dialogs/FileBrowserForm) and
' the permission dialog FileBrowserForm opens from its grid (ActivityExport.ItemPermissionForm), written from their calls:
' - SharePointConnectForm: its connection field and the handler of its runner's summaries (dot, dou);
' - FileBrowserForm: the connection it holds as ActivityExport.ProjectSettings (its site), the delegates its loaders invoke on the trees, the shell's file information (SHFILEINFO/
'   SHGetFileInfo/DestroyIcon as ane/anf, without the shell: Mono has none – as ImportForm's), the Go work (AddImportingFolderstoGrid: the
'   local selection added to the task's items with the remote node's address as destination, as ImportForm adds its
'   selection), the task's site under the names it reads (provider, URL);
' - ActivityExport.ItemPermissionForm: an item's permission (five levels, gkb none … gkf, and whether it inherits its parent's), the
'   chosen level and inherit values back (ChosenLevel, InheritValue).
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports App.Wizard

Namespace Dialogs

    Partial Class SharePointConnectForm
        ''' <summary>The connection of the last OK.</summary>
        Private aby As ConnectionTypes.ClientConnection

        ''' <summary>The summary the OK handler starts with the site's context: dot (a migration activity) reads the
        ''' site's content into the folder, file, list and other names; dou its libraries' folders and files into the
        ''' site folder and file names.</summary>
        Private Sub SummaryTask_BackgroundTaskCompleted(ByVal sender As Object, ByVal e As ProgressEventArgs) Handles SummaryTask.BackgroundTaskCompleted
            Select Case e.ProcessName
                Case Strings2.dot()
                    FetchMoveSummary(CType(e.ProcessStartInfo()(0), ConnectionTypes.SiteContext))
                Case Strings2.dou()
                    FetchMoveFolderSummary(CType(e.ProcessStartInfo()(0), ConnectionTypes.SiteContext))
            End Select
        End Sub
    End Class

    ''' <summary>The task's site under the names FileBrowserForm reads.</summary>
    Friend Module FileBrowserFormNames

        <Extension()>
        Public Function GetProvider(ByVal site As Pelvera.Dockit.Importing.Model.SiteDetails) As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider
            Return site.Provider
        End Function

        <Extension()>
        Public Function GetUrl(ByVal site As Pelvera.Dockit.Importing.Model.SiteDetails) As String
            Return site.URL
        End Function

    End Module

    Partial Class FileBrowserForm

        ''' <summary>The connection the form holds (ActivityExport.ProjectSettings, as the page sets hold theirs): its site.</summary>
        Public Property Pending As DataConnections.DatabaseConnection Implements ActivityExport.ProjectSettings.Pending
            Get
                Return shareDirectory
            End Get
            Set(value As DataConnections.DatabaseConnection)
                shareDirectory = value
            End Set
        End Property

        Private Delegate Sub ClearNodesDelegate()
        Private Delegate Function AddNodeDelegate(ByVal node As TreeNode) As Integer
        Private Delegate Sub UpdateButtonsDelegate()
        Private Delegate Function ResultDelegate(Of T)() As T
        Private Delegate Function AddItem(ByVal itemImage As Bitmap, ByVal sourcePath As String, ByVal destinationPath As String, ByVal check As Boolean, ByVal createTopLevelFolder As String, ByVal folderTraversalOption As String, ByVal type As String, ByRef contentSize As Long, ByVal listID As String, ByVal listTitle As String, ByVal personalSite As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As Boolean

        Private Structure FileIconInfo
            Public hIcon As IntPtr
            Public iIcon As Integer
            Public dwAttributes As UInteger
            Public szDisplayName As String
            Public szTypeName As String
        End Structure

        ''' <summary>The shell's file information without the shell: the icon of the file's type (&amp;H100 asked), else
        ''' the system's; the type name of the file's extension ("TXT File"), or "File".</summary>
        Private Shared Function ane(ByVal path As String, ByVal attributes As Integer, ByRef info As FileIconInfo, ByVal size As Integer, ByVal flags As Integer) As Integer
            If (flags And &H100) <> 0 Then
                info.hIcon = ShellFileTypes.TypeIcon(path).Handle
            End If
            info.szTypeName = ShellFileTypes.TypeName(path)
            Return 1
        End Function

        ''' <summary>The icon's handle is the managed icon's, released with it.</summary>
        Private Shared Function anf(ByVal handle As IntPtr) As Boolean
            Return True
        End Function

        ''' <summary>Go: the local selection (the list's selected items, else the tree's selected folder) is added to the
        ''' task's items with the remote node's address as destination, in the library that holds it.</summary>
        Private Sub AddImportingFolderstoGrid()
            Dim destinationPath As String = CStr(Me.Invoke(New ResultDelegate(Of String)(Function() NameTextBox.Text.Trim())))
            Dim valid As Boolean = CBool(Me.Invoke(New ResultDelegate(Of Boolean)(Function() ValidateRemoteUrl(destinationPath))))
            If Not valid Then Return
            Dim library As DataConnections.LibraryFolder = shareDirectory.Ifpm9(destinationPath)
            Dim listID As String = If(library Is Nothing, String.Empty, library.Library.GetID().ToString())
            Dim listTitle As String = If(library Is Nothing, String.Empty, library.Library.GetTitle())
            Dim sources As List(Of String) = CType(Me.Invoke(New ResultDelegate(Of List(Of String))(AddressOf SelectedSources)), List(Of String))
            Dim items As Pelvera.Dockit.Importing.Model.ItemsToImport = dataService.Task.ItemsToImport
            Dim failed As New List(Of String)
            Me.Invoke(New ResultDelegate(Of Object)(Function()
                                                        ItemGrid.DataSource = Nothing
                                                        Return Nothing
                                                    End Function))
            For Each source As String In sources
                Dim isFolder As Boolean = System.IO.Directory.Exists(source)
                If Not isFolder AndAlso Not System.IO.File.Exists(source) Then
                    failed.Add(source)
                    Continue For
                End If
                Dim size As Long = 0
                Dim image As Bitmap = If(isFolder, SystemIcons.WinLogo, Icon.ExtractAssociatedIcon(source)).ToBitmap()
                If Not CBool(Me.Invoke(New AddItem(AddressOf items.Add), image, source, destinationPath, False,
                        If(isFolder, My.Resources.ClientCollectionValue, My.Resources.ServerCollectionValue),
                        If(isFolder, My.Resources.filesystemFolderCollectionName, My.Resources.filesystemFileCollectionName),
                        My.Resources.default_NotImplemented, size, listID, listTitle, String.Empty, taskRunner)) Then
                    failed.Add(source)
                End If
            Next
            If failed.Count > 0 Then
                Me.Invoke(New ResultDelegate(Of DialogResult)(Function() MessageBox.Show(String.Join(Environment.NewLine, failed), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)))
            End If
        End Sub

        Private Function SelectedSources() As List(Of String)
            Dim sources As New List(Of String)
            If localTreeFocused OrElse ItemList.SelectedItems.Count = 0 Then
                Dim node As TreeNode = LocalTree.SelectedNode
                If node IsNot Nothing AndAlso node.Tag IsNot Nothing AndAlso CStr(node.Tag) <> String.Empty Then sources.Add(CStr(node.Tag))
            Else
                For Each item As ListViewItem In ItemList.SelectedItems
                    If item.Tag IsNot Nothing AndAlso CStr(item.Tag) <> String.Empty Then sources.Add(CStr(item.Tag))
                Next
            End If
            Return sources
        End Function

    End Class

End Namespace

Namespace ApplicationHost

    Partial Public NotInheritable Class GridPaintSuspender
        ''' <summary>Locks painting of a window; IntPtr.Zero ends the lock (FileBrowserForm's name).</summary>
        Public Shared Sub LockWindowPainting(ByVal handle As IntPtr)
            Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Sub
    End Class

End Namespace

Namespace ActivityExport

    ''' <summary>An item's permission: one of five levels and whether the item inherits its parent's permissions.</summary>
    Public Class ItemPermissionForm
        Inherits Form

        Friend ReadOnly gkb As New RadioButton()
        Friend ReadOnly gkc As New RadioButton()
        Friend ReadOnly gkd As New RadioButton()
        Friend ReadOnly gke As New RadioButton()
        Friend ReadOnly gkf As New RadioButton()
        Friend ReadOnly InheritButton As New RadioButton()
        Friend ReadOnly NoInheritButton As New RadioButton()
        Private ReadOnly _levelPanel As New FlowLayoutPanel()
        Private ReadOnly _inheritPanel As New FlowLayoutPanel()

        ''' <summary>levelsEnabled False: the item's level is kept (only inheriting can be chosen).</summary>
        Public Sub New(Optional ByVal levelsEnabled As Boolean = True)
            Text = Strings2.cpo()
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False
            MaximizeBox = False
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            _levelPanel.FlowDirection = FlowDirection.TopDown
            _levelPanel.AutoSize = True
            _levelPanel.Enabled = levelsEnabled
            Dim levels As RadioButton() = {gkb, gkc, gkd, gke, gkf}
            Dim names As String() = {Strings2.cqc(), Strings2.cyq(), Strings2.cys(), Strings2.cyr(), Strings2.cyt()}
            For index As Integer = 0 To levels.Length - 1
                levels(index).Text = names(index)
                levels(index).AutoSize = True
                _levelPanel.Controls.Add(levels(index))
            Next
            gkb.Checked = True
            _inheritPanel.FlowDirection = FlowDirection.TopDown
            _inheritPanel.AutoSize = True
            InheritButton.Text = Strings2.cyp()
            InheritButton.AutoSize = True
            NoInheritButton.Text = Strings2.cqc()
            NoInheritButton.AutoSize = True
            _inheritPanel.Controls.Add(InheritButton)
            _inheritPanel.Controls.Add(NoInheritButton)
            Dim okButton As New Button() With {.Text = "OK", .DialogResult = DialogResult.OK}
            Dim cancel As New Button() With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim buttons As New FlowLayoutPanel() With {.AutoSize = True}
            buttons.Controls.Add(okButton)
            buttons.Controls.Add(cancel)
            Dim layout As New FlowLayoutPanel() With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True}
            layout.Controls.Add(_levelPanel)
            layout.Controls.Add(_inheritPanel)
            layout.Controls.Add(buttons)
            Controls.Add(layout)
            AcceptButton = okButton
            CancelButton = cancel
        End Sub

        ''' <summary>The chosen level (the value FileBrowserForm compares its grid's permission cell with).</summary>
        Public ReadOnly Property ChosenLevel As String
            Get
                If gkc.Checked Then Return Strings2.cyq()
                If gkd.Checked Then Return Strings2.cys()
                If gke.Checked Then Return Strings2.cyr()
                If gkf.Checked Then Return Strings2.cyt()
                Return Strings2.cqc()
            End Get
        End Property

        ''' <summary>The inherit value: cyp when the item inherits its parent's permissions, else empty.</summary>
        Public ReadOnly Property InheritValue As String
            Get
                Return If(InheritButton.Checked, Strings2.cyp(), String.Empty)
            End Get
        End Property
    End Class

End Namespace
