' Handles paging, rule-based searching, row processing, close checks and grey hint text for a
' browser form with two result panels. The upper side uses lookupService, SearchTextBox and
' OptionsPanel, and is counted from ItemsView; the lower side uses secondaryLookupService,
' MainTextBox and DetailsPanel, and is counted from SourceView. _isSearchRequested decides which
' side LoadCurrentPage and ApplyPageNumberInput work on. _isForwardPaging decides between
' computing start rows from page numbers and stepping back by 100 rows. Each search picks its
' routine from the service object's type: values up to 2 use the plain or display-rules searches,
' and higher values use the rules-based ones.
Imports Pelvera.SharePoint.Remoting.UI

Namespace MetadataViewer

    Partial Public Class SharePointBrowserForm
        Inherits Form


        ''' <summary>
        ''' Reloads one side of the form with a page size of 100. Forward paging turns page numbers
        ''' into 1-based start rows; otherwise both start rows drop by 100, and the active side's
        ''' page number drops by one. Example: _forwardPageNumber 3 gives start row 3*100-99 = 201,
        ''' and a backward step from 201 gives 101.
        ''' </summary>
        Private Sub LoadCurrentPage()
            Try
                _currentSearchPage = 1
                If _isForwardPaging Then
                    _destinationPageIndex = (_forwardPageNumber * 100) - 99
                    _backwardStartRow = (_backwardPageNumber * 100) - 99
                Else
                    _destinationPageIndex = (_destinationPageIndex - 100)
                    _backwardStartRow = (_backwardStartRow - 100)
                End If

                ' The upper side is reloaded when a search was requested; otherwise the lower side
                ' is reloaded.
                If _isSearchRequested Then
                    If Not _isForwardPaging Then
                        _forwardPageNumber = (_forwardPageNumber - 1)
                    End If

                    ' Object types up to 2 use either the display-rules search or the plain
                    ' search, chosen by whether the upper link label enabled rule search; higher
                    ' types always use the rules-based search.
                    If CInt(lookupService.GetServiceObject().GetObjectType()) <= 2 Then
                        If _destinationSearchEnabled Then
                            SearchWithDisplayRules(lookupService, SearchTextBox.Text.Trim, _searchText, OptionsPanel, _destinationPageIndex)
                        Else
                            SearchUpperPlain(lookupService, SearchTextBox.Text.Trim, _searchText, OptionsPanel, _destinationPageIndex)
                        End If
                    Else
                        SearchUpperWithRules(lookupService, SearchTextBox.Text.Trim, _searchText, OptionsPanel, _destinationPageIndex)
                    End If
                Else
                    If Not _isForwardPaging Then
                        _backwardPageNumber = (_backwardPageNumber - 1)
                    End If
                    If CInt(secondaryLookupService.GetServiceObject().GetObjectType()) <= 2 Then
                        ' The lower link label sets this flag and the keyword search clears it, so
                        ' paging repeats the same kind of search that produced the current
                        ' results.
                        If _isDestinationSearchMode Then
                            SearchWithDisplayRules(secondaryLookupService, MainTextBox.Text, _destinationSearchKeyword, DetailsPanel, _backwardStartRow)
                        Else
                            SearchLowerPlain(secondaryLookupService, MainTextBox.Text.Trim, _destinationSearchKeyword, DetailsPanel, _backwardStartRow)
                        End If
                    Else
                        SearchLowerWithRules(secondaryLookupService, MainTextBox.Text.Trim, _destinationSearchKeyword, DetailsPanel, _backwardStartRow)
                    End If
                End If
            Catch ex As Exception
                ' Failures are only logged with their message, and the page fields keep whatever
                ' values they had reached before the search threw.
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LogSourceKey(), ExportWizard.Strings2.LoadCurrentPageKey(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Reads a page number typed into the upper or lower filter box, stores one less than it as
        ''' that side's page number and calls GoToNextPage. Example: typing 5 stores 4.
        ''' Convert.ToInt64 throws on empty or non-numeric text; the Catch logs that and nothing is
        ''' loaded.
        ''' </summary>
        Private Sub ApplyPageNumberInput()
            Try
                Dim startIndex As Long
                If _isSearchRequested Then
                    startIndex = Convert.ToInt64(FilterTextBox.Text.Trim)
                    _forwardPageNumber = startIndex
                    If startIndex >= _forwardPageNumber Then
                        _forwardPageNumber = startIndex - 1
                        GoToNextPage()
                    Else
                        LoadCurrentPage()
                    End If
                Else
                    startIndex = Convert.ToInt64(SecondaryFilterBox.Text.Trim)
                    _backwardPageNumber = startIndex
                    If startIndex >= _backwardPageNumber Then
                        _backwardPageNumber = startIndex - 1
                        GoToNextPage()
                    Else
                        LoadCurrentPage()
                    End If
                End If
                ' Forward paging is switched off after the jump, so a later reload through
                ' LoadCurrentPage steps back by 100 rows instead of recomputing from page numbers.
                _isForwardPaging = False
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LogSourceKey(), ExportWizard.Strings2.ApplyPageNumberKey(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Runs a keyword search on the lower side from NameTextBox. Rule mode stays off, so later
        ''' paging through LoadCurrentPage uses the plain search for types up to 2.
        ''' </summary>
        Private Sub RunDestinationSearch(ByVal sender As Object, ByVal e As EventArgs) Handles DestinationSearchButton.Click
            CountLabel.Text = ""
            _isSearchRequested = False
            _isDestinationSearchMode = False
            ResetLowerPanel()
            ' Gray text means the box still shows its hint, so the keyword becomes empty instead
            ' of the hint text.
            _destinationSearchKeyword = CStr(IIf((NameTextBox.ForeColor = Color.Gray), "", NameTextBox.Text.Trim))
            _destinationSearchTitle = String.Empty
            _destinationFolderPath = String.Empty
            ' The title was just emptied, so this branch always runs and builds the title from the
            ' box text and the lower service's object name.
            If String.IsNullOrEmpty(_destinationSearchTitle) Then
                _destinationSearchTitle = String.Format(ExportWizard.Strings2.SearchQueryFormat(), NameTextBox.Text.Trim, secondaryLookupService.GetObjectName())
            End If
            ' Types up to 2 keep the current start row; higher types restart from row 0.
            If CInt(secondaryLookupService.GetServiceObject().GetObjectType()) <= 2 Then
                SearchLowerPlain(secondaryLookupService, MainTextBox.Text, _destinationSearchKeyword, DetailsPanel, _backwardStartRow)
            Else
                _backwardStartRow = 0
                SearchLowerWithRules(secondaryLookupService, MainTextBox.Text, _destinationSearchKeyword, DetailsPanel, _backwardStartRow)
            End If
            ' The count is read from SourceView only after the search call has returned.
            CountLabel.Text = ExportWizard.Strings2.ItemCountPrefix() & SourceView.Items.Count.ToString()
        End Sub

        ''' <summary>
        ''' Always pages the lower side, because it clears _isSearchRequested first. With forward
        ''' paging on, typed input is applied only when ValidatePageNumber accepts it; otherwise one
        ''' page back is loaded.
        ''' </summary>
        Private Sub OnPreviousPageClick(ByVal sender As Object, ByVal e As EventArgs) Handles PreviousPageButton.Click
            CountLabel.Text = ""
            _isSearchRequested = False
            If _isForwardPaging Then
                If ValidatePageNumber() Then
                    ApplyPageNumberInput()
                End If
            Else
                LoadCurrentPage()
            End If
            CountLabel.Text = ExportWizard.Strings2.ItemCountPrefix() & SourceView.Items.Count.ToString()
        End Sub

        ''' <summary>
        ''' Works like the previous-page handler, except that without forward paging it calls
        ''' GoToNextPage.
        ''' </summary>
        Private Sub OnNextPageClick(ByVal sender As Object, ByVal e As EventArgs) Handles NextPageButton.Click
            CountLabel.Text = ""
            _isSearchRequested = False
            If _isForwardPaging Then
                If ValidatePageNumber() Then
                    ApplyPageNumberInput()
                End If
            Else
                GoToNextPage()
            End If
            CountLabel.Text = ExportWizard.Strings2.ItemCountPrefix() & SourceView.Items.Count.ToString()
        End Sub

        ''' <summary>
        ''' Opens the rule dialog for the upper side. The rules object is created once and handed to
        ''' each new dialog, so earlier rules show up again. On OK, the selected path becomes both
        ''' filter and search text. For types up to 2 the search runs only when a path was chosen,
        ''' while higher types restart at row 0 and always search.
        ''' </summary>
        Private Sub OnSourceSearchLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles SourceSearchLinkLabel.LinkClicked
            NavigationLabel.Text = ""
            _isSearchRequested = True
            _destinationSearchEnabled = True
            ' Rule searches start again from page 1.
            _forwardPageNumber = 1
            ResetUpperPanel()

            If _destinationSearchRules Is Nothing Then
                _destinationSearchRules = New SearchRules()
            End If

            _searchRuleDialog = New ITreeModel.SearchRuleApplier(_taskSettings.GetSiteConnection(), lookupService, _destinationSearchRules)
            _searchRuleDialog.SetSearchRules(_destinationSearchRules)
            If _searchRuleDialog.ShowDialog() = DialogResult.OK Then
                _destinationSearchFilter = _searchRuleDialog.GetSelectedPath()
                _searchText = _searchRuleDialog.GetSelectedPath()
                _selectedSearchRules = _searchRuleDialog.GetSearchRules()
                _searchFilter = _searchRuleDialog.GetFilter()
                If CInt(lookupService.GetServiceObject().GetObjectType()) <= 2 Then
                    If Not String.IsNullOrEmpty(_searchText) Then
                        SearchWithDisplayRules(lookupService, SearchTextBox.Text.Trim, _searchText, OptionsPanel, _destinationPageIndex)
                    End If
                Else
                    _destinationPageIndex = 0
                    SearchUpperWithRules(lookupService, SearchTextBox.Text.Trim, _searchText, OptionsPanel, _destinationPageIndex)
                End If
            End If
            ' The upper result count goes into NavigationLabel, not CountLabel.
            NavigationLabel.Text = ExportWizard.Strings2.ItemCountPrefix() & ItemsView.Items.Count.ToString()
        End Sub

        ''' <summary>
        ''' Works like the source link handler, but for the lower side: it uses
        ''' secondaryLookupService and _advancedSearchRules, stores the selected path as both title
        ''' and keyword, and stores the filter as the folder path. It sets _isDestinationSearchMode
        ''' so paging keeps using the display-rules search for types up to 2.
        ''' </summary>
        Private Sub OnDestinationSearchLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles DestinationSearchLinkLabel.LinkClicked
            _isSearchRequested = False
            CountLabel.Text = ""
            _isDestinationSearchMode = True
            _backwardPageNumber = 1
            ResetLowerPanel()

            If _advancedSearchRules Is Nothing Then
                _advancedSearchRules = New SearchRules()
            End If

            _searchRuleDialog = New ITreeModel.SearchRuleApplier(_taskSettings.GetSiteConnection(), secondaryLookupService, _advancedSearchRules)
            _searchRuleDialog.SetSearchRules(_advancedSearchRules)
            If _searchRuleDialog.ShowDialog() = DialogResult.OK Then
                _destinationSearchTitle = _searchRuleDialog.GetSelectedPath()
                _destinationSearchKeyword = _searchRuleDialog.GetSelectedPath()
                _selectedSearchRules = _searchRuleDialog.GetSearchRules()
                _destinationFolderPath = _searchRuleDialog.GetFilter()
                If CInt(secondaryLookupService.GetServiceObject().GetObjectType()) <= 2 Then
                    If Not String.IsNullOrEmpty(_destinationSearchKeyword) Then
                        SearchWithDisplayRules(secondaryLookupService, MainTextBox.Text, _destinationSearchKeyword, DetailsPanel, _backwardStartRow)
                    End If
                Else
                    _backwardStartRow = 0
                    SearchLowerWithRules(secondaryLookupService, MainTextBox.Text, _destinationSearchKeyword, DetailsPanel, _backwardStartRow)
                End If
            End If
            CountLabel.Text = ExportWizard.Strings2.ItemCountPrefix() & SourceView.Items.Count.ToString()
        End Sub

        ''' <summary>
        ''' Enter in NameTextBox runs the same lower keyword search as the search button; other keys
        ''' are ignored.
        ''' </summary>
        Private Sub OnSearchKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles NameTextBox.KeyDown
            If e.KeyCode = Keys.Enter Then
                CountLabel.Text = ""
                _isSearchRequested = False
                _isDestinationSearchMode = False
                ResetLowerPanel()
                _destinationSearchKeyword = CStr(IIf((NameTextBox.ForeColor = Color.Gray), "", NameTextBox.Text.Trim))
                _destinationSearchTitle = String.Empty
                _destinationFolderPath = String.Empty
                If String.IsNullOrEmpty(_destinationSearchTitle) Then
                    _destinationSearchTitle = String.Format(ExportWizard.Strings2.SearchQueryFormat(), NameTextBox.Text.Trim, secondaryLookupService.GetObjectName())
                End If
                If CInt(secondaryLookupService.GetServiceObject().GetObjectType()) <= 2 Then
                    SearchLowerPlain(secondaryLookupService, MainTextBox.Text, _destinationSearchKeyword, DetailsPanel, _backwardStartRow)
                Else
                    _backwardStartRow = 0
                    SearchLowerWithRules(secondaryLookupService, MainTextBox.Text, _destinationSearchKeyword, DetailsPanel, _backwardStartRow)
                End If
                CountLabel.Text = ExportWizard.Strings2.ItemCountPrefix() & SourceView.Items.Count.ToString()
            End If
        End Sub

        Private Sub OnFormLoaded(ByVal sender As Object, ByVal e As EventArgs)
            Try
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LogSourceKey(), ExportWizard.Strings2.FormLoadedKey(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Takes the grid's current row, if there is one, and adds its title under its key to the
        ''' task's item mappings, then passes the row's comments text to AddMissingEntry. A DBNull
        ''' comments cell is replaced by the empty text string. Double buffering and the loading
        ''' image are switched off in Finally, so they are reset even when a row fails and the error
        ''' is logged.
        ''' </summary>
        Private Sub ProcessSelectedRows()
            Dim lstListNodesToLoadListItems As New List(Of DataGridViewRow)
            Dim _strComments As String = String.Empty
            Try
                processStatusUpdater.UpdateStatusText(ExportWizard.Strings2.ProcessingStatusText())
                processStatusUpdater.ShowLoadingImage(True)
                AppHost.GridHelper.SetDoubleBuffered(GridView.Handle)
                ' Only the current row is processed. With no current row the loop does nothing,
                ' and only the toolbar buttons are updated.
                If GridView.CurrentRow IsNot Nothing Then
                    lstListNodesToLoadListItems.Add(GridView.CurrentRow)
                End If
                For Each row As DataGridViewRow In lstListNodesToLoadListItems
                    _strComments = CStr(IIf(DBNull.Value.Equals(row.Cells(ExportWizard.Strings2.CommentsCellKey()).Value), ExportWizard.Strings2.EmptyText(), row.Cells(ExportWizard.Strings2.CommentsCellKey()).Value))
                    _taskSettings.GetItemMappings().Add(CStr(row.Cells(ExportWizard.Strings2.NextRowCellKey()).Value), CStr(row.Cells(ExportWizard.Strings2.TitleCellKey()).Value))
                    AddMissingEntry(_strComments)
                Next
                ' The toolbar buttons are enabled only while the grid holds at least one row.
                ToolbarActionButton.Enabled = GridView.Rows.Count > 0
                ToolbarButton.Enabled = GridView.Rows.Count > 0
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LogSourceKey(), ExportWizard.Strings2.ProcessRowsKey(), ex.Message)
            Finally
                AppHost.GridHelper.SetDoubleBuffered(IntPtr.Zero)
                processStatusUpdater.ShowLoadingImage(False)
                lstListNodesToLoadListItems = Nothing
            End Try
        End Sub

        Private Sub ClearState()

        End Sub

        Private Sub OnTreeViewAfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles ContentTreeView.AfterExpand
        End Sub

        ''' <summary>
        ''' Runs only while _closePromptShown is false. With no entries in
        ''' _destinationSelectedItems, the form closes with OK and reports the closing message.
        ''' Otherwise each entry is listed on its own line in a warning, the close is cancelled, and
        ''' DialogResult is left at Cancel.
        ''' </summary>
        Private Sub OnFormClosingCheckErrors(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            Dim boolClose As Boolean = False
            Dim strFolderName As String
            If Not _closePromptShown Then
                If _destinationSelectedItems.Count <= 0 Then
                    boolClose = True
                Else
                    For Each _node_ As String In _destinationSelectedItems
                        ' strFolderName starts as Nothing, which VB string concatenation treats as
                        ' empty, so the list begins with a line break.
                        strFolderName += Environment.NewLine & _node_
                    Next
                    Me.DialogResult = DialogResult.Cancel
                    MessageBox.Show(ExportWizard.Strings2.InvalidFoldersMessage() & Environment.NewLine & strFolderName, ExportWizard.Strings2.InvalidFolderCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    boolClose = False
                    e.Cancel = True
                End If

                If boolClose Then
                    Me.DialogResult = DialogResult.OK
                    RunStatusOperation(Nothing, ExportWizard.Strings2.DialogClosedMessage())
                End If
            End If
        End Sub

        ''' <summary>
        ''' Gray text marks the hint. On entry the hint is cleared and the text is set to black in
        ''' the regular 8.5-point font, so typed text looks normal.
        ''' </summary>
        Private Sub ClearSourceHintOnEnter(ByVal sender As Object, ByVal e As EventArgs) Handles ValueTextBox.Enter
            If ValueTextBox.ForeColor = Color.Gray Then
                ValueTextBox.Text = ""
                ValueTextBox.ForeColor = Color.Black
                ValueTextBox.Font = New Font(ExportWizard.Strings2.HintFontName(), 8.5!, System.Drawing.FontStyle.Regular)
            End If
        End Sub

        ''' <summary>
        ''' Same rule for NameTextBox. Turning the text black here is what stops the searches from
        ''' treating the box's text as an empty keyword.
        ''' </summary>
        Private Sub ClearDestinationHintOnEnter(ByVal sender As Object, ByVal e As EventArgs) Handles NameTextBox.Enter
            If NameTextBox.ForeColor = Color.Gray Then
                NameTextBox.Text = ""
                NameTextBox.ForeColor = Color.Black
                NameTextBox.Font = New Font(ExportWizard.Strings2.HintFontName(), 8.5!, System.Drawing.FontStyle.Regular)
            End If
        End Sub

        ''' <summary>
        ''' When the box is left empty, the hint returns in gray italics, which the searches read as
        ''' no keyword; any other text stays black and regular.
        ''' </summary>
        Private Sub RestoreDestinationHintOnLeave(ByVal sender As Object, ByVal e As EventArgs) Handles NameTextBox.Leave
            If String.IsNullOrEmpty(NameTextBox.Text) Then
                NameTextBox.Text = ExportWizard.Strings2.SearchHintText()
                NameTextBox.ForeColor = Color.Gray
                NameTextBox.Font = New Font(ExportWizard.Strings2.HintFontName(), 8.5!, System.Drawing.FontStyle.Italic)
            Else
                NameTextBox.ForeColor = Color.Black
                NameTextBox.Font = New Font(ExportWizard.Strings2.HintFontName(), 8.5!, System.Drawing.FontStyle.Regular)
            End If
        End Sub

        ''' <summary>
        ''' Same rule as for NameTextBox, applied to ValueTextBox.
        ''' </summary>
        Private Sub RestoreSourceHintOnLeave(ByVal sender As Object, ByVal e As EventArgs) Handles ValueTextBox.Leave
            If String.IsNullOrEmpty(ValueTextBox.Text) Then
                ValueTextBox.Text = ExportWizard.Strings2.SearchHintText()
                ValueTextBox.ForeColor = Color.Gray
                ValueTextBox.Font = New Font(ExportWizard.Strings2.HintFontName(), 8.5!, System.Drawing.FontStyle.Italic)
            Else
                ValueTextBox.ForeColor = Color.Black
                ValueTextBox.Font = New Font(ExportWizard.Strings2.HintFontName(), 8.5!, System.Drawing.FontStyle.Regular)
            End If
        End Sub

        Private Delegate Function TreeNodeCountProvider(ByVal node As TreeNode) As Integer

        Private Delegate Function CopyItemHandler(ByVal sourcePath As String, ByVal destinationPath As String, ByVal sourceTitle As String, ByVal sourceListUrl As String, ByVal traversalOption As String, ByVal traversalButton As String, ByVal itemType As Integer, ByVal traversalOptionCheckBox As Boolean, ByVal createRootFolder As Boolean, ByVal createUnavailableFolder As Boolean, ByVal siteCreationOption As Boolean, ByVal siteTemplate As String, ByVal webPartHandler As String, ByVal landingPageHandler As String, ByVal formPageHandler As String, ByVal listViewPageHandler As String, ByVal webPartPageHandler As String, ByVal existingWPHandler As String) As Boolean

        Private Delegate Sub ProcessStepHandler()

        Private Delegate Sub ProcessStepAction()

        Private Delegate Function ItemValidationHandler(ByVal sourceListUrl As String, ByVal sourceReference As String, ByVal itemType As Integer) As Boolean

        Private Delegate Sub CompletionHandler()

        Private Delegate Sub TabPageHandler(ByVal page As TabPage)
    End Class
End Namespace
