' Drives the source side of the item import form: browsing a remote site tree by typed path,
' switching item views and folder/file filters, running searches, and dispatching named actions
' raised by the progress reporter. RunWithProgress creates a progress reporter and runs an action
' string, and OnActionRequested turns that string into the matching work, such as export, commit
' or rollback of the content table, search, connect or item processing. A typical search runs
' StartSearch, then ResetSearchState, then RunWithProgress, then OnActionRequested, then
' RunSearch. These steps share _siteContext, _taskSettings, the paging fields and _totalResults.
' Source navigation resolves the combined path through the site context before loading the tree,
' and the view menu is rebuilt whenever the tree reports a list change.
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.Metadata
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.SPListX.Exporting.UI
Imports Pelvera.SPListX.RequestManagement
Imports Pelvera.SPListX.RuleManagement
Namespace ItemImport
Partial Public Class ItemImportForm
    Inherits Form

#Region "Private Variables"
    ''' <summary>
    ''' Total row count of the last search, read from the query after results load; 0 means no hits,
    ''' and above 100 (the page size set by ResetSearchState) turns on paging.
    ''' </summary>
    Private _totalResults As Long

    ''' <summary>
    ''' Runs as a Handles target of the WithEvents reporter field, so it is wired only while
    ''' RunWithProgress has a reporter assigned; the reporter is busy for the whole dispatch.
    ''' </summary>
    Private Sub OnActionRequested(ByVal sender As Object, ByVal e As StatusReporting.ActionEventArgs) Handles processStatusUpdater.StatusChanged
        Try
            processStatusUpdater.SetBusy(True)
            ' Each case matches one action key; StartSearch passes GetTableText322, so a plain
            ' search arrives in the GetTableText322 branch below.
            Select Case e.ActionName()
                Case App.Strings.StringTable.DecodeAt66958Len32
                    BeginExport()
                Case App.Strings.StringTable.DecodeAt86140Len44
                    ExportSelectedItems()
                Case App.Strings.StringTable.DecodeAt124568Len26
                    processStatusUpdater.UpdateStatus(App.Strings.StringTable.DecodeAt39996Len38)
                    ' The module name picks which settings own the content table: BrowserSettings
                    ' when it matches GetModuleNameText, ListSettings otherwise; the reject branch
                    ' below makes the same choice.
                    If _taskSettings.ModuleName = App.Strings.StringTable.GetModuleNameText Then
                        _taskSettings.BrowserSettings.ContentTable.AcceptChanges()
                    Else
                        _taskSettings.ListSettings.ContentTable.AcceptChanges()
                    End If
                    ' The favorite is added to _favoriteSettings before SaveFavorite writes it, so
                    ' the saved file already holds the new destination.
                    If AddToFavoritesCheckBox.Checked = True Then
                        FavoritesForm.AddFileSystemFavorite(DestinationURLTextBox.Text.Trim, _favoriteSettings)
                        SaveFavorite()
                    End If
                Case App.Strings.StringTable.DecodeAt87274Len26
                    processStatusUpdater.UpdateStatus(App.Strings.StringTable.DecodeAt60586Len54)

                    If _taskSettings.ModuleName = App.Strings.StringTable.GetModuleNameText Then
                        _taskSettings.BrowserSettings.ContentTable.RejectChanges()
                    Else
                        _taskSettings.ListSettings.ContentTable.RejectChanges()
                    End If
                Case App.Strings.StringTable.GetTableText322
                    processStatusUpdater.UpdateStatus(App.Strings.StringTable.DecodeAt59478Len72)
                    ' Only the 2007 and 2010 modes page through RunSearch with the stored page
                    ' number and size; every other mode restarts from page 0 through the other
                    ' search path.
                    If _siteContext.ServerInfo.Mode = ServerMode.SharePoint2007 OrElse _siteContext.ServerInfo.Mode = ServerMode.SharePoint2010 Then
                        RunSearch(_pageNumber, _pageSize2)
                    Else
                        _pageNumber = 0
                        ExecuteSearchAndUpdateView()
                    End If
                Case App.Strings.StringTable.DecodeAt58472Len32
                    processStatusUpdater.UpdateStatus(App.Strings.StringTable.DecodeAt59478Len72)
                    If _siteContext.ServerInfo.Mode = ServerMode.SharePoint2007 OrElse _siteContext.ServerInfo.Mode = ServerMode.SharePoint2010 Then
                        ExecuteSearch()
                    Else
                        _pageNumber = 0
                        ExecuteSearchAndUpdateView()
                    End If
                Case App.Strings.StringTable.DecodeAt47600Len12
                    processStatusUpdater.UpdateStatus(App.Strings.StringTable.DecodeAt92326Len62)
                    UpdateSearchControls()
                Case App.Strings.StringTable.GetTableText380
                    ' Connecting shows an indeterminate bar, since the connect step reports no
                    ' progress steps.
                    processStatusUpdater.SetBusy(True)
                    processStatusUpdater.SetIndeterminate(True)
                    processStatusUpdater.UpdateStatus(App.Strings.StringTable.DecodeAt32866Len64)
                    ConnectToSite()
                Case App.Strings.StringTable.DecodeAt10346Len32
                    ' The status is forced to 100 after processing, so the bar ends full however
                    ' the work reported progress.
                    ProcessSelectedItems()
                    processStatusUpdater.UpdateStatus(App.Strings.StringTable.DecodeAt56786Len30, 100)
            End Select
        Catch ex As Exception
            ' Failures are logged with the action name and not rethrown; the Finally block still
            ' clears the busy and indeterminate states.
            Logging.ErrorLogger.Instance.WriteToLog(App.Strings.StringTable.DecodeAt28676Len34, App.Strings.StringTable.GetTableText384, e.ActionName, ex.Message)
        Finally
            processStatusUpdater.SetBusy(False)
            processStatusUpdater.SetIndeterminate(False)
        End Try
    End Sub

    ''' <summary>
    ''' Assigning a new reporter to the WithEvents field hooks OnActionRequested through its Handles
    ''' clause, and setting the field to Nothing after Run unhooks it, so each call gets a fresh
    ''' reporter.
    ''' </summary>
    Private Sub RunWithProgress(ByVal node As TreeNode, ByVal action As String)
        processStatusUpdater = New StatusReporting.ProcessStatusReporter(True)
        ' Repaints the form before the reporter starts, so pending UI changes such as a tab switch
        ' show first.
        Me.Refresh()
        processStatusUpdater.Run(Me, action, node)
        processStatusUpdater = Nothing
    End Sub

    ''' <summary>
    ''' Writes the favorites to a file under the application data folder; a write failure is logged
    ''' and swallowed, so the caller goes on.
    ''' </summary>
    Private Sub SaveFavorite()
        Try
            ConfigHelpers.SettingsSerializer(Of FavoriteSettings).Save(_favoriteSettings, String.Concat(ConfigHelpers.AppDataPaths.DataFolder, App.Strings.StringTable.DecodeAt99446Len28))
        Catch ex As Exception
            Logging.ErrorLogger.Instance.WriteToLog(App.Strings.StringTable.DecodeAt28676Len34, App.Strings.StringTable.DecodeAt56198Len36, ex.Message)
        End Try
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Wraps _dirtyFlag with no side effects; setting it raises no event.
    ''' </summary>
    Public Property IsDirty() As Boolean
        Get
            Return _dirtyFlag
        End Get
        Set(ByVal value As Boolean)
            _dirtyFlag = value
        End Set
    End Property

