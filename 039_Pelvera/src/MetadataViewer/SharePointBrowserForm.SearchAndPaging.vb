' Runs paged searches for the browser form's two panels and keeps each panel's paging controls in
' step with its results: the upper panel uses lookupService and the lower panel uses
' secondaryLookupService. The flag _isSearchRequested picks which panel a call works on.
' GoToNextPage advances that panel's page number, turns it into a start row and picks one of three
' query builders by server version and mode. Each builder configures a content source, loads it
' into a FolderTreeView, stores _searchItemCount and calls ShowResultMessage, which reports an
' error or an empty result or else calls UpdatePagingControls. _currentSearchPage and _pageSize
' are shared by both panels, so resetting either panel also resets them for the other.
Imports ExportWizard
Imports Pelvera.SharePoint
Imports ITreeModel
Imports RemotingHelpers
Imports System.Linq

Namespace MetadataViewer
Partial Public Class SharePointBrowserForm
    Inherits System.Windows.Forms.Form

#Region "Private Variables"

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Reads the search service type of each side, but only from a server reporting version 1 or
    ''' higher; a side below that keeps whatever type it held before. Both reads share one Try, so
    ''' an exception on the upper side skips the lower read. The Finally block runs
    ''' UpdateControlStates whether or not a read failed, so the controls reflect the types stored
    ''' so far.
    ''' </summary>
    Private Sub LoadServiceTypes()
        Dim destinationService As SearchServiceClient
        Dim sourceService As SearchServiceClient = Nothing
        destinationService = Nothing
        Try
            'Read the SharePoint Search Service type
            If lookupService.GetServerInfo().GetVersion() >= 1 Then
                sourceService = lookupService.GetSearchService()
                _sourceSearchServiceType = sourceService.GetServiceType()
            End If
            If secondaryLookupService.GetServerInfo().GetVersion() >= 1 Then
                destinationService = secondaryLookupService.GetSearchService()
                _destinationSearchServiceType = destinationService.GetServiceType()
            End If
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.LoadServiceTypesError(), ex.Message)
        Finally
            'Enable or disable the controls
            UpdateControlStates()
        End Try
    End Sub
    ''' <summary>
    ''' Enables each side's input controls only when its stored service type is not None and its
    ''' server version is at least 1. VB's And evaluates both operands, so GetServerInfo is called
    ''' even when the type is already None.
    ''' </summary>
    Private Sub UpdateControlStates()
        Dim isEnabled As Boolean
        isEnabled = _sourceSearchServiceType <> Remoting.Search.SearchServiceType.None And lookupService.GetServerInfo().GetVersion() >= 1
        ValueTextBox.Enabled = isEnabled
        CloseButton.Enabled = isEnabled
        ' This link depends on the type alone (it must equal enum value 1) and ignores the server
        ' version check above.
        DestinationLink.Enabled = _sourceSearchServiceType = CType(1, Remoting.Search.SearchServiceType)
        isEnabled = _destinationSearchServiceType <> Remoting.Search.SearchServiceType.None And secondaryLookupService.GetServerInfo().GetVersion() >= 1
        NameTextBox.Enabled = isEnabled
        BrowseButton2.Enabled = isEnabled
        SourceLink.Enabled = _destinationSearchServiceType = CType(1, Remoting.Search.SearchServiceType)
    End Sub
    ''' <summary>
    ''' Checks the active panel's page box against the page count held in _currentSearchPage: the
    ''' upper panel's box when _isSearchRequested is set, the lower panel's otherwise. Blank text,
    ''' zero and values above the count show a warning and return False. For example, with 3 pages
    ''' an entry of 2 passes, while 4 and 0 are rejected. Text that CDbl cannot convert raises an
    ''' exception, which is logged and yields False without a warning box.
    ''' </summary>
    Private Function ValidatePageNumber() As Boolean
        Dim isValid As Boolean = False
        Try
            If _isSearchRequested Then
                ' Trim makes an entry of only spaces count as blank.
                If String.IsNullOrEmpty(FilterTextBox.Text.Trim()) Then
                    System.Windows.Forms.MessageBox.Show(Strings2.InvalidPageNumberMessage(), LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return isValid
                ElseIf CDbl(FilterTextBox.Text) > _currentSearchPage Or CDbl(FilterTextBox.Text) = 0 Then
                    System.Windows.Forms.MessageBox.Show(Strings2.InvalidPageNumberMessage(), LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return isValid
                Else
                    Return True
                End If
            End If
            ' Reached only for the lower panel, because every path in the upper branch returns.
            If String.IsNullOrEmpty(SecondaryFilterBox.Text.Trim()) Then
                System.Windows.Forms.MessageBox.Show(Strings2.InvalidPageNumberMessage(), LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf CDbl(SecondaryFilterBox.Text) > _currentSearchPage Or CDbl(SecondaryFilterBox.Text) = 0 Then
                System.Windows.Forms.MessageBox.Show(Strings2.InvalidPageNumberMessage(), LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Return True
            End If
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.ValidatePageNumberError(), ex.Message)
        End Try
        Return isValid
    End Function
    Private Sub UpdatePagingControls()
        Try
            'Calculate the No of Pages.
            _currentSearchPage = CInt(_currentSearchPage + (_searchItemCount - 1) \ 100)

            If _isSearchRequested Then
                'Set Pager Bar to enable/disable
                ToolbarHelpButton.Enabled = (_searchItemCount > 100 And (Not (_forwardPageNumber = _currentSearchPage)) And (Not ItemsView.Items.Count = 0))
                ' Enabled from page 2 onward.
                ApplyButton.Enabled = _forwardPageNumber > 1
                FilterTextBox.Enabled = True
                ' Read-only when fewer than 100 items were found, which always means a single
                ' page.
                FilterTextBox.ReadOnly = _searchItemCount < 100
                FilterTextBox.Text = CStr(_forwardPageNumber)
                VersionLabel.Enabled = True
                VersionLabel.Text = Strings2.PageCountPrefix() & CStr(_currentSearchPage)
            Else
                ' Mirrors the upper branch for the lower panel, using _backwardPageNumber,
                ' SourceView and the lower controls.
                ExportButton.Enabled = (_searchItemCount > 100 And (Not (_backwardPageNumber = _currentSearchPage)) And (Not SourceView.Items.Count = 0))
                ClearButton.Enabled = _backwardPageNumber > 1
                SecondaryFilterBox.Enabled = True
                SecondaryFilterBox.ReadOnly = _searchItemCount < 100
                SecondaryFilterBox.Text = CStr(_backwardPageNumber)
                StatusLabel.Enabled = True
                StatusLabel.Text = Strings2.PageCountPrefix() & CStr(_currentSearchPage)
            End If
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.UpdatePagingControlsError(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Disables and clears the upper paging controls and returns the upper search state to page 1,
    ''' start row 1 and empty search text. It also resets _pageSize, _isForwardPaging and
    ''' _currentSearchPage, which the lower panel shares.
    ''' </summary>
    Private Sub ResetUpperPanel()
        ToolbarHelpButton.Enabled = False
        ApplyButton.Enabled = False
        VersionLabel.Enabled = False
        FilterTextBox.Enabled = False
        VersionLabel.Text = ""
        FilterTextBox.Text = ""
        _searchText = ""
        'Sets the All pages to 1.
        _forwardPageNumber = 1
        _destinationPageIndex = 1
        _pageSize = 100
        _isForwardPaging = False
        _currentSearchPage = 1
    End Sub
    ''' <summary>
    ''' Lower-panel counterpart of ResetUpperPanel. It resets the same shared fields (_pageSize,
    ''' _isForwardPaging, _currentSearchPage), so it affects the upper panel's paging state as well.
    ''' </summary>
    Private Sub ResetLowerPanel()
        ExportButton.Enabled = False
        ClearButton.Enabled = False
        StatusLabel.Enabled = False
        SecondaryFilterBox.Enabled = False
        StatusLabel.Text = ""
        SecondaryFilterBox.Text = ""
        _destinationSearchKeyword = ""

        _backwardPageNumber = 1
        _backwardStartRow = 1
        _pageSize = 100
        _isForwardPaging = False
        _currentSearchPage = 1
    End Sub
    ''' <summary>
    ''' Combines both panel resets and also empties ItemsView and SourceView, which the single-panel
    ''' resets leave untouched.
    ''' </summary>
    Private Sub ResetAllPanels()
        ToolbarHelpButton.Enabled = False
        ApplyButton.Enabled = False
        VersionLabel.Enabled = False
        FilterTextBox.Enabled = False
        VersionLabel.Text = ""
        FilterTextBox.Text = ""

        ExportButton.Enabled = False
        ClearButton.Enabled = False
        StatusLabel.Enabled = False
        SecondaryFilterBox.Enabled = False
        StatusLabel.Text = ""
        SecondaryFilterBox.Text = ""

        _searchText = ""
        _destinationSearchKeyword = ""
        ItemsView.Items.Clear()
        SourceView.Items.Clear()
        'Make All pages number to 1
        _forwardPageNumber = 1
        _destinationPageIndex = 1
        _backwardPageNumber = 1
        _backwardStartRow = 1
        _pageSize = 100
        _isForwardPaging = False
        _currentSearchPage = 1
    End Sub
    ''' <summary>
    ''' Runs a search through the connection's display source using _selectedSearchRules, with a
    ''' fixed 100 rows starting at startRow. The query gets a site restriction unless the scope
    ''' level equals enum value 1. It then gets a document clause when the enumeration level equals
    ''' 1. Each addition uses the bare prefix form when the query is still empty and a conjunction
    ''' otherwise, so a blank query becomes the site prefix plus the quoted site URL alone.
    ''' </summary>
    Private Sub SearchWithDisplayRules(ByVal connection As SiteConnection, ByVal searchUrl As String, ByVal query As String, ByVal treeView As FolderTreeView, ByVal startRow As Int64)
        Try
            ' The tree and source are touched only after CanSearch passes, so a rejected query
            ' leaves the tree and _searchItemCount as they were.
            If CanSearch(query, _isSearchRequested) Then
                treeView.SetSiteUrl(connection.GetSiteUrl())
                treeView.SetRequestManager(connection.RequestManager)
                treeView.SetServiceType(connection.GetSearchService().GetServiceType())
                _displaySearchSource = connection.CreateDisplaySource(connection.GetSearchService())
                CType(_displaySearchSource, ContentSource).SetRowLimit(100)
                CType(_displaySearchSource, ContentSource).SetStartRow(startRow)
                CType(_displaySearchSource, ContentSource).SetResultType(_selectedSearchRules.SearchResultsType)
                CType(_displaySearchSource, ContentSource).SetEnableStemming(_selectedSearchRules.EnableStemming)
                CType(_displaySearchSource, ContentSource).SetTrimDuplicates(_selectedSearchRules.TrimDuplicates)
                CType(_displaySearchSource, ContentSource).SetIncludeRelevance(_selectedSearchRules.IncludeRelevanceResults)
                If _selectedSearchRules.searchScopeLevel <> CType(1, Remoting.UI.ScopeLevel) Then
                    If String.IsNullOrEmpty(query) Then
                        query = Strings2.SiteQueryPrefix() & CsvFormatter.QuoteValue(connection.GetSiteUrl())
                    Else
                        query = query & Strings2.SiteQueryConjunction() & CsvFormatter.QuoteValue(connection.GetSiteUrl())
                    End If
                End If
                If _selectedSearchRules.SearchEnumeration = CType(1, Remoting.UI.SearchEnumerationLevel) Then
                    If String.IsNullOrEmpty(query) Then
                        query = Strings2.DocumentQuery()
                    Else
                        query = query & Strings2.DocumentQueryConjunction()
                    End If
                End If
                CType(_displaySearchSource, ContentSource).SetQuery(query)
                treeView.SetContentSource(CType(_displaySearchSource, ContentSource))
                ' The item count is read after LoadItems, from the same source the tree has just
                ' loaded.
                treeView.LoadItems()
                _searchItemCount = CLng(CType(_displaySearchSource, ContentSource).GetItemCount())
                ShowResultMessage()
            End If
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.SearchError(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a structured query for the upper panel from _destinationSearchRules. Default rules
    ''' are created if none exist, and SearchRuleApplier applies them against the connection first.
    ''' The source, tree settings and site URL all come from lookupService; the connection argument
    ''' is used only by the rule applier. The row limit follows _pageSize rather than a fixed 100.
    ''' </summary>
    Private Sub SearchUpperWithRules(ByVal connection As SiteConnection, ByVal searchUrl As String, ByVal query As String, ByVal treeView As FolderTreeView, ByVal startRow As Int64)
        Try
            If _destinationSearchRules Is Nothing Then
                _destinationSearchRules = New Remoting.UI.SearchRules()
            End If
            _searchRuleApplier = New SearchRuleApplier(connection, _destinationSearchRules)
            _searchRuleApplier.ApplyRules(_destinationSearchRules)
            If CanSearch(query, _isSearchRequested) Then
                _ruleSearchSource = lookupService.CreateQuerySource(lookupService.GetSearchService())
                CType(_ruleSearchSource, ContentSource).SetStartRow(startRow)
                CType(_ruleSearchSource, ContentSource).SetRowLimit(_pageSize)
                CType(_ruleSearchSource, ContentSource).SetResultType(_destinationSearchRules.SearchResultsType)
                CType(_ruleSearchSource, ContentSource).SetIncludeRelevance(_destinationSearchRules.IncludeRelevanceResults)
                CType(_ruleSearchSource, ContentSource).SetEnableStemming(_destinationSearchRules.EnableStemming)
                CType(_ruleSearchSource, ContentSource).SetTrimDuplicates(_destinationSearchRules.TrimDuplicates)
                Dim searchQuery As String = String.Empty
                ' The base query names the site and adds _destinationSearchFilter as a title term
                ' when it is not blank.
                If String.IsNullOrWhiteSpace(_destinationSearchFilter) Then
                    searchQuery = String.Format(Strings2.SiteQueryFormat(), lookupService.GetSiteUrl())
                Else
                    searchQuery = String.Format(Strings2.SiteTitleQueryFormat(), lookupService.GetSiteUrl(), _destinationSearchFilter)
                End If
                ' For any result type other than enum value 21, the source's path filter is folded
                ' in, and it is skipped when blank. For type 21, the enumeration clause, if the
                ' level is not 0, wraps the whole query instead.
                If _destinationSearchRules.SearchResultsType <> CType(21, Remoting.Search.SearchResultType) Then
                    Dim pathFilter As String = _ruleSearchSource.GetPathFilter()
                    If Not String.IsNullOrWhiteSpace(pathFilter) AndAlso Not String.IsNullOrWhiteSpace(searchQuery) Then
                        'get the search enumeration value and append the enumeration value into the query if enumeration level is not choosen to none
                        If _destinationSearchRules.SearchEnumeration <> CType(0, Remoting.UI.SearchEnumerationLevel) Then
                            pathFilter = String.Format(Strings2.EnumerationFilterFormat(), pathFilter)
                        End If
                        ' _searchFilter becomes a third term when present; otherwise only the base
                        ' query and the path filter are combined.
                        If Not String.IsNullOrEmpty(_searchFilter) Then
                            searchQuery = String.Format(Strings2.FilteredPathQueryFormat(), searchQuery, pathFilter, _searchFilter)
                        Else
                            searchQuery = String.Format(Strings2.CombinedQueryFormat(), searchQuery, pathFilter)
                        End If

                    End If
                ElseIf _destinationSearchRules.SearchEnumeration <> CType(0, Remoting.UI.SearchEnumerationLevel) Then
                    If Not String.IsNullOrEmpty(_searchFilter) Then
                        searchQuery = String.Format(Strings2.EnumerationFilteredQueryFormat(), searchQuery, _searchFilter)
                    Else
                        searchQuery = String.Format(Strings2.EnumerationQueryFormat(), searchQuery)
                    End If
                ElseIf Not String.IsNullOrEmpty(_searchFilter) Then
                    searchQuery = String.Format(Strings2.CombinedQueryFormat(), searchQuery, _searchFilter)
                End If
                If Not String.IsNullOrEmpty(_destinationSearchRules.Scope) Then
                    ' Scope names are compared case-insensitively, and the id of the first match
                    ' is appended. When no scope matches, FirstOrDefault returns Nothing and GetId
                    ' throws. The Catch then logs it, so the tree is not reloaded and the count is
                    ' not updated.
                    Dim matchingScopes As IEnumerable = From scope As ScopeItem In lookupService.GetSearchService().GetScopes()
                                                       Where scope.Name.ToLower() = _destinationSearchRules.Scope.ToLower()
                                                       Select scope
                    searchQuery = String.Format(Strings2.ScopeIdQueryFormat(), searchQuery, matchingScopes.Cast(Of ScopeItem)().FirstOrDefault().GetId().ToString())
                End If
                ' The query is set before the source is handed to the tree, and the tree is fully
                ' configured before LoadItems runs.
                CType(_ruleSearchSource, ContentSource).SetQuery(searchQuery)
                treeView.SetContentSource(CType(_ruleSearchSource, ContentSource))
                treeView.SetServiceType(lookupService.GetSearchService().GetServiceType())
                treeView.SetRequestManager(lookupService.RequestManager)
                treeView.SetSiteUrl(lookupService.GetSiteUrl())

                treeView.LoadItems()

                ' _searchItemCount and _errorMessage are both read from the loaded source, and
                ' ShowResultMessage relies on both, showing the error ahead of the count.
                _searchItemCount = CLng(CType(_ruleSearchSource, ContentSource).GetItemCount())
                _errorMessage = CType(_ruleSearchSource, ContentSource).GetErrorMessage()
                ShowResultMessage()
            End If
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.SourceRuleSearchError(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same construction as SearchUpperWithRules, for the lower panel. The rules come from
    ''' _advancedSearchRules and the source and tree settings from secondaryLookupService. The title
    ''' term comes from _destinationSearchTitle and the extra filter term from
    ''' _destinationFolderPath. A failure is logged under its own error key.
    ''' </summary>
    Private Sub SearchLowerWithRules(ByVal connection As SiteConnection, ByVal searchUrl As String, ByVal query As String, ByVal treeView As FolderTreeView, ByVal startRow As Int64)
        Try
            If _advancedSearchRules Is Nothing Then
                _advancedSearchRules = New Remoting.UI.SearchRules()
            End If
            _searchRuleApplier = New SearchRuleApplier(connection, _advancedSearchRules)
            _searchRuleApplier.ApplyRules(_advancedSearchRules)
            If CanSearch(query, _isSearchRequested) Then
                _ruleSearchSource = secondaryLookupService.CreateQuerySource(secondaryLookupService.GetSearchService())
                CType(_ruleSearchSource, ContentSource).SetStartRow(startRow)
                CType(_ruleSearchSource, ContentSource).SetRowLimit(_pageSize)
                CType(_ruleSearchSource, ContentSource).SetResultType(_advancedSearchRules.SearchResultsType)
                CType(_ruleSearchSource, ContentSource).SetIncludeRelevance(_advancedSearchRules.IncludeRelevanceResults)
                CType(_ruleSearchSource, ContentSource).SetEnableStemming(_advancedSearchRules.EnableStemming)
                CType(_ruleSearchSource, ContentSource).SetTrimDuplicates(_advancedSearchRules.TrimDuplicates)
                Dim searchQuery As String = String.Empty
                If String.IsNullOrWhiteSpace(_destinationSearchTitle) Then
                    searchQuery = String.Format(Strings2.SiteQueryFormat(), secondaryLookupService.GetSiteUrl())
                Else
                    searchQuery = String.Format(Strings2.SiteTitleQueryFormat(), secondaryLookupService.GetSiteUrl(), _destinationSearchTitle)
                End If
                If _advancedSearchRules.SearchResultsType <> CType(21, Remoting.Search.SearchResultType) Then
                    Dim pathFilter As String = _ruleSearchSource.GetPathFilter()
                    If Not String.IsNullOrWhiteSpace(pathFilter) AndAlso Not String.IsNullOrWhiteSpace(searchQuery) Then
                        'get the search enumeration value and append the enumeration value into the query if enumeration level is not choosen to none
                        If _advancedSearchRules.SearchEnumeration <> CType(0, Remoting.UI.SearchEnumerationLevel) Then
                            pathFilter = String.Format(Strings2.EnumerationFilterFormat(), pathFilter)
                        End If
                        If Not String.IsNullOrEmpty(_destinationFolderPath) Then
                            searchQuery = String.Format(Strings2.FilteredPathQueryFormat(), searchQuery, pathFilter, _destinationFolderPath)
                        Else
                            searchQuery = String.Format(Strings2.CombinedQueryFormat(), searchQuery, pathFilter)
                        End If

                    End If
                ElseIf _advancedSearchRules.SearchEnumeration <> CType(0, Remoting.UI.SearchEnumerationLevel) Then
                    If Not String.IsNullOrEmpty(_destinationFolderPath) Then
                        searchQuery = String.Format(Strings2.EnumerationFilteredQueryFormat(), searchQuery, _destinationFolderPath)
                    Else
                        searchQuery = String.Format(Strings2.EnumerationQueryFormat(), searchQuery)
                    End If
                ElseIf Not String.IsNullOrEmpty(_destinationFolderPath) Then
                    searchQuery = String.Format(Strings2.CombinedQueryFormat(), searchQuery, _destinationFolderPath)
                End If
                If Not String.IsNullOrEmpty(_advancedSearchRules.Scope) Then
                    Dim matchingScopes As IEnumerable = From scope As ScopeItem In secondaryLookupService.GetSearchService().GetScopes()
                                                       Where scope.Name.ToLower() = _advancedSearchRules.Scope.ToLower()
                                                       Select scope
                    searchQuery = String.Format(Strings2.ScopeIdQueryFormat(), searchQuery, matchingScopes.Cast(Of ScopeItem)().FirstOrDefault().GetId().ToString())
                End If
                CType(_ruleSearchSource, ContentSource).SetQuery(searchQuery)
                treeView.SetContentSource(CType(_ruleSearchSource, ContentSource))
                treeView.SetServiceType(secondaryLookupService.GetSearchService().GetServiceType())
                treeView.SetRequestManager(secondaryLookupService.RequestManager)
                treeView.SetSiteUrl(secondaryLookupService.GetSiteUrl())

                treeView.LoadItems()

                _searchItemCount = CLng(CType(_ruleSearchSource, ContentSource).GetItemCount())
                _errorMessage = CType(_ruleSearchSource, ContentSource).GetErrorMessage()
                ShowResultMessage()
            End If
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.DestinationRuleSearchError(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs an upper-panel search through the connection's plain source, with a fixed 100 rows
    ''' starting at startRow. The rule applier runs on _destinationSearchRules first, but only the
    ''' enumeration level is used here. Level 1 turns on file enumeration and adds a file clause;
    ''' any other level turns enumeration off.
    ''' </summary>
    Private Sub SearchUpperPlain(ByVal connection As SiteConnection, ByVal searchUrl As String, ByVal query As String, ByVal treeView As FolderTreeView, ByVal startRow As Int64)
        Try
            If _destinationSearchRules Is Nothing Then
                _destinationSearchRules = New Remoting.UI.SearchRules()
            End If
            _searchRuleApplier = New SearchRuleApplier(connection, _destinationSearchRules)
            _searchRuleApplier.ApplyRules(_destinationSearchRules)
            If CanSearch(query, _isSearchRequested) Then
                treeView.SetSiteUrl(connection.GetSiteUrl())
                treeView.SetRequestManager(connection.RequestManager)
                treeView.SetServiceType(connection.GetSearchService().GetServiceType())
                _plainSearchSource = connection.CreatePlainSource(connection.GetSearchService())
                CType(_plainSearchSource, ContentSource).SetRowLimit(100)
                CType(_plainSearchSource, ContentSource).SetStartRow(startRow)
                ' The escaped URL clause is appended even when the query is empty; the Trim below
                ' removes only outer whitespace.
                query = query & Strings2.RedirectedUrlConjunction() & CsvFormatter.EscapeUrl(searchUrl)
                If _destinationSearchRules.SearchEnumeration = CType(1, Remoting.UI.SearchEnumerationLevel) Then
                    CType(_plainSearchSource, ContentSource).SetEnumerateFiles(True)
                    query = query & Strings2.FileQueryConjunction()
                Else
                    CType(_plainSearchSource, ContentSource).SetEnumerateFiles(False)
                End If
                CType(_plainSearchSource, ContentSource).SetQuery(query.Trim())
                treeView.SetContentSource(CType(_plainSearchSource, ContentSource))
                treeView.LoadItems()
                _searchItemCount = CLng(CType(_plainSearchSource, ContentSource).GetItemCount())
                ShowResultMessage()
            End If
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.SearchError(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Lower-panel counterpart of SearchUpperPlain, reading the enumeration level from
    ''' _advancedSearchRules.
    ''' </summary>
    Private Sub SearchLowerPlain(ByVal connection As SiteConnection, ByVal searchUrl As String, ByVal query As String, ByVal treeView As FolderTreeView, ByVal startRow As Int64)
        Try
            If _advancedSearchRules Is Nothing Then
                _advancedSearchRules = New Remoting.UI.SearchRules()
            End If
            _searchRuleApplier = New SearchRuleApplier(connection, _advancedSearchRules)
            _searchRuleApplier.ApplyRules(_advancedSearchRules)
            If CanSearch(query, _isSearchRequested) Then
                treeView.SetSiteUrl(connection.GetSiteUrl())
                treeView.SetRequestManager(connection.RequestManager)
                treeView.SetServiceType(connection.GetSearchService().GetServiceType())
                _plainSearchSource = connection.CreatePlainSource(connection.GetSearchService())
                CType(_plainSearchSource, ContentSource).SetRowLimit(100)
                CType(_plainSearchSource, ContentSource).SetStartRow(startRow)
                query = query & Strings2.RedirectedUrlConjunction() & CsvFormatter.EscapeUrl(searchUrl)
                If _advancedSearchRules.SearchEnumeration = CType(1, Remoting.UI.SearchEnumerationLevel) Then
                    CType(_plainSearchSource, ContentSource).SetEnumerateFiles(True)
                    query = query & Strings2.FileQueryConjunction()
                Else
                    CType(_plainSearchSource, ContentSource).SetEnumerateFiles(False)
                End If
                CType(_plainSearchSource, ContentSource).SetQuery(query.Trim())
                treeView.SetContentSource(CType(_plainSearchSource, ContentSource))
                treeView.LoadItems()
                _searchItemCount = CLng(CType(_plainSearchSource, ContentSource).GetItemCount())
                ShowResultMessage()
            End If
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.SearchError(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reports a search outcome in priority order. A stored error message comes first and is
    ''' cleared once shown, so it is not repeated. Next comes a no-items notice when
    ''' _searchItemCount is zero. Only otherwise are the paging controls refreshed, so after an
    ''' error or an empty result they keep their earlier state.
    ''' </summary>
    Private Sub ShowResultMessage()
        If (Not String.IsNullOrEmpty(_errorMessage)) Then
            System.Windows.Forms.MessageBox.Show(_errorMessage, LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            _errorMessage = String.Empty
        ElseIf _searchItemCount = 0 Then
            System.Windows.Forms.MessageBox.Show(Strings2.NoItemsFoundMessage(), LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            UpdatePagingControls()
        End If
    End Sub
    ''' <summary>
    ''' Advances the active panel by one page and reruns its search from the new start row. Servers
    ''' at version 2 or below use the display-rules or the plain builder, chosen by a mode flag;
    ''' newer servers use the rules-based builder. The upper panel loads into OptionsPanel and the
    ''' lower panel into DetailsPanel.
    ''' </summary>
    Private Sub GoToNextPage()
        Try
            'Reset the NextPage Pointer
            _currentSearchPage = 1

            If _isSearchRequested Then
                ' The start row is computed from the page number before that number is
                ' incremented: from page 1 the start row becomes 101 and the page becomes 2. The
                ' step is a fixed 100, which matches the rules-based row limit only while
                ' _pageSize is 100, as the Reset methods set it.
                _destinationPageIndex = (_forwardPageNumber * 100) + 1
                _forwardPageNumber = _forwardPageNumber + 1
                If lookupService.GetServerInfo().GetVersion() <= 2 Then
                    If _destinationSearchEnabled Then
                        SearchWithDisplayRules(lookupService, SearchTextBox.Text.Trim(), _searchText, OptionsPanel, _destinationPageIndex)
                    Else
                        SearchUpperPlain(lookupService, SearchTextBox.Text.Trim(), _searchText, OptionsPanel, _destinationPageIndex)
                    End If
                Else
                    SearchUpperWithRules(lookupService, SearchTextBox.Text.Trim(), _searchText, OptionsPanel, _destinationPageIndex)

                End If
            Else
                ' Same arithmetic for the lower panel; for example, page 2 gives start row 201 and
                ' moves the page to 3.
                _backwardStartRow = (_backwardPageNumber * 100) + 1
                _backwardPageNumber = _backwardPageNumber + 1
                If secondaryLookupService.GetServerInfo().GetVersion() <= 2 Then
                    If _isDestinationSearchMode Then
                        SearchWithDisplayRules(secondaryLookupService, MainTextBox.Text, _destinationSearchKeyword, DetailsPanel, _backwardStartRow)
                    Else
                        SearchLowerPlain(secondaryLookupService, MainTextBox.Text.Trim(), _destinationSearchKeyword, DetailsPanel, _backwardStartRow)
                    End If
                Else
                    SearchLowerWithRules(secondaryLookupService, MainTextBox.Text.Trim(), _destinationSearchKeyword, DetailsPanel, _backwardStartRow)
                End If
            End If
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.NextPageError(), ex.Message)
        End Try
    End Sub
#End Region

End Class
End Namespace
