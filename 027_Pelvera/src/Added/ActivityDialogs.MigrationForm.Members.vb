' The item-selection dialog of another version (ActivityDialogs/MigrationForm): what its halves call on the form and no
' half declares, written from the calls:
' - the delegates its halves marshal through, its container, its destination web's access (m_VActiveAutomation over
'   ILocalizable.Web) and its flag for listing subfolders;
' - its constants: where a sibling half fills the same slot through the string table, the constant is that call
'   (UpdateTotalSizeLabel = UpdateTotalSizeLabel2); the others are placeholders (their own names); the grid's columns
'   are the designer's columns by name;
' - the members its halves call and no half holds: an item row's counts (UpdateItemRow, as its RowMigrationWorker
'   measures a row), the total size, the import options of a row (the traversal dialog the built dialog opens), the
'   source-path lookup, the computer and shortcut nodes, the list of a node's children;
' - the shell's file information and known folders (managed: Mono has no shell32).
Imports System.Runtime.InteropServices
Imports Pelvera.Windows.Application.Logging

Namespace ActivityDialogs

    Partial Public Class MigrationForm

        Private Delegate Sub RefreshDelegate()
        Private Delegate Sub VoidAction()
        Private Delegate Sub ClearNodesDelegate()
        Private Delegate Function AddNodeDelegate(ByVal node As TreeNode) As Integer
        Private Delegate Function ResultCallback(Of T)() As T

        Private components As System.ComponentModel.IContainer

        ''' <summary>Whether a node's loaders also list the subfolders of what they load.</summary>
        Private enumerateSubFolders As Boolean = False

        ''' <summary>The access of the destination web the dialog is handed (Web); Nothing without one.</summary>
        Private ReadOnly Property m_VActiveAutomation As ShellCacheAccess
            Get
                Return ShellCacheAccess.ForWeb(Web)
            End Get
        End Property

        ' The size label's text, number format and empty size: the string-table calls of the same slots in
        ' UpdateTotalSizeLabel2.
        Private Shared ReadOnly TotalNumberAndSizeOfSourceItemsLabelText As String = TaskWizard.ResourceStrings.drg()
        Private Shared ReadOnly numberformat As String = TaskWizard.ResourceStrings.Γ()
        Private Shared ReadOnly ZeroBytes As String = TaskWizard.ResourceStrings.Η()
        ''' <summary>The size of an item not measured yet (a number: the sizes are added up).</summary>
        Private Const New0Bytes As String = "0"

        ' The grid's columns, by the designer's names.
        Private Shared ReadOnly DestinationColumn As String = TaskWizard.ResourceStrings.DestinationDataGridViewColumnName()
        Private Shared ReadOnly FileCountColumn As String = TaskWizard.ResourceStrings.FilesKey()
        Private Shared ReadOnly FolderCountColumn As String = TaskWizard.ResourceStrings.FoldersKey()
        Private Shared ReadOnly ItemSummaryColumn As String = TaskWizard.ResourceStrings.DisplaySizeName()
        Private Shared ReadOnly ItemTypeColumn As String = TaskWizard.ResourceStrings.ImgColumnName()

        ''' <summary>The size column of the grid (the bytes of an item).</summary>
        Private NotInheritable Class FileSizeColumns
            Private Sub New()
            End Sub

            Public Shared ReadOnly ItemSizeBytes As String = TaskWizard.ResourceStrings.ContentSizeName()
        End Class

        ' Texts (placeholders: their own names).
        Private Const strProcessingDocument As String = NameOf(strProcessingDocument)
        Private Const ClickForViewCapabilitiesMessage As String = NameOf(ClickForViewCapabilitiesMessage)
        Private Const View_Destination_Credentials_Process As String = NameOf(View_Destination_Credentials_Process)
        Private Const CriticalLog As String = NameOf(CriticalLog)
        Private Const FailedAddItemsMessageLog As String = NameOf(FailedAddItemsMessageLog)
        Private Const MigrationWarningMessage As String = NameOf(MigrationWarningMessage)
        Private Const MigrationInfoMessage As String = NameOf(MigrationInfoMessage)
        Private Const MigrationCompletedMessage As String = NameOf(MigrationCompletedMessage)
        Private Const IconColumnName As String = NameOf(IconColumnName)
        Private Const ItemTypeColumnName As String = NameOf(ItemTypeColumnName)
        Private Const PopulateTableData As String = NameOf(PopulateTableData)
        Private Const PopulateTableDataIconError As String = NameOf(PopulateTableDataIconError)
        Private Const strDataTypeString As String = NameOf(strDataTypeString)
        Private Const strDataTypeDate As String = NameOf(strDataTypeDate)
        Private Const strDataTypeSize As String = NameOf(strDataTypeSize)
        Private Const FileSizeOfItems As String = NameOf(FileSizeOfItems)
        Private Const FileSizeOfSubItems As String = NameOf(FileSizeOfSubItems)
        Private Const NodeTagWarningMessage As String = NameOf(NodeTagWarningMessage)
        Private Const ProcessFailedMessage As String = NameOf(ProcessFailedMessage)
        Private Const ProcessErrorMessage As String = NameOf(ProcessErrorMessage)
        Private Const ItemSummaryFormat As String = NameOf(ItemSummaryFormat)

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then components.Dispose()
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        ''' <summary>
        ''' Measures an item row again (its files, folders and bytes; the total) on the form's thread, as the row's
        ''' worker does. The destination flags of the link column's process ask the same.
        ''' </summary>
        Private Sub UpdateItemRow(ByVal row As DataGridViewRow, ByVal isShelf As Boolean, ByVal isDestinationSearch As Boolean)
            Dim worker As New RowMigrationWorker()
            worker.Row = row
            worker.OwnerForm = Me
            If InvokeRequired Then
                Invoke(New VoidAction(AddressOf worker.ProcessRow))
            Else
                worker.ProcessRow()
            End If
        End Sub

        ''' <summary>The files, folders and bytes under an item's source (010's count of an item's content).</summary>
        Friend Sub CountImportItems(ByVal sourcePath As String, ByVal destinationPath As String, ByRef fileCount As Integer, ByRef folderCount As Integer, ByRef totalSize As Long)
            ImportData.GetInstance().CountContent(sourcePath, fileCount, folderCount, totalSize)
        End Sub

        ''' <summary>Replaces an item's old size with its new one in the total.</summary>
        Friend Sub UpdateRemainingSpace(ByVal oldSize As String, ByVal newSize As String)
            Dim oldBytes, newBytes As Long
            Long.TryParse(oldSize, oldBytes)
            Long.TryParse(newSize, newBytes)
            remainingSpace += newBytes - oldBytes
        End Sub

        Friend Function FormatFileSize(ByVal sizeText As String) As String
            Dim bytes As Long
            Long.TryParse(sizeText, bytes)
            Return FileSystemUtilities.FileUtilities.FormatSize(bytes)
        End Function

        ''' <summary>Clears the list of the source node's items.</summary>
        Private Sub ClearItemsView()
            If SourceListView.InvokeRequired Then
                SourceListView.Invoke(New VoidAction(AddressOf SourceListView.Items.Clear))
            Else
                SourceListView.Items.Clear()
            End If
        End Sub

        ''' <summary>Asks the traversal options of the current row's folder and keeps them with the item.</summary>
        Private Sub ShowImportOptions()
            Dim row As DataGridViewRow = ItemsToImportGrid.CurrentRow
            If row Is Nothing Then Return
            Using dialog As New Pelvera.Dockit.UIManagement.FolderTraversalDialog()
                dialog.FolderTraversal = CStr(row.Cells(FolderTraversalDataGridViewColumn.Index).Value)
                dialog.CreateRootFolder = CStr(row.Cells(CreateRootFolder.Index).Value)
                If dialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    ImportData.GetInstance().ModifyOptions(CStr(row.Cells(SourceDataGridViewColumn.Index).Value), CStr(row.Cells(DestinationDataGridViewColumn.Index).Value), dialog.CreateRootFolder, dialog.FolderTraversal)
                    isMigrating = True
                End If
            End Using
        End Sub

        ''' <summary>Selects the source node of the typed path: the deepest loaded node whose path it starts with, expanded.</summary>
        Private Sub LocateSourceNode()
            Dim path As String = SourcePathTextBox.Text.Trim().TrimEnd("\"c)
            If path.Length = 0 Then Return
            Dim found As TreeNode = FindSourceNode(SourceTreeView.Nodes, path)
            If found Is Nothing Then
                MessageBox.Show(String.Format(NodeTagWarningMessage, path), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            SourceTreeView.SelectedNode = found
            found.Expand()
            SourceTreeView.Focus()
        End Sub

        Private Shared Function FindSourceNode(ByVal nodes As TreeNodeCollection, ByVal path As String) As TreeNode
            For Each node As TreeNode In nodes
                Dim nodePath As String = TryCast(node.Tag, String)
                If Not String.IsNullOrEmpty(nodePath) AndAlso path.StartsWith(nodePath.TrimEnd("\"c), StringComparison.OrdinalIgnoreCase) Then
                    Dim deeper As TreeNode = FindSourceNode(node.Nodes, path)
                    Return If(deeper, node)
                End If
                If String.IsNullOrEmpty(nodePath) Then
                    Dim below As TreeNode = FindSourceNode(node.Nodes, path)
                    If below IsNot Nothing Then Return below
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>The computer node: its drives.</summary>
        Private Sub LoadComputerNode(ByVal computerNode As TreeNode, ByVal isEnumerateSubs As Boolean, ByVal targetListView As ListView)
            LoadDrives(computerNode, isEnumerateSubs, targetListView)
        End Sub

        ''' <summary>The shortcuts node: the user's folders.</summary>
        Private Sub LoadShortcutItems(ByVal shortcutsNode As TreeNode, ByVal isEnumerateSubs As Boolean, ByVal targetListView As ListView)
            SourceTreeView.Invoke(New ClearNodesDelegate(AddressOf shortcutsNode.Nodes.Clear))
            LoadFolderNodes(shortcutsNode)
            PopulateItemsList(shortcutsNode, targetListView)
        End Sub

        ''' <summary>Lists a node's children in the source list.</summary>
        Private Sub PopulateItemsList(ByVal parentNode As TreeNode, ByVal targetListView As ListView)
            If targetListView Is Nothing Then Return
            For Each child As TreeNode In parentNode.Nodes
                If String.Equals(child.ImageKey, TaskWizard.ResourceStrings.DummyImageKey(), StringComparison.Ordinal) Then Continue For
                Dim item As ListViewItem = targetListView.Items.Add(child.Text, child.ImageKey)
                item.Tag = child.Tag
            Next
        End Sub

        ' The shell's file information (GetFileIcon, GetFileTypeName) and known folders (GetKnownFolderPath).
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
        Private Structure SHFILEINFO
            Public hIcon As IntPtr
            Public iIcon As Integer
            Public dwAttributes As UInteger
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
        End Structure

        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
        Private Structure SHFILEINFO1
            Public hIcon As IntPtr
            Public iIcon As Integer
            Public dwAttributes As UInteger
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
        End Structure

        ''' <summary>The icon of a file (managed, without the shell): the icon associated with it, or the application icon.</summary>
        Private Shared Function SHGetFileInfo(ByVal pszPath As String, ByVal dwFileAttributes As UInteger, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As UInteger, ByVal uFlags As UInteger) As IntPtr
            Dim icon As Icon = Nothing
            If IO.File.Exists(pszPath) Then
                Try
                    icon = Icon.ExtractAssociatedIcon(pszPath)
                Catch ex As Exception
                    icon = Nothing
                End Try
            End If
            psfi.hIcon = If(icon, SystemIcons.Application).Handle
            Return New IntPtr(1)
        End Function

        ''' <summary>The type name of a file (managed, without the shell): its extension's type as the shell names one it has no entry for.</summary>
        Private Shared Function SHGetFileInfo(ByVal pszPath As String, ByVal dwFileAttributes As UInteger, ByRef psfi As SHFILEINFO1, ByVal cbFileInfo As Integer, ByVal uFlags As UInteger) As Integer
            Dim extension As String = IO.Path.GetExtension(pszPath).TrimStart("."c).ToUpperInvariant()
            psfi.szTypeName = If(extension.Length = 0, "File", extension & " File")
            Return 1
        End Function

        ''' <summary>The icons handed out above belong to their Icon objects; nothing is freed here.</summary>
        Private Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
            Return True
        End Function

        ''' <summary>Known folders are the shell's (none here): the lookup fails (E_FAIL), as it does for an unknown id.</summary>
        Private Shared Function SHGetKnownFolderPath(ByVal rfid As Guid, ByVal dwFlags As UInteger, ByVal hToken As IntPtr, ByRef pszPath As IntPtr) As Integer
            pszPath = IntPtr.Zero
            Return &H80004005
        End Function

    End Class

End Namespace

Namespace FileSystemUtilities

    ''' <summary>A file's times and size, as the source list shows them.</summary>
    Public Class FileDetails
        Private ReadOnly _size As Long

        Public Sub New()
        End Sub

        Public Sub New(ByVal info As FileSystemInfo)
            LastWriteTime = info.LastWriteTime.ToString()
            ModifiedTime = LastWriteTime
            If TypeOf info Is FileInfo Then _size = DirectCast(info, FileInfo).Length
        End Sub

        Public ReadOnly Property LastWriteTime As String = String.Empty
        Public ReadOnly Property ModifiedTime As String = String.Empty

        Public Function GetSize() As Long
            Return _size
        End Function
    End Class

    Partial Public NotInheritable Class FileUtilities

        Public Shared Function Exists(ByVal path As String) As Boolean
            Return File.Exists(path)
        End Function

        Public Shared Function FormatSize(ByVal size As Long) As String
            Return FormatBytes(size)
        End Function

        Public Shared Function GetDisplayName(ByVal path As String, ByVal withExtension As Boolean) As String
            Return GetName(path, withExtension)
        End Function

        Public Shared Function GetName(ByVal path As String, ByVal withExtension As Boolean) As String
            Return If(withExtension, IO.Path.GetFileName(path), IO.Path.GetFileNameWithoutExtension(path))
        End Function

        Public Shared Function GetFileDetails(ByVal path As String) As FileDetails
            Return New FileDetails(New FileInfo(path))
        End Function

        ''' <summary>The details of a file or a folder.</summary>
        Public Shared Function GetDetails(ByVal path As String) As FileDetails
            If Directory.Exists(path) Then Return New FileDetails(New DirectoryInfo(path))
            Return New FileDetails(New FileInfo(path))
        End Function

        ''' <summary>The files directly in a folder; their bytes are added up in totalSize.</summary>
        Public Shared Function EnumerateFiles(ByVal path As String, ByRef totalSize As Long) As List(Of String)
            Return EnumerateFiles(path, SearchOption.TopDirectoryOnly, totalSize)
        End Function

        Public Shared Function IsHidden(ByVal path As String) As Boolean
            Return (File.GetAttributes(path) And FileAttributes.Hidden) = FileAttributes.Hidden
        End Function

        Public Shared Function GetExtension(ByVal path As String) As String
            Return IO.Path.GetExtension(path)
        End Function

        Public Shared Function GetSize(ByVal path As String) As Long
            Return GetFileLength(path)
        End Function
    End Class

    Partial Public NotInheritable Class DirectoryCounter

        Public Shared Function Exists(ByVal path As String) As Boolean
            Return Directory.Exists(path)
        End Function

        Public Shared Function EnumerateDirectories(ByVal path As String, ByVal searchOption As SearchOption) As List(Of String)
            Return ListDirectories(path, searchOption)
        End Function

        Public Shared Function IsHidden(ByVal path As String) As Boolean
            Return (New DirectoryInfo(path).Attributes And FileAttributes.Hidden) = FileAttributes.Hidden
        End Function

        Public Shared Function GetFolderName(ByVal path As String) As String
            Return IO.Path.GetFileName(path)
        End Function
    End Class

End Namespace

Namespace Contracts

    Partial Public NotInheritable Class GridHelper
        ''' <summary>Locks painting of a window; IntPtr.Zero ends the lock (the dialog's name of the same lock).</summary>
        Public Shared Sub SendMessage(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub
    End Class

End Namespace