#End Region

#Region "Control Events"

    ''' <summary>
    ''' The dialog opens at the current destination text, and the chosen folder is written to the
    ''' destination combo box only when the user confirms with OK.
    ''' </summary>
    Private Sub OnBrowseDestinationClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        FileSystemFolderBrowserDialog.SelectedPath = DestinationURLTextBox.Text.Trim
        If FileSystemFolderBrowserDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            DestinationURLComboBox.Text = FileSystemFolderBrowserDialog.SelectedPath
        End If
    End Sub

    Private Sub OnSourceItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles SourceListView.ItemSelectionChanged
        UpdateItemCountLabel(SourceListView, SourceItemsCountLabel)
    End Sub

    ''' <summary>
    ''' Shows the selection count only while the list has focus and at least one item is selected;
    ''' otherwise it shows the total. For example, 3 selected of 20 with focus shows 3, and after
    ''' focus leaves it shows 20. Any error blanks the label and is logged.
    ''' </summary>
    Public Shared Sub UpdateItemCountLabel(ByVal listView As ExportItems.ItemListView, ByVal countLabel As ToolStripLabel)
        Dim selectedCount As Integer = 0
        Dim totalCount As Integer = 0

        Try
            selectedCount = listView.SelectedItems.Count
            totalCount = listView.Items.Count

            If selectedCount > 0 And listView.Focused = True Then
                countLabel.Text = String.Format(App.Strings.StringTable.DecodeAt55576Len40, selectedCount)
            Else
                countLabel.Text = String.Format(App.Strings.StringTable.DecodeAt55576Len24, totalCount)
            End If
        Catch ex As Exception
            countLabel.Text = String.Empty
            Logging.ErrorLogger.Instance.WriteToLog(App.Strings.StringTable.DecodeAt28676Len34, App.Strings.StringTable.DecodeAt54266Len28, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the selected tree node from the server and recounts the list.
    ''' </summary>
    Private Sub OnSourceNodeSelected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshToolStripButton.Click
        SourceTreeView.RefreshNode(SourceTreeView.SelectedNode)
        UpdateSourceCountLabel()
    End Sub

    ''' <summary>
    ''' The three filter menu items act as a radio group: each handler checks itself, clears the
    ''' other two, sets the tree node type, then refreshes the selected node so the new filter
    ''' applies at once.
    ''' </summary>
    Private Sub OnShowFoldersOnlyClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowFoldersOnly.Click
        ShowFoldersOnly.Checked = True
        ShowFilesOnlyToolStripMenuItem.Checked = False
        ShowAllToolStripMenuItem.Checked = False
        SourceTreeView.SetNodeType(SPTreeNodeType.Folder)
        SourceListView.ShowFolders(True)
        SourceTreeView.RefreshNode(SourceTreeView.SelectedNode)
        UpdateSourceCountLabel()
    End Sub

    Private Sub OnShowFilesOnlyClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowFilesOnlyToolStripMenuItem.Click
        ShowFoldersOnly.Checked = False
        ShowFilesOnlyToolStripMenuItem.Checked = True
        ShowAllToolStripMenuItem.Checked = False
        SourceTreeView.SetNodeType(SPTreeNodeType.File)
        ' Files-only is the one mode that hides folders in the list; both other modes pass True.
        SourceListView.ShowFolders(False)
        SourceTreeView.RefreshNode(SourceTreeView.SelectedNode)
        UpdateSourceCountLabel()
    End Sub

    Private Sub OnShowAllClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAllToolStripMenuItem.Click
        ShowFoldersOnly.Checked = False
        ShowFilesOnlyToolStripMenuItem.Checked = False
        ShowAllToolStripMenuItem.Checked = True
        SourceTreeView.SetNodeType(SPTreeNodeType.All)
        SourceListView.ShowFolders(True)
        SourceTreeView.RefreshNode(SourceTreeView.SelectedNode)
        UpdateSourceCountLabel()
    End Sub

    Private Sub OnGoButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExploreButton.Click
        NavigateToSourcePath()
    End Sub

    ''' <summary>
    ''' Joins the source path and the visible folder field, then loads the tree only for a target it
    ''' accepts. An empty source path does nothing.
    ''' </summary>
    Private Sub NavigateToSourcePath()
        Dim sourcePath As String = Nothing
        Dim folderPath As String = Nothing
        Dim objectType As RemoteObjectType = Nothing
        Dim remoteObject As Object = Nothing
        Dim fullPath As String = Nothing

        Try
            sourcePath = SourcePathTextBox.Text
            If FolderUrlTextBox.Visible Then
                folderPath = FolderUrlTextBox.Text.Trim
            ElseIf FolderURLComboBox.Visible Then
                folderPath = FolderURLComboBox.Text.Trim
            End If
            If Not String.IsNullOrEmpty(sourcePath) Then
                ' An empty folder path, or one starting with the GetTableText043 prefix, turns off
                ' the view menu until a list change turns it back on.
                If folderPath.StartsWith(App.Strings.StringTable.GetTableText043) Or String.IsNullOrEmpty(folderPath) Then
                    SourceViewOptions.Enabled = False
                End If

                fullPath = String.Concat(sourcePath, folderPath)
                ' Trailing slashes, backslashes and spaces are cut, so "site" plus "/Docs/" gives
                ' "site/Docs". With an empty folder, "site" stays "site" and matches the text box,
                ' but "site/" becomes "site" and so goes through the resolver instead.
                fullPath = fullPath.TrimEnd("/"c, " "c, "\"c)

                ' A path equal to the source path, compared without regard to case, loads directly
                ' with no server lookup.
                If String.Equals(fullPath, SourcePathTextBox.Text, StringComparison.InvariantCultureIgnoreCase) Then
                    LoadSourceTreeFromPath(fullPath)
                ElseIf _siteContext IsNot Nothing Then
                    ' The site context resolver sets objectType by reference; a folder or web
                    ' loads at once.
                    remoteObject = _siteContext.GetRemoteObject(fullPath, objectType)

                    If objectType = RemoteObjectType.Folder Or objectType = RemoteObjectType.Web Then
                        LoadSourceTreeFromPath(fullPath)
                    Else
                        ' Anything else is resolved again through the source web's resolver, which
                        ' also accepts a list; any other type gets a warning and the tree stays as
                        ' it was.
                        remoteObject = SourceWeb.RequestManager.ObjectResolver.GetRemoteObject(fullPath, objectType)
                        If objectType = RemoteObjectType.List Or objectType = RemoteObjectType.Folder Or objectType = RemoteObjectType.Web Then
                            LoadSourceTreeFromPath(fullPath)
                        Else
                            MessageBox.Show(App.Strings.StringTable.DecodeAt124424Len128, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Logging.ErrorLogger.Instance.WriteToLog(App.Strings.StringTable.DecodeAt28676Len34, App.Strings.StringTable.DecodeAt51978Len22, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Calls from a worker thread are re-sent through Invoke to the UI thread, where InvokeRequired
    ''' is False and the item is added.
    ''' </summary>
    Private Sub AddSourceViewItem(ByVal item As ExportItems.SourceViewMenuItem)
        If Me.SourceViewList.InvokeRequired Then
            Me.Invoke(New ItemImportForm.AddItemDelegate(AddressOf AddSourceViewItem), New Object() {item})
        Else
            Me.SourceViewList.Items.Add(item)
        End If
    End Sub

    ''' <summary>
    ''' Clears any applied view from the tree (no filter, empty view id, not applied); it marshals
    ''' itself to the UI thread the same way.
    ''' </summary>
    Private Sub RefreshSourceTree()
        If Me.SourceTreeView.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf RefreshSourceTree))
        Else
            SourceTreeView.SetViewFilter(Nothing)
            SourceTreeView.SetViewId(Guid.Empty)
            SourceTreeView.IsViewApplied = False
        End If
    End Sub

    Private Sub LoadSourceViews(ByVal sender As Object, ByVal e As ListChangeEventArgs) Handles SourceTreeView.ListChange
        Dim viewItem As ExportItems.SourceViewMenuItem
        Try
            ' ListChange is raised on the tree's loading thread, so the menu is set on the UI thread.
            Me.Invoke(New MethodInvoker(Sub()
                                            SourceViewOptions.Enabled = True
                                            SourceViewList.Text = String.Empty
                                        End Sub))
            Me.Invoke(New MethodInvoker(AddressOf SourceViewList.Items.Clear))

            ' Every view of the new list becomes an unchecked menu item wired to
            ' OnSourceViewItemClick, so no view is shown as chosen until the user picks one.
            For Each viewInfo As SPView In e.Views
                viewItem = New ExportItems.SourceViewMenuItem(viewInfo, AddressOf OnSourceViewItemClick)
                viewItem.Checked = False
                AddSourceViewItem(viewItem)
            Next

            ' The tree is reset to no view after the menu is rebuilt, so a filter from the
            ' previous list does not carry over.
            RefreshSourceTree()
        Catch ex As Exception
            Logging.ErrorLogger.Instance.WriteToLog(App.Strings.StringTable.DecodeAt28676Len34, App.Strings.StringTable.DecodeAt51626Len50, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps at most one view checked: the previous pick is unchecked, the new one is checked and
    ''' its filter, id and applied state are pushed to the tree before a refresh. Clicking the
    ''' current view again skips the refresh and only recounts.
    ''' </summary>
    Private Sub OnSourceViewItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim viewItem As ExportItems.SourceViewMenuItem
        viewItem = CType(sender, ExportItems.SourceViewMenuItem)
        Try
            If _selectedView IsNot Nothing AndAlso _selectedView IsNot viewItem Then
                _selectedView.Checked = False
            End If

            If _selectedView IsNot viewItem Then
                _selectedView = viewItem
                _selectedView.Checked = True
                SourceViewOptions.Text = viewItem.Text
                SourceItemsCountLabel.Text = viewItem.Text
                SourceTreeView.SetViewFilter(viewItem.Filter())
                SourceTreeView.SetViewId(viewItem.ViewId)
                SourceTreeView.IsViewApplied = viewItem.IsApplied()
                SourceTreeView.RefreshNode(SourceTreeView.SelectedNode)
            End If

            UpdateSourceCountLabel()
        Catch ex As Exception
            Logging.ErrorLogger.Instance.WriteToLog(App.Strings.StringTable.DecodeAt28676Len34, App.Strings.StringTable.DecodeAt50526Len48, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The label falls back to a fixed prefix when the view menu shows the DecodeAt50092Len24 text;
    ''' otherwise it is the view name, a separator, the list count and a suffix.
    ''' </summary>
    Private Sub UpdateSourceCountLabel()
        If SourceViewOptions.Text = App.Strings.StringTable.DecodeAt50092Len24 Then
            SourceItemsCountLabel.Text = String.Concat(App.Strings.StringTable.DecodeAt49452Len20, SourceListView.Items.Count, App.Strings.StringTable.DecodeAt48932Len16)
        Else
            SourceItemsCountLabel.Text = String.Concat(SourceViewOptions.Text, App.Strings.StringTable.DecodeAt1820Len6, SourceListView.Items.Count, App.Strings.StringTable.DecodeAt48932Len16)
        End If
    End Sub

    ''' <summary>
    ''' Enter in either folder input runs the same navigation as the explore button.
    ''' </summary>
    Private Sub OnPathKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FolderUrlTextBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            NavigateToSourcePath()
        End If
    End Sub

    Private Sub OnFolderKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FolderURLComboBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            NavigateToSourcePath()
        End If
    End Sub

    Private Sub OnNavigateUpClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpToolStripButton.Click
        ' Moves the selection to the parent node; Select returns focus to the tree.
        SourceTreeView.SelectedNode = SourceTreeView.SelectedNode.Parent
        SourceTreeView.Select()
    End Sub

    ''' <summary>
    ''' Reloads the tree from the connected site's own URL.
    ''' </summary>
    Private Sub OnWebSelected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectedSiteToolStripMenuItem.Click
        LoadSourceTreeFromPath(_siteContext.SiteUrl())
    End Sub

    Private Sub OnResetPathClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RootSiteToolStripMenuItem.Click
        Try
            ' The text box is set before loading, so later path joins in NavigateToSourcePath
            ' start from this URL.
            SourcePathTextBox.Text = _destinationSiteUrl
            LoadSourceTreeFromPath(_destinationSiteUrl)
        Catch ex As Exception
            Logging.ErrorLogger.Instance.WriteToLog(App.Strings.StringTable.DecodeAt28676Len34, App.Strings.StringTable.DecodeAt48696Len58, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only for modes at or above SharePoint2010 by enum order; the search service type then sets
    ''' which search controls are enabled. A type outside these three leaves the controls as they
    ''' were.
    ''' </summary>
    Private Sub UpdateSearchControls()
        Try
            If _siteContext.ServerInfo.Mode >= ServerMode.SharePoint2010 Then
                Dim searchSettings As Search.SearchService
                searchSettings = _siteContext.SearchSettings
                _searchServiceType = searchSettings.ServiceType
                ' The 2013 service disables the text box and button but leaves the advanced link
                ' as it was.
                If _searchServiceType = SearchServiceType.SharepointServer2013Search Then
                    SearchTextBox.Enabled = False
                    SearchButton.Enabled = False
                ElseIf _searchServiceType = SearchServiceType.SharepointServer2010Search Then
                    AdvancedSearchLinkLabel.Enabled = True
                    SearchTextBox.Enabled = True
                    SearchButton.Enabled = True
                ElseIf _searchServiceType = SearchServiceType.WindowsServer2008Search Then
                    SearchTextBox.Enabled = True
                    SearchButton.Enabled = True
                    AdvancedSearchLinkLabel.Enabled = False
                End If
            End If
        Catch ex As Exception
            Logging.ErrorLogger.Instance.WriteToLog(App.Strings.StringTable.DecodeAt28676Len34, App.Strings.StringTable.DecodeAt47600Len46, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a query from the site's search settings, and the row limit, page number, stemming,
    ''' duplicate trimming and relevance options come from the task settings. The query text is the
    ''' search text, a separator, and the formatted source path.
    ''' </summary>
    Private Sub RunSearch(ByVal pageNumber As Long, ByVal pageSize As Long)
        Dim queryText As String

        Try
            _searchRequest = _siteContext.CreateSearchQuery(_siteContext.SearchSettings)
            DirectCast(_searchRequest, Search.Query).SetRowLimit(_taskSettings.SearchRuleSettings.rowLimit)
            DirectCast(_searchRequest, Search.Query).SetPageNumber(pageNumber)

            queryText = String.Concat(SearchTextBox.Text, App.Strings.StringTable.DecodeAt46638Len12, SecureStrings.ServerNameFormatter.FormatPath(SourcePathTextBox.Text))

            ' The current-folder enumeration level appends a further clause to the query text.
            If _taskSettings.SearchRuleSettings.SearchEnumeration = SearchEnumerationLevel.CurrentFolder Then
                queryText &= App.Strings.StringTable.DecodeAt46412Len114
            End If

            DirectCast(_searchRequest, Search.Query).SetQueryText(queryText.Trim)
            DirectCast(_searchRequest, Search.Query).SetEnableStemming(_taskSettings.SearchRuleSettings.EnableStemming)
            DirectCast(_searchRequest, Search.Query).SetTrimDuplicates(_taskSettings.SearchRuleSettings.TrimDuplicates)
            DirectCast(_searchRequest, Search.Query).SetIncludeRelevantResults(_taskSettings.SearchRuleSettings.IncludeRelevanceResults)

            ' The tree view gets its list view, site URL, request manager, service type and query
            ' before LoadResults, since loading depends on all of them.
            SearchTreeView.SetListView(SearchListView)
            SearchTreeView.SetSiteUrl(_siteContext.SiteUrl())
            SearchTreeView.SetRequestManager(_siteContext.RequestManager)
            SearchTreeView.SetServiceType(_siteContext.SearchSettings.ServiceType)
            SearchTreeView.SetQuery(DirectCast(_searchRequest, Search.Query))
            SearchTreeView.LoadResults()

            ' The total is read only after LoadResults has run. For example, 250 rows turns on
            ' Next and the page box, while exactly 100 fits one page and leaves them off.
            _totalResults = CLng(DirectCast(_searchRequest, Search.Query).TotalRows())
            If _totalResults > 0 Then
                If _totalResults > 100 Then
                    NextButton.Enabled = True
                    PageCountTextBox.Enabled = True
                End If
                SearchListView.Focus()
                SearchListView.Select()
            Else
                ' Zero hits shows a message owned by the progress form, so it appears above the
                ' progress window.
                MessageBox.Show(processStatusUpdater.ProgressForm(), App.Strings.StringTable.DecodeAt79860Len750, App.Strings.StringTable.DecodeAt446Len14, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Logging.ErrorLogger.Instance.WriteToLog(App.Strings.StringTable.DecodeAt28676Len34, App.Strings.StringTable.GetTableText322, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Puts both page counters back to 1 and the page size to 100, the size OnActionRequested later
    ''' passes to RunSearch, and empties the result list.
    ''' </summary>
    Private Sub ResetSearchState()
        _currentPage2 = 1
        _pageNumber = 1
        _pageSize2 = 100
        _isExportRunning = False
        SearchListView.Items.Clear()
    End Sub

    ''' <summary>
    ''' Zero results shows a fixed text; otherwise a prefix followed by _currentPage.
    ''' </summary>
    Private Sub UpdateSearchCountLabel()
        If _totalResults = 0 Then
            SearchItemsCountLabel.Text = App.Strings.StringTable.DecodeAt32980Len32
        Else
            SearchItemsCountLabel.Text = App.Strings.StringTable.DecodeAt32496Len26 & _currentPage
        End If
    End Sub

    Private Sub OnSearchClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        ' Since _searchQuery is cleared first, it is always rebuilt from the trimmed search text
        ' and the site URL before the search starts.
        _searchQuery = String.Empty
        If (String.IsNullOrEmpty(_searchQuery)) Then
            _searchQuery = String.Format(App.Strings.StringTable.DecodeAt32228Len88, SearchTextBox.Text.Trim, _siteContext.SiteUrl())
        End If
        StartSearch()
        UpdateItemCountLabel(SearchListView, SearchCountItemLabel)
    End Sub

    ''' <summary>
    ''' The flag is cleared here and set True in StartSearch. This path runs the search directly,
    ''' without RunWithProgress.
    ''' </summary>
    Private Sub OnAdvancedSearchLinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AdvancedSearchLinkLabel.LinkClicked
        _isAdvancedSearch = False
        Try
            Dim searchForm As ExportItems.AdvancedSearchForm
            searchForm = New ExportItems.AdvancedSearchForm(_taskSettings.ModuleName, _siteContext, _taskSettings.SearchRuleSettings)
            ' Nothing changes on cancel except the count label refresh below.
            If searchForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                ClearSearchResults()
                _searchQuery = searchForm.QueryText
                _refinerText = searchForm.RefinerText
                SourceTabControl.SelectTab(SearchResultsTabPage)
                ResetSearchState()
                ' Modes up to SharePoint2010 take the total from _legacySearch after
                ' ExecuteSearch; later modes restart at page 0 and take it from _keywordSearch.
                If _siteContext.ServerInfo.Mode <= ServerMode.SharePoint2010 Then
                    ExecuteSearch()
                    _totalResults = CType(_legacySearch, Search.Query).TotalRows()
                Else
                    _pageNumber = 0
                    ExecuteSearchAndUpdateView()
                    _totalResults = CType(_keywordSearch, Search.Query).TotalRows()
                End If
                ' Uses the same 100-row threshold as RunSearch to turn on paging.
                If _totalResults > 100 Then
                    NextButton.Enabled = True
                    PageCountTextBox.Enabled = True
                End If
                UpdatePageCountDisplay()
                SearchListView.Focus()
                SearchListView.Select()
            End If
            UpdateItemCountLabel(SearchListView, SearchCountItemLabel)

        Catch ex As Exception
            Logging.ErrorLogger.Instance.WriteToLog(App.Strings.StringTable.DecodeAt28676Len34, App.Strings.StringTable.DecodeAt30508Len70, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Blank or whitespace-only text only warns and returns focus to the box; otherwise paging is
    ''' reset, the search web URL is set to the connected site, and the search key is run under a
    ''' progress reporter.
    ''' </summary>
    Private Sub StartSearch()
        If String.IsNullOrEmpty(SearchTextBox.Text.Trim) Then
            MessageBox.Show(App.Strings.StringTable.DecodeAt29466Len74, App.Strings.StringTable.DecodeAt446Len14, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            SearchTextBox.Focus()
        Else
            _isAdvancedSearch = True
            ResetSearchState()
            _taskSettings.SearchRuleSettings.WebUrl = _siteContext.SiteUrl()
            SourceTabControl.SelectTab(SearchResultsTabPage)
            RunWithProgress(Nothing, App.Strings.StringTable.GetTableText322)
            UpdatePageCountDisplay()
            SearchListView.Select()
            SearchListView.Focus()
        End If
    End Sub

#End Region

End Class
End Namespace
