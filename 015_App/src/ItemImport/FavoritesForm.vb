' Manages two lists of favorites, SharePoint addresses and fully qualified local paths, in a tree
' with one root node for each kind, and keeps the loaded FavoriteSettings object in step with
' every add, remove, rename and default change. When the form is shown, a queued status-reporter
' task loads the settings from local storage and fills the tree through the tree view's own
' thread. Nothing is written back until OK calls SaveFavoriteSettings. Selection handlers store
' the chosen node in fields that the rename, delete and default actions later read. The shared
' validation and add helpers apply the same duplicate, format and limit checks to any settings
' object without the form.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports ConfigHelpers
Imports Logging
Imports Pelvera.SPListX.Exporting.Model

Namespace ItemImport
Public Class FavoritesForm
    ''' <summary>
    ''' Shared holder for the text that MatchesCurrentUrl compares against, because a Predicate(Of
    ''' String) passed to Array.Exists receives only the list element. The shared add helpers set it
    ''' just before the duplicate check and reset it to empty afterwards.
    ''' </summary>
    Public Shared _currentValidatedUrl As String = String.Empty

    ''' <summary>
    ''' These two strings are both the combo box entries and the root node keys and labels, so the
    ''' combo text comparison in SelectFavoritesComboBox_SelectedIndexChanged depends on them
    ''' matching exactly.
    ''' </summary>
    Private Const SharePointFavoritesText As String = "SharePoint Favorites"
    Private Const FileSystemFavoritesText As String = "File System Favorites"
    Private Const SharePointIndex As Integer = 0
    Private Const FileSystemIndex As Integer = 1

#Region "Events"

    ''' <summary>
    ''' QueueTask on this reporter raises ThreadedTaskStarted, which ThreadedTaskStarter handles;
    ''' the same object shows loading progress while Fillfavorites runs.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusReporter(False)

    ''' <summary>
    ''' Captured by DisplaySelectedNodeProperties. selectedNodeText keeps the label from before a
    ''' rename so AfterLabelEdit can remove the old entry, and the parent and index locate the node
    ''' again in RenameToolStripMenuItem_Click.
    ''' </summary>
    Dim selectedNodeText As String = String.Empty
    Dim selectedNodeIndex As Integer = 0
    Dim selectedParentNode As TreeNode
#End Region


    ''' <summary>
    ''' The in-memory settings that the tree mirrors. FavoriteLoad replaces it, the add, remove,
    ''' rename, default and remove-all actions change it, and only SaveFavoriteSettings persists it.
    ''' </summary>
    Dim favorites As New FavoriteSettings
    ''' <summary>
    ''' Bold font marks the current default node in each list; setting NodeFont back to Nothing
    ''' makes a node use the tree's own font again.
    ''' </summary>
    Dim defaultNodeFont As New Font("Segoe UI", 8.25!, FontStyle.Bold)
    ''' <summary>
    ''' Every favorite node is a direct child of one of these roots, so comparing a node's Parent
    ''' with them decides which settings list an action touches.
    ''' </summary>
    Dim sharePointRootNode As TreeNode = Nothing, fileSystemRootNode As TreeNode = Nothing
    'default favorite sharepoint list node
    Dim defaultSharePointNode As TreeNode = Nothing
    'default file system folder path
    Dim defaultFileSystemNode As TreeNode = Nothing
    ''' <summary>
    ''' Set on both selection and mouse click; DeleteFavoriteItem uses it rather than SelectedNode,
    ''' so a context-menu remove acts on the node that was clicked.
    ''' </summary>
    Dim currentNode As TreeNode = Nothing


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        SelectFavoritesComboBox.Items.Add(SharePointFavoritesText)
        ' Added in the order SharePoint then file system, matching the SelectedIndex values 0 and
        ' 1 that AddFavorite tests.
        SelectFavoritesComboBox.Items.Add(FileSystemFavoritesText)

        ' Image indices used by the Nodes.Add calls: 0 for the two roots, 1 for SharePoint entries
        ' and 2 for file system entries.
        Dim imageLists As New ImageList
        imageLists.TransparentColor = Color.Magenta
        imageLists.Images.Add(My.Resources.Resources.Favorite)
        imageLists.Images.Add(My.Resources.Resources.Url)
        imageLists.Images.Add(My.Resources.Resources.Drive)
        FavoritesTreeView.ImageList = imageLists
        sharePointRootNode = FavoritesTreeView.Nodes.Add(SharePointFavoritesText, SharePointFavoritesText, 0)
        fileSystemRootNode = FavoritesTreeView.Nodes.Add(FileSystemFavoritesText, FileSystemFavoritesText, 0)
    End Sub


#Region "Private Methods"

    ''' <summary>
    ''' Shared by the context menu item and the button, both of which delete the node held in
    ''' currentNode.
    ''' </summary>
    Private Sub RemoveFavoriteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveToolStripMenuItem.Click, RemoveFavoriteButton.Click
        'Remove favorites
        DeleteFavoriteItem()
    End Sub
    Private Sub AddFavoriteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddFavoriteButton.Click
        AddFavorite()
    End Sub

    ''' <summary>
    ''' LabelEdit is switched on only for this edit and switched off again in the Finally of
    ''' FavoritesTreeView_AfterLabelEdit. The node is found from the stored parent and child index,
    ''' which works because favorites sit exactly one level below a root.
    ''' </summary>
    Private Sub RenameToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RenameToolStripMenuItem.Click
        Dim targetNode As TreeNode = FavoritesTreeView.SelectedNode
        If targetNode IsNot Nothing AndAlso targetNode.Parent IsNot Nothing Then
            FavoritesTreeView.LabelEdit = True
            If Not FavoritesTreeView.Nodes(selectedParentNode.Index).Nodes(selectedNodeIndex).IsEditing Then
                FavoritesTreeView.Nodes(selectedParentNode.Index).Nodes(selectedNodeIndex).BeginEdit()
            End If
        End If
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        SaveFavoriteSettings()
    End Sub
    ''' <summary>
    ''' Rewrites the settings list after a rename. e.Label is Nothing when the edit is cancelled,
    ''' and blank labels are ignored. For a rename from "C:\Data" to " C:\Reports ", "C:\Data" is
    ''' removed and "C:\Reports" is added to the end of FileSystemUrl. The stored default is also
    ''' renamed when the edited node is the bold one.
    ''' </summary>
    Private Sub FavoritesTreeView_AfterLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs) Handles FavoritesTreeView.AfterLabelEdit
        'Editing Label
        Dim targetNode As TreeNode = e.Node
        Try
            If e.Label IsNot Nothing AndAlso targetNode IsNot Nothing AndAlso targetNode.Parent IsNot Nothing Then
                Dim nodeText As String = e.Label.Trim()
                If Not String.IsNullOrEmpty(nodeText) Then
                    If targetNode.Parent.Equals(sharePointRootNode) Then
                        ' Remove uses the text captured at selection time, because the node still
                        ' holds its old label while this event runs.
                        favorites.SharePointUrl.Remove(selectedNodeText)
                        favorites.SharePointUrl.Add(nodeText)
                        If targetNode.Equals(defaultSharePointNode) Then favorites.DefaultSharePointFavorite = nodeText
                    ElseIf targetNode.Parent.Equals(fileSystemRootNode) Then
                        favorites.FileSystemUrl.Remove(selectedNodeText)
                        favorites.FileSystemUrl.Add(nodeText)
                        If targetNode.Equals(defaultFileSystemNode) Then favorites.DefaultFileSystemFavorite = nodeText
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog("FavoritesTreeView", My.Resources.errorafterLableedit, ex.Message)
        Finally
            ' Always turns editing off, so a label can only be edited again through the Rename
            ' menu item.
            FavoritesTreeView.LabelEdit = False
        End Try
    End Sub

    ''' <summary>
    ''' Clears any validation balloon, then gives the name box history-list suggestions for
    ''' SharePoint or file-system path suggestions for folders.
    ''' </summary>
    Private Sub SelectFavoritesComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SelectFavoritesComboBox.SelectedIndexChanged
        FavoritesToolTip.RemoveAll()
        FavoritesToolTip.Hide(Me.FavoritesNameTextBox)
        'set suggestion options
        If FavoritesTreeView.Nodes.Count > 0 Then
            'update AutoComplete mode
            If String.Equals(SelectFavoritesComboBox.Text.Trim(), SharePointFavoritesText) Then
                Me.FavoritesNameTextBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Me.FavoritesNameTextBox.AutoCompleteSource = AutoCompleteSource.HistoryList
                Me.FavoritesNameTextBox.Focus()
            Else
                Me.FavoritesNameTextBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Me.FavoritesNameTextBox.AutoCompleteSource = AutoCompleteSource.FileSystem
                Me.FavoritesNameTextBox.Focus()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Typing dismisses any balloon left by a failed add.
    ''' </summary>
    Private Sub FavoritesNameTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FavoritesNameTextBox.TextChanged
        FavoritesToolTip.RemoveAll()
        FavoritesToolTip.Hide(Me.FavoritesNameTextBox)
    End Sub
#End Region

#Region "Processing bar updating"

    ''' <summary>
    ''' Runs from ThreadedTaskStarter. It reads the settings and then builds the tree; Invoke runs
    ''' LoadFavoritesTree on the thread that owns the tree view, so node changes happen there.
    ''' Progress is set to 100 in the Finally, so the bar completes even when loading fails.
    ''' </summary>
    Private Sub Fillfavorites()
        Try
            processStatusUpdater.SetIsPrimaryMessage(True)
            processStatusUpdater.SetStatus(My.Resources.LoadingSettings, 0)
            FavoriteLoad()
            FavoritesTreeView.Invoke(New PopulateTreeDelegate(AddressOf LoadFavoritesTree))
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.fillfav, ex.Message)
        Finally
            processStatusUpdater.SetStatus(My.Resources.LoadingSettings, 100)
        End Try

    End Sub

    ''' <summary>
    ''' For loading treeview
    ''' </summary>
    Public Delegate Sub PopulateTreeDelegate()

    Private Sub LoadFavoritesTree()
        Dim url As String = String.Empty
        Dim favoriteNode As TreeNode = Nothing
        Try
            defaultSharePointNode = Nothing
            Dim itemCount As Integer
            For itemCount = 0 To favorites.SharePointUrl.Count - 1
                Try

                    url = favorites.SharePointUrl(itemCount)
                    favoriteNode = sharePointRootNode.Nodes.Add(url, url, 1, 1)
                    favoriteNode.ContextMenuStrip = SelectFavoritesContextMenuStrip
                    If (defaultSharePointNode Is Nothing AndAlso String.Equals(favorites.DefaultSharePointFavorite, url, StringComparison.InvariantCultureIgnoreCase)) Then
                        defaultSharePointNode = favoriteNode
                    End If
                Catch ex As Exception
                    ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.spnodeadd, My.Resources.sperror, ex.Message)
                End Try
            Next
            'item loop completion
            defaultFileSystemNode = Nothing
            For fCount As Integer = 0 To favorites.FileSystemUrl.Count - 1
                Try

                    url = favorites.FileSystemUrl(fCount)
                    favoriteNode = fileSystemRootNode.Nodes.Add(url, url, 2, 2)
                    favoriteNode.ContextMenuStrip = SelectFavoritesContextMenuStrip
                    If (defaultFileSystemNode Is Nothing AndAlso String.Equals(favorites.DefaultFileSystemFavorite, url, StringComparison.InvariantCultureIgnoreCase)) Then
                        defaultFileSystemNode = favoriteNode
                    End If
                Catch ex As Exception
                    ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.spnodeadd, My.Resources.fsnodeadd, ex.Message)
                End Try
            Next
            'fselected loop completion
            'set radiobutton
            FavoritesRadioButton.Checked = favorites.UseFavoritesAsSuggestions

            If (defaultSharePointNode IsNot Nothing) Then
                defaultSharePointNode.NodeFont = defaultNodeFont
            End If

            If (defaultFileSystemNode IsNot Nothing) Then
                defaultFileSystemNode.NodeFont = defaultNodeFont
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.spnodeadd, ex.Message)
        End Try
    End Sub
