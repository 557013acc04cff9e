' Builds the item import form and manages its favorites. Saved URLs loaded from a settings file
' become autocomplete suggestions for the destination and folder fields, and selected source items
' can be added as SharePoint favorites. LoadFavoriteSettings fills _favoriteSettings, and
' ApplyFavoriteSuggestions turns it into combo box items. UpdateControlVisibility then chooses
' whether each field shows as a combo box or a plain text box. Event handlers keep the destination
' text box in step with its combo, reset the folder field when the source path changes, and toggle
' the favorites button with the selection. Errors are logged rather than raised.
Imports System.IO
Imports System.Globalization
Imports System.Net
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Search
Imports App.Strings
Imports Logging
Imports ConfigHelpers
Imports ExportItems
Imports ScopeModel
Imports StatusReporting
Imports SettingsStorage

Namespace ItemImport
Partial Public Class ItemImportForm
    Inherits System.Windows.Forms.Form

#Region "Members"

    Private _credentials As NetworkCredential = CType(CredentialCache.DefaultCredentials, NetworkCredential)
    Private _isConnected2 As Boolean = True
    Private _authenticationMode As SPAuthenticationMode = SPAuthenticationMode.Default
    Private _stsProvider As StsProvider = StsProvider.Default
    Private _isBusy As Boolean = False
    Private _isCancelled As Boolean = False
    Private _isDestinationLoaded As Boolean = False
    Private _pageSize As Integer = 0
    Private _lastExportFolder As String = String.Empty
    Private _dirtyFlag As Boolean = True
    Private _searchServiceType As SearchServiceType = SearchServiceType.SharePointSearch
    Private _currentPage2 As Long = 1
    Private _pageNumber As Long = 1
    Private _pageSize2 As Long = 100
    Private _isAdvancedSearch As Boolean = True
    Private _credentialsLoaded As Boolean = True
    Private _favoriteName As String = String.Empty
    Private _isExportRunning As Boolean = True
    ''' <summary>
    ''' Starts empty so ApplyFavoriteSuggestions has settings to read before LoadFavoriteSettings
    ''' replaces it.
    ''' </summary>
    Private _favoriteSettings As FavoriteSettings = New FavoriteSettings
    Private _currentFolder As String = String.Empty
    Private _currentUrl As String = String.Empty
    Private _lastStsProvider As StsProvider = StsProvider.Default
    Private _lastAuthenticationMode As SPAuthenticationMode = SPAuthenticationMode.Default
    ''' <summary>
    ''' Joins the user's domain and user name with a table string between them.
    ''' </summary>
    Private _exportLocation As String = Environment.UserDomainName & StringTable.DecodeAt8050Len2() & Environment.UserName
    Private _lastSearchText As String = String.Empty


    Private Delegate Function TreeNodeSelector(ByVal node As TreeNode) As Integer
    Private Delegate Function ExportItemHandler(ByVal sourcePath As String, ByVal title As String, ByVal destinationPath As String, ByVal FolderTraversal As String, ByVal ItemType As Integer, ByVal ButtonText As String) As Boolean
    Private Delegate Sub RefreshDelegate()
    Private Delegate Sub UpdateCallback()

#End Region

    Public Sub New()
        InitializeComponent()
        ' Both count labels start empty so no placeholder text shows before a count is first
        ' written.
        SourceItemsCountLabel.Text = String.Empty
        SearchCountItemLabel.Text = String.Empty
    End Sub

#Region " Favorites "

    ''' <summary>
    ''' The destination falls back to file-system autocomplete when there are no settings, when
    ''' suggestions are off, or when no destination favorites exist. Destination favorites switch it
    ''' to list items. Folder suggestions are replaced only when SharePoint favorites exist;
    ''' otherwise the folder combo is left as it was.
    ''' </summary>
    Private Sub ApplyFavoriteSuggestions()
        Try
            If _favoriteSettings IsNot Nothing Then
                If _favoriteSettings.UseFavoritesAsSuggestions Then
                    If _favoriteSettings.FileSystemUrl IsNot Nothing AndAlso _favoriteSettings.FileSystemUrl.Count > 0 Then
                        DestinationURLComboBox.Items.Clear()
                        DestinationURLComboBox.Items.AddRange(_favoriteSettings.FileSystemUrl.ToArray())
                        DestinationURLComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        DestinationURLComboBox.AutoCompleteSource = AutoCompleteSource.ListItems
                    Else
                        DestinationURLComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        DestinationURLComboBox.AutoCompleteSource = AutoCompleteSource.FileSystem
                    End If
                    If _favoriteSettings.SharePointUrl IsNot Nothing AndAlso _favoriteSettings.SharePointUrl.Count > 0 Then
                        FolderURLComboBox.Items.Clear()
                        ' Only the paths FilterMatchingPaths returns are offered, and an empty
                        ' folder field is then given a fixed table text.
                        FolderURLComboBox.Items.AddRange(FilterMatchingPaths(_favoriteSettings.SharePointUrl.GetEnumerator()))
                        FolderURLComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        FolderURLComboBox.AutoCompleteSource = AutoCompleteSource.ListItems
                        If String.IsNullOrEmpty(FolderURLComboBox.Text) Then
                            FolderURLComboBox.Text = StringTable.GetTableText043()
                        End If
                    End If
                Else
                    DestinationURLComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    DestinationURLComboBox.AutoCompleteSource = AutoCompleteSource.FileSystem
                End If
            Else
                DestinationURLComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                DestinationURLComboBox.AutoCompleteSource = AutoCompleteSource.FileSystem
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt4740Len50(), ex.Message)
        Finally
            ' Runs even after an error, so the visible controls match whatever autocomplete
            ' sources were set.
            UpdateControlVisibility()
        End Try
    End Sub

    Private Sub UpdateControlVisibility()
        Try
            ' And evaluates both sides, and the combo shows only when a physical file is exported
            ' and it draws from list items. For example, ExportPhysicalFile True with a FileSystem
            ' source shows the text box instead.
            DestinationURLComboBox.Visible = _taskSettings.FileOptions.ExportPhysicalFile And DestinationURLComboBox.AutoCompleteSource = AutoCompleteSource.ListItems
            DestinationURLTextBox.Visible = Not DestinationURLComboBox.Visible
            ' The folder field likewise becomes a combo only when favorites filled it, so exactly
            ' one control of each pair is visible.
            FolderURLComboBox.Visible = FolderURLComboBox.AutoCompleteSource = AutoCompleteSource.ListItems
            FolderUrlTextBox.Visible = Not FolderURLComboBox.Visible
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt3974Len22(), ex.Message)
        End Try
    End Sub

    Private Sub LoadFavoriteSettings()
        Try
            ' Cleared first, so a missing file gives fresh settings. If reading the file throws,
            ' the field stays Nothing, which ApplyFavoriteSuggestions handles by using file-system
            ' suggestions.
            _favoriteSettings = Nothing
            If File.Exists(AppDataPaths.GetFolderPath() & StringTable.DecodeAt99446Len28()) Then
                _favoriteSettings = SettingsSerializer(Of FavoriteSettings).Deserialize(AppDataPaths.GetFolderPath() & StringTable.DecodeAt99446Len28())
            End If
            If _favoriteSettings Is Nothing Then
                _favoriteSettings = New FavoriteSettings
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt89416Len52(), ex.Message)
        End Try
    End Sub

    Public Function IsDestinationUrl(ByVal url As String) As Boolean
        ' Case-insensitive with invariant culture, trimming only the text box side: text " C:\Out
        ' " matches "c:\out" but not " c:\out".
        If String.Compare(DestinationURLTextBox.Text.Trim(), url, True, CultureInfo.InvariantCulture) = 0 Then
            Return True
        End If
        Return False
    End Function

    Private Sub ProcessSelectedItems()
        Try
            ' Progress goes to 0 before the work and to 100 in Finally, so the bar completes even
            ' when adding or saving fails.
            processStatusUpdater.UpdateStatus(StringTable.DecodeAt56786Len30(), 0)
            ProcessListViewItems(SourceListView.SelectedItems)
            SaveFavorite()
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt38460Len30(), ex.Message)
        Finally
            processStatusUpdater.UpdateStatus(StringTable.DecodeAt56786Len30(), 100)
        End Try
    End Sub

    Private Sub ProcessListViewItems(ByVal items As ListView.SelectedListViewItemCollection)
        Dim node As Pelvera.SharePoint.Remoting.UI.SPTreeNode
        Dim item As Pelvera.SharePoint.Remoting.UI.SPListViewItem
        Try
            For Each item In items
                ' Each item's Tag must hold an SPTreeNode. A failed cast ends the loop, because
                ' the exception is caught outside it, and the remaining items are skipped.
                node = CType(item.Tag, Pelvera.SharePoint.Remoting.UI.SPTreeNode)
                ' Nodes whose NodeType is 512 are skipped, and every other node's URL is added to
                ' the SharePoint favorites in _favoriteSettings.
                If CInt(node.NodeType) <> 512 Then
                    FavoritesForm.AddSharePointFavorite(node.GetUrl(), _favoriteSettings)
                End If
            Next
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt38460Len30(), ex.Message)
        Finally
            processStatusUpdater.UpdateStatus(StringTable.DecodeAt56786Len30(), 100)
        End Try
    End Sub

    Private Shared Function CastScope(ByVal scopes As Object) As Scope
        Return CType(scopes, Scope)
    End Function

    Private Shared Function MatchesScope(ByVal scopes As Scope) As Boolean
        ' An exact, case-sensitive match under the current culture between the scope's name and a
        ' table string.
        Return String.Equals(scopes.GetName(), StringTable.DecodeAt36458Len48(), StringComparison.CurrentCulture)
    End Function

    Private Shared Function IdentityScope(ByVal scopes As Scope) As Scope
        Return scopes
    End Function

#End Region

#Region " Events "

    Private Sub SyncDestinationText(ByVal sender As Object, ByVal e As System.EventArgs) Handles DestinationURLComboBox.TextChanged, DestinationURLComboBox.SelectedIndexChanged
        ' Runs on both text edits and list picks, so the text box, which IsDestinationUrl reads,
        ' always holds the destination shown in the combo.
        DestinationURLTextBox.Text = DestinationURLComboBox.Text
    End Sub

    Private Sub OnSourceListLoaded(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddtoFavoritesButton.Click
        Try
            Me.Refresh()
            If SourceListView.SelectedItems IsNot Nothing Then
                RunWithProgress(Nothing, StringTable.DecodeAt10346Len32())
            End If
            ' Suggestions are rebuilt from _favoriteSettings after the run, which also resets
            ' which URL controls are visible.
            ApplyFavoriteSuggestions()
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt3730Len52(), ex.Message)
        End Try
    End Sub

    Private Sub OnSourceSelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SourceListView.SelectedIndexChanged
        Try
            ' The button is usable only while at least one source item is selected.
            If SourceListView.SelectedItems.Count > 0 Then
                AddtoFavoritesButton.Enabled = True
            Else
                AddtoFavoritesButton.Enabled = False
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt2782Len70(), ex.Message)
        End Try
    End Sub

    Private Sub OnSearchItemSelectionChanged(ByVal sender As Object, ByVal e As ListViewItemSelectionChangedEventArgs) Handles SearchListView.ItemSelectionChanged
        ' Clears a separate label, then recounts into SearchCountItemLabel, the one the
        ' constructor emptied.
        SearchItemsCountLabel.Text = String.Empty
        UpdateItemCountLabel(Me.SearchListView, Me.SearchCountItemLabel)
    End Sub

    Private Sub ResetFolderUrl(ByVal sender As Object, ByVal e As EventArgs) Handles SourcePathTextBox.TextChanged
        ' Suggestions for the old source path are dropped, and whichever folder control is visible
        ' is reset to the same table text ApplyFavoriteSuggestions uses. If neither is visible,
        ' only the list is cleared.
        FolderURLComboBox.Items.Clear()
        If Me.FolderUrlTextBox.Visible Then
            Me.FolderUrlTextBox.Text = StringTable.GetTableText043()
        ElseIf Me.FolderURLComboBox.Visible Then
            Me.FolderURLComboBox.Text = StringTable.GetTableText043()
        End If
    End Sub

    Private Sub OnSearchKeyDown2(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DestinationURLComboBox.KeyDown, DestinationURLTextBox.KeyDown
        ' Only Return triggers the run; other keys pass through to the control.
        If e.KeyCode = Keys.Return Then
            RunWithProgress(Nothing, StringTable.DecodeAt86140Len44())
            Me.Refresh()
        End If
    End Sub

#End Region

End Class
End Namespace