#End Region

#Region "Url validations"
    ''' <summary>
    ''' Shared so that AddSharePointFavorite can validate without a form instance.
    ''' </summary>
    Public Shared Function IsValidSharePointUrl(ByVal uri As String) As Boolean
        Try
            ' The pattern comes from the FENNODEX resource. Match succeeds on a match anywhere in the
            ' text unless the pattern anchors itself. Any exception, including one raised for
            ' Nothing input, is logged and gives False.
            Dim Regex1 As New Regex(My.Resources.FENNODEX, RegexOptions.Compiled)
            Dim m1 As Match = Regex1.Match(uri)
            If (m1.Success) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.chkurlexp, ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    '''  Checks whether the text is a full local path
    ''' </summary>
    Public Shared Function IsValidLocalPath(ByVal uri As String) As Boolean
        ' Trim runs before the Try, so Nothing input raises an exception that this method does not
        ' catch.
        Dim filePath As String = uri.Trim()


        Dim pathExists As Boolean = False
        Try
            If (String.IsNullOrEmpty(filePath)) Then Return False

            ' Accepts text only if it is already its own full path, compared without regard to
            ' case. "C:\Data" resolves to itself and passes, while "Data" resolves against the
            ' current directory to a different string and fails. The disk is never checked, and
            ' paths that GetFullPath rejects are logged and give False.
            If (String.Compare(filePath, Path.GetFullPath(filePath), True, CultureInfo.InvariantCulture) = 0) Then
                pathExists = True
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.geturlpath, filePath, ex.Message)
            pathExists = False
        End Try


        Return pathExists
    End Function

#End Region

#Region "FavoriteSettings Save and Load"
    ''' <summary>
    ''' Called only from the OK button; writes the whole settings object to the same concatenated
    ''' path that FavoriteLoad reads.
    ''' </summary>
    Private Sub SaveFavoriteSettings()

        Try
            favorites.UseFavoritesAsSuggestions = FavoritesRadioButton.Checked
            SettingsSerializer(Of FavoriteSettings).Save(favorites, AppDataPaths.GetLocalStoragePath() + My.Resources.FavoritesFileName)
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.SaveFav, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Instance predicate for Array.Exists. It compares a stored entry with the trimmed name box
    ''' text using the invariant culture and ignoring case, so "c:\data" counts as a duplicate of
    ''' "C:\Data".
    ''' </summary>
    Public Function MatchesFavoriteName(ByVal fTextBox As String) As Boolean
        If (String.Compare(FavoritesNameTextBox.Text.Trim(), fTextBox, True, CultureInfo.InvariantCulture) = 0) Then
            Return True
        End If

        Return False
    End Function
#End Region

#Region "Check Text"
    ''' <summary>
    ''' Predicate that compares a stored entry with _currentValidatedUrl using the same invariant,
    ''' case-insensitive rule, so the shared add helpers need no form or text box.
    ''' </summary>
    Public Shared Function MatchesCurrentUrl(ByVal fTextBox As String) As Boolean
        If (String.Compare(FavoritesForm._currentValidatedUrl, fTextBox, True, CultureInfo.InvariantCulture) = 0) Then
            Return True
        End If

        Return False
    End Function
#End Region

#Region "Set Tooltip"
    ''' <summary>
    ''' Shows a balloon anchored to the given control. With ShowAlways False, the balloon appears
    ''' only while the form is active.
    ''' </summary>
    Private Sub SetTooltip(ByVal ftext As String, ByRef FavoriteControl As  _
   IWin32Window, Optional ByVal FavoriteTitle As String = "", Optional ByRef tipIcon As ToolTipIcon = ToolTipIcon.None)
        With Me.FavoritesToolTip
            .ToolTipTitle = FavoriteTitle
            .ShowAlways = False
            .IsBalloon = True
            .Show(ftext, FavoriteControl)
        End With
    End Sub


#End Region

#Region "Adding Favorites"
    ''' <summary>
    ''' Adds the name box text to the list chosen in the combo box. The checks run in this order:
    ''' duplicate, then format, then limit. Each failure shows a balloon or a message and leaves the
    ''' settings unchanged.
    ''' </summary>
    Private Sub AddFavorite()
        Dim favoriteText As String = String.Empty

        If (favorites IsNot Nothing) Then


            ' Snapshots taken before any add. Limits are compared against the old count, so with
            ' FavoritesMaxLimit 10, a list holding 9 accepts one more and a list holding 10
            ' refuses it.
            Dim spUrls As String() = favorites.SharePointUrl.ToArray()
            Dim exUrls As String() = favorites.FileSystemUrl.ToArray()
            Dim maxLimit As Integer = favorites.FavoritesMaxLimit

            Try
                ' Strips backslashes, spaces and forward slashes from both ends and writes the
                ' result back, so MatchesFavoriteName compares the same text that will be stored;
                ' " C:\Data\ " becomes "C:\Data".
                favoriteText = Me.FavoritesNameTextBox.Text.Trim(New [Char]() {"\"c, " "c, "/"c})
                Me.FavoritesNameTextBox.Text = favoriteText

                If ((Me.SelectFavoritesComboBox.SelectedIndex = 0) And (Me.sharePointRootNode IsNot Nothing)) Then
                    If Not (Array.Exists(Of String)(spUrls, AddressOf MatchesFavoriteName)) Then
                        If (IsValidSharePointUrl(favoriteText)) Then
                            'check overall limit
                            If (spUrls.Length < maxLimit) Then
                                ' The settings list, the tree node and the cleared text box change
                                ' together, so the tree stays in step with favorites.
                                favorites.SharePointUrl.Add(favoriteText)
                                Me.FavoritesNameTextBox.Clear()
                                Me.FavoritesNameTextBox.Focus()
                                Dim spNode As TreeNode = Me.sharePointRootNode.Nodes.Add(favoriteText, favoriteText, 1, 1)
                                If (spNode IsNot Nothing) Then
                                    spNode.ContextMenuStrip = Me.SelectFavoritesContextMenuStrip
                                End If
                                Me.sharePointRootNode.ExpandAll()
                            Else
                                MessageBox.Show(My.Resources.favmxlimit, My.Resources.favmax, MessageBoxButtons.OK, MessageBoxIcon.Information)

                            End If
                        Else
                            SetTooltip(My.Resources.FavoriteNotValid, FavoritesNameTextBox, "")
                            SetTooltip(My.Resources.FavoriteNotValid, FavoritesNameTextBox, "")
                            Me.FavoritesNameTextBox.Focus()
                        End If
                    Else
                        SetTooltip(My.Resources.Favoriteexists, FavoritesNameTextBox, "")
                        SetTooltip(My.Resources.Favoriteexists, FavoritesNameTextBox, "")
                        Me.FavoritesNameTextBox.Focus()
                        Me.FavoritesNameTextBox.SelectAll()
                    End If
                ElseIf ((Me.SelectFavoritesComboBox.SelectedIndex = 1) And (Me.fileSystemRootNode IsNot Nothing)) Then
                    ' The file-system branch repeats the SharePoint checks but validates with
                    ' IsValidLocalPath and uses image index 2.
                    If Not (Array.Exists(Of String)(exUrls, AddressOf MatchesFavoriteName)) Then
                        If (IsValidLocalPath(favoriteText)) Then
                            'check overall limit
                            If (exUrls.Length < maxLimit) Then
                                favorites.FileSystemUrl.Add(favoriteText)
                                Me.FavoritesNameTextBox.Clear()
                                Me.FavoritesNameTextBox.Focus()
                                Dim fsNode As TreeNode = Me.fileSystemRootNode.Nodes.Add(favoriteText, favoriteText, 2, 2)
                                fsNode.ContextMenuStrip = Me.SelectFavoritesContextMenuStrip
                                Me.fileSystemRootNode.ExpandAll()
                            Else
                                System.Windows.Forms.MessageBox.Show(My.Resources.favmxlimit, My.Resources.favmax, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            SetTooltip(My.Resources.FolderNotValid, FavoritesNameTextBox, "")
                            SetTooltip(My.Resources.FolderNotValid, FavoritesNameTextBox, "")
                            Me.FavoritesNameTextBox.Focus()
                        End If
                    Else
                        SetTooltip(My.Resources.Folderexists, FavoritesNameTextBox, "")
                        SetTooltip(My.Resources.Folderexists, FavoritesNameTextBox, "")
                        Me.FavoritesNameTextBox.Focus()
                        Me.FavoritesNameTextBox.SelectAll()
                    End If

                End If

            Catch ex As Exception
                ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.addfav, ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Adds a path to a caller-supplied settings object without saving it. Duplicate or invalid
    ''' paths are skipped silently, and reaching the limit is only logged.
    ''' </summary>
    Public Shared Sub AddFileSystemFavorite(ByVal favoriteText As String, ByVal settingsToUpdate As FavoriteSettings)
        Dim exUrls As String() = settingsToUpdate.FileSystemUrl.ToArray()

        Try
            ' Must be set before Array.Exists runs, because MatchesCurrentUrl reads it.
            _currentValidatedUrl = favoriteText

            If Not (Array.Exists(Of String)(exUrls, AddressOf MatchesCurrentUrl)) Then
                If (FavoritesForm.IsValidLocalPath(favoriteText)) Then
                    'check overall limit
                    If (exUrls.Length < settingsToUpdate.FavoritesMaxLimit) Then
                        settingsToUpdate.FileSystemUrl.Add(favoriteText)
                    Else
                        ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.favaddfile, My.Resources.favmxlimit)
                    End If
                End If
            End If

            _currentValidatedUrl = String.Empty
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.favaddfile, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' SharePoint version of AddFileSystemFavorite; it differs in also showing a message box when
    ''' the list is full.
    ''' </summary>
    Public Shared Sub AddSharePointFavorite(ByVal favoriteText As String, ByVal settingsToUpdate As FavoriteSettings)
        Dim spUrls As String() = settingsToUpdate.SharePointUrl.ToArray()

        Try
            _currentValidatedUrl = favoriteText

            If Not (Array.Exists(Of String)(spUrls, AddressOf MatchesCurrentUrl)) Then
                If (FavoritesForm.IsValidSharePointUrl(favoriteText)) Then
                    'check overall limit
                    If (spUrls.Length < settingsToUpdate.FavoritesMaxLimit) Then
                        settingsToUpdate.SharePointUrl.Add(favoriteText)
                    Else
                        System.Windows.Forms.MessageBox.Show(My.Resources.favmxlimit, My.Resources.favmax, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.favaddfile, My.Resources.favmxlimit)
                    End If
                End If
            End If

            _currentValidatedUrl = String.Empty
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.favaddfile, ex.Message)
        End Try
    End Sub
#End Region

#Region "Loading Favorites"
    ''' <summary>
    ''' Missing files and a Nothing result from Load both give a fresh FavoriteSettings. If Load
    ''' throws, the catch leaves favorites as Nothing, because it was cleared first.
    ''' </summary>
    Private Sub FavoriteLoad()
        Try
            favorites = Nothing
            If File.Exists(AppDataPaths.GetLocalStoragePath() + My.Resources.FavoritesFileName) Then
                favorites = SettingsSerializer(Of FavoriteSettings).Load(AppDataPaths.GetLocalStoragePath() + My.Resources.FavoritesFileName)

            End If
            If favorites Is Nothing Then
                favorites = New FavoriteSettings()
            End If

        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.FavoriteLoad, ex.Message)
        End Try
    End Sub
#End Region

#Region "Delete Favorites"
    ''' <summary>
    ''' Removes the clicked node and its entry, matched by node text, from the list under the same
    ''' root. If it was the default, the stored default name is cleared as well.
    ''' </summary>
    Private Sub DeleteFavoriteItem()
        Dim selectedNode As TreeNode = currentNode
        Try
            If selectedNode IsNot Nothing AndAlso selectedNode.Parent IsNot Nothing Then
                If selectedNode.Parent.Equals(sharePointRootNode) Then
                    If (selectedNode.Equals(defaultSharePointNode)) Then
                        favorites.DefaultSharePointFavorite = String.Empty
                    End If
                    favorites.SharePointUrl.Remove(selectedNode.Text)
                    sharePointRootNode.Nodes.Remove(selectedNode)
                ElseIf selectedNode.Parent.Equals(fileSystemRootNode) Then
                    If (selectedNode.Equals(defaultFileSystemNode)) Then
                        favorites.DefaultFileSystemFavorite = String.Empty
                    End If
                    favorites.FileSystemUrl.Remove(selectedNode.Text)
                    fileSystemRootNode.Nodes.Remove(selectedNode)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.Deletefav, ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Queues the loading task by name, selects the SharePoint entry (which raises
    ''' SelectedIndexChanged and sets up suggestions), and expands the roots. MyBase.OnShown runs in
    ''' the Finally, so the Shown event is raised even after an error.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As EventArgs)

        Try
            Me.Refresh()
            processStatusUpdater.QueueTask(Me, My.Resources.FillFavorites, Nothing)

            SelectFavoritesComboBox.SelectedIndex = 0
            FavoritesTreeView.ExpandAll()
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.favshow, ex.Message)
        Finally
            MyBase.OnShown(e)
        End Try
    End Sub
    ''' <summary>
    ''' Dispatches on the message text, which must equal the FillFavorites resource string that
    ''' OnShown passes to QueueTask.
    ''' </summary>
    Private Sub ThreadedTaskStarter(ByVal sender As Object, ByVal e As ActionEventArgs) Handles processStatusUpdater.ThreadedTaskStarted
        Dim methodName As String = e.GetMessage()
        If methodName = My.Resources.FillFavorites Then
            processStatusUpdater.SetIsPrimaryMessage(True)
            Fillfavorites()
            processStatusUpdater.SetStatus(My.Resources.Done, 100)
        End If
    End Sub

    Private Sub DefaultFavoriteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DefaultFavoriteButton.Click
        SetDefaultFav()
    End Sub


#Region "SetDefaultFav"
    Private Sub FavoritesTreeView_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles FavoritesTreeView.AfterSelect
        DisplaySelectedNodeProperties(e.Node)
    End Sub

    ''' <summary>
    ''' Records the node for the rename, delete and default actions. Remove and Default are enabled
    ''' only for favorite nodes, which have a parent. Remove All is enabled only when the node has
    ''' children, which in practice means a root that holds favorites.
    ''' </summary>
    Private Sub DisplaySelectedNodeProperties(ByVal SelectedNode As TreeNode)
        Try
            selectedParentNode = SelectedNode.Parent
            selectedNodeText = SelectedNode.Text
            selectedNodeIndex = SelectedNode.Index
            currentNode = SelectedNode
            If (selectedParentNode IsNot Nothing) Then
                RemoveFavoriteButton.Enabled = True
                DefaultFavoriteButton.Enabled = True
            Else
                RemoveFavoriteButton.Enabled = False
                DefaultFavoriteButton.Enabled = False
            End If
            If SelectedNode.Nodes.Count > 0 Then
                RemoveAllFavoritesButton.Enabled = True
            Else
                RemoveAllFavoritesButton.Enabled = False
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.Defaultfav, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Also records the node on mouse clicks, including right clicks that do not change
    ''' SelectedNode, so context-menu actions that read currentNode target the clicked item.
    ''' </summary>
    Private Sub FavoritesTreeView_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles FavoritesTreeView.NodeMouseClick
        DisplaySelectedNodeProperties(e.Node)
    End Sub
#End Region


    ''' <summary>
    ''' Acts only when a root is selected. It empties both the settings list and the tree branch and
    ''' clears that list's default.
    ''' </summary>
    Private Sub RemoveAllFavoritesButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveAllFavoritesButton.Click
        Dim targetNode As TreeNode = FavoritesTreeView.SelectedNode
        Try
            If targetNode IsNot Nothing Then
                If targetNode.Equals(sharePointRootNode) Then
                    favorites.SharePointUrl.Clear()
                    sharePointRootNode.Nodes.Clear()
                    favorites.DefaultSharePointFavorite = String.Empty
                ElseIf targetNode.Equals(fileSystemRootNode) Then
                    favorites.FileSystemUrl.Clear()
                    fileSystemRootNode.Nodes.Clear()
                    favorites.DefaultFileSystemFavorite = String.Empty
                End If
            End If

        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.ReomvefavAll, ex.Message)
        End Try
    End Sub


#Region "Set Selected FavoriteNode as Default node"

    ''' <summary>
    ''' Makes the selected favorite the default for its list. The previous default's font is reset
    ''' to Nothing before the new node is set to bold, so at most one node per list shows bold.
    ''' </summary>
    Private Sub SetDefaultFav()
        Dim selectedNode As TreeNode = FavoritesTreeView.SelectedNode
        Try
            If selectedNode IsNot Nothing AndAlso selectedNode.Parent IsNot Nothing Then
                Dim itemText As String = selectedNode.Text
                If selectedNode.Parent.Equals(sharePointRootNode) Then
                    favorites.DefaultSharePointFavorite = itemText
                    If defaultSharePointNode IsNot Nothing Then
                        defaultSharePointNode.NodeFont = Nothing
                    End If
                    defaultSharePointNode = selectedNode
                    defaultSharePointNode.NodeFont = defaultNodeFont

                ElseIf selectedNode.Parent.Equals(fileSystemRootNode) Then
                    favorites.DefaultFileSystemFavorite = itemText
                    If defaultFileSystemNode IsNot Nothing Then
                        defaultFileSystemNode.NodeFont = Nothing
                    End If
                    defaultFileSystemNode = selectedNode
                    defaultFileSystemNode.NodeFont = defaultNodeFont
                End If
                ' Reassigning the same text makes the TreeView lay the node out again, so the
                ' label is measured with its new font.
                selectedNode.Text = itemText + String.Empty
            End If


        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(My.Resources.ManageFavoritesForm, My.Resources.setdefaultfav, ex.Message)
        End Try
    End Sub

#End Region

End Class
End Namespace
