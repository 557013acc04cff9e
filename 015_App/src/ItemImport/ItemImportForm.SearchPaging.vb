' Connects the import form to a site, runs paged searches against it and shows the results in the
' search tree and list views. ConnectToSite creates _siteContext, which every search, tree load
' and state save below reads, so a connection must succeed before any search. Paging runs through
' three counters: _pageNumber is the 1-based start row and moves in steps of 100, _currentPage2 is
' the page on screen, and _currentPage holds the total page count that UpdatePageCountDisplay
' rebuilds from _totalItemCount. Older server version families use ExecuteSearch or RunSearch, and
' later families use ExecuteSearchAndUpdateView. _isExportRunning is set by keys in the page box
' and makes Next, Back and Enter jump to the typed page rather than step by one.
Imports System.Net
Imports App.ImportOptions
Imports App.Strings
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.SPListX.Exporting.Model

Namespace ItemImport
    Partial Public Class ItemImportForm
        Inherits Form

#Region "Authentication config details"

#End Region

#Region "Constant Variables"

        ''' <summary>
        ''' Total number of items exists in source folder/list
        ''' </summary>
        ''' <remarks></remarks>
        Private _totalItemCount As Long

#End Region

#Region "Number of Items per page"

#End Region

#Region "Search Decalaration"

#End Region

#Region "Authentication"

#End Region

#Region "Search Methods"

        ''' <summary>
        ''' Builds a basic search query from the search rule settings, with the start row taken from
        ''' _pageNumber. It hands the query to SearchTreeView, loads the results and records the
        ''' total row count and any error message. Exceptions are logged and not rethrown, so an
        ''' early failure leaves _totalItemCount holding the previous search's value.
        ''' </summary>
        Private Sub ExecuteSearch()
            Try
                _basicSearch = _siteContext.CreateSearchQuery(_siteContext.GetSite())
                _basicSearch.SetStartRow(_pageNumber)
                _basicSearch.SetRowLimit(_taskSettings.SearchRuleSettings.rowLimit)
                _basicSearch.SetResultType(_taskSettings.SearchRuleSettings.SearchResultsType)
                _basicSearch.SetIncludeRelevantResults(_taskSettings.SearchRuleSettings.IncludeRelevanceResults)
                _basicSearch.SetEnableStemming(_taskSettings.SearchRuleSettings.EnableStemming)
                _basicSearch.SetTrimDuplicates(_taskSettings.SearchRuleSettings.TrimDuplicates)
                Dim queryText = _searchQuery

                ' Unless the scope level is Tenant, a clause built from the formatted server name
                ' of the current site is added. An empty query gets only that clause, and a
                ' non-empty query has it appended after a joining string.
                If _taskSettings.SearchRuleSettings.searchScopeLevel <> ScopeLevel.Tenant Then
                    'Search Scope
                    If String.IsNullOrWhiteSpace(queryText) Then
                        queryText = StringTable.DecodeAt28472Len10() & SecureStrings.ServerNameFormatter.FormatServerName(_siteContext.GetSiteUrl())
                    Else
                        queryText = queryText & StringTable.DecodeAt28462Len20() & SecureStrings.ServerNameFormatter.FormatServerName(_siteContext.GetSiteUrl())
                    End If
                End If

                'Search enumerate the child site structure
                If _taskSettings.SearchRuleSettings.SearchEnumeration = SearchEnumerationLevel.AllChildSites Then
                    ' Child-site enumeration adds a further clause to whatever text the scope step
                    ' produced, or replaces blank text with it.
                    If String.IsNullOrWhiteSpace(queryText) Then
                        queryText = StringTable.DecodeAt24810Len174()
                    Else
                        queryText &= StringTable.DecodeAt24800Len184()
                    End If
                End If

                ' The query text is set only after every clause has been composed. The tree view
                ' then receives the query, root URL, request manager and site URL before
                ' LoadSearchResults runs.
                _basicSearch.SetQueryText(queryText)

                SearchTreeView.SetSearchQuery(_basicSearch)

                SearchTreeView.SetRootUrl(_siteContext.GetSite().GetRootUrl())
                SearchTreeView.SetRequestManager(_siteContext.RequestManager)
                SearchTreeView.SetSiteUrl(_siteContext.GetSiteUrl())
                SearchTreeView.LoadSearchResults()

                'Retreives the count from SPList object and set this to the Total items count
                _totalItemCount = CLng(_basicSearch.GetTotalRows())
                ' The query's error message is kept in _currentFolderPath. A non-empty error takes
                ' precedence over the zero-results notice, so at most one message box appears per
                ' search.
                _currentFolderPath = _basicSearch.GetErrorMessage()

                If Not String.IsNullOrEmpty(_currentFolderPath) Then
                    MessageBox.Show(_currentFolderPath, StringTable.DecodeAt446Len14(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If _totalItemCount = 0 Then
                        MessageBox.Show(StringTable.DecodeAt79860Len750(), StringTable.DecodeAt446Len14(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

            Catch ex As Exception
                Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt58472Len32(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Keyword-query counterpart of ExecuteSearch for later server version families. The row
        ''' limit comes from _pageSize2, not from the settings. The query text always starts from a
        ''' pattern filled with the site URL, plus the user's text when there is any. A people or
        ''' scope clause is then added, and a named scope is appended last. After loading, the
        ''' method also enables paging controls and focuses the result list.
        ''' </summary>
        Private Sub ExecuteSearchAndUpdateView()
            Try
                _keywordSearch = _siteContext.CreateKeywordQuery(_siteContext.GetSite())
                _keywordSearch.SetStartRow(_pageNumber)
                _keywordSearch.SetRowLimit(_pageSize2)
                _keywordSearch.SetResultType(_taskSettings.SearchRuleSettings.SearchResultsType)
                _keywordSearch.SetIncludeRelevantResults(_taskSettings.SearchRuleSettings.IncludeRelevanceResults)
                _keywordSearch.SetEnableStemming(_taskSettings.SearchRuleSettings.EnableStemming)
                _keywordSearch.SetTrimDuplicates(_taskSettings.SearchRuleSettings.TrimDuplicates)
                Dim queryText As String = String.Empty

                'Search Query Text
                If String.IsNullOrWhiteSpace(_searchQuery) Then
                    queryText = String.Format(StringTable.DecodeAt22032Len68(), _siteContext.GetSiteUrl())
                Else
                    queryText = String.Format(StringTable.DecodeAt20886Len14(), _siteContext.GetSiteUrl(), _searchQuery)

                End If

                'Select the type of results to be returned for this search query
                Select Case _taskSettings.SearchRuleSettings.SearchResultsType
                    ' For people results, refiner text and child enumeration choose between three
                    ' patterns. With no enumeration and no refiner, the text stays as built.
                    Case Search.SearchResultType.People
                        'Search scope
                        If _taskSettings.SearchRuleSettings.SearchEnumeration <> SearchEnumerationLevel.None Then
                            If Not String.IsNullOrEmpty(_refinerText) Then
                                queryText = String.Format(StringTable.DecodeAt17290Len154(), queryText, _refinerText)

                            Else
                                queryText = String.Format(StringTable.DecodeAt14520Len136(), queryText)
                            End If
                        ElseIf Not String.IsNullOrEmpty(_refinerText) Then
                            queryText = String.Format(StringTable.DecodeAt18250Len54(), queryText, _refinerText)
                        End If

                    Case Else
                        ' The scope filter comes from the query object itself. If the filter or
                        ' the query text is blank, the text is left unchanged and no scope or
                        ' refiner is added in this branch.
                        Dim scopeFilter = _keywordSearch.GetScopeFilter()
                        If Not String.IsNullOrWhiteSpace(scopeFilter) AndAlso Not String.IsNullOrWhiteSpace(queryText) Then
                            'Check if Entire Child structure to be enumerated
                            If _taskSettings.SearchRuleSettings.SearchEnumeration <> SearchEnumerationLevel.None Then
                                ' With child enumeration on, the scope filter is wrapped before it
                                ' is combined with the query text.
                                scopeFilter = String.Format(StringTable.DecodeAt20710Len106(), scopeFilter)

                            End If

                            'Search query text and Search scope
                            If Not String.IsNullOrEmpty(_refinerText) Then
                                queryText = String.Format(StringTable.DecodeAt19250Len72(), queryText, scopeFilter, _refinerText)


                            Else
                                queryText = String.Format(StringTable.DecodeAt18250Len54(), queryText, scopeFilter)

                            End If
                        End If
                End Select
                If Not String.IsNullOrEmpty(_taskSettings.SearchRuleSettings.Scope) Then
                    ' The site's scopes are cast, filtered by MatchesScope and passed through
                    ' IdentityScope. Only the first match is used. If none match, FirstOrDefault
                    ' yields Nothing and the call on it raises, so the outer handler logs the
                    ' error before any query text is set.
                    Dim scopes As IEnumerable = _siteContext.GetSite().GetScopes().Cast(Of Object)() _
                        .Select(New Func(Of Object, Search.Scope)(AddressOf CastScope)) _
                        .Where(New Func(Of Search.Scope, Boolean)(AddressOf MatchesScope)) _
                        .Select(New Func(Of Search.Scope, Search.Scope)(AddressOf IdentityScope))


                    queryText = String.Format(StringTable.DecodeAt47790Len36(), queryText, scopes.Cast(Of Search.Scope)().FirstOrDefault().GetScopeName().ToString())

                End If
                _keywordSearch.SetQueryText(queryText)

                SearchTreeView.SetSearchQuery(_keywordSearch)
                SearchTreeView.SetRootUrl(_siteContext.GetSite().GetRootUrl())
                SearchTreeView.SetRequestManager(_siteContext.RequestManager)
                SearchTreeView.SetSiteUrl(_siteContext.GetSiteUrl())
                SearchTreeView.LoadSearchResults()

                'Retreives the count from SPList object and set this to the Total items count
                _totalItemCount = CLng(_keywordSearch.GetTotalRows())
                _currentFolderPath = _keywordSearch.GetErrorMessage()

                ' Next and the page box are enabled only when there are more than 100 items, which
                ' is more than one page. Nothing here disables them again when the count is lower.
                If _totalItemCount > 0 Then
                    If _totalItemCount > 100 Then
                        NextButton.Enabled = True
                        PageCountTextBox.Enabled = True

                    End If
                    SearchListView.Focus()
                    SearchListView.Select()

                End If
                If Not String.IsNullOrEmpty(_currentFolderPath) Then
                    MessageBox.Show(_currentFolderPath, StringTable.DecodeAt446Len14(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If _totalItemCount = 0 Then
                        MessageBox.Show(StringTable.DecodeAt79860Len750(), StringTable.DecodeAt446Len14(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

            Catch ex As Exception
                Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt58472Len32(), ex.Message)
            End Try
        End Sub

#End Region

#Region "Event Methods"

        ''' <summary>
        ''' If the page box has received a key since the last jump, Next goes to the typed page
        ''' after it is validated, instead of moving one page forward. The count label is refreshed
        ''' in either case.
        ''' </summary>
        Private Sub OnNextPageClicked(ByVal sender As Object, ByVal e As EventArgs) Handles NextButton.Click
            If _isExportRunning Then
                If ValidatePageNumber() Then
                    GoToTypedPage()
                End If
            Else
                GoToNextPage()
            End If
            UpdateItemCountLabel(Me.SearchListView, Me.SearchCountItemLabel)
        End Sub


        ''' <summary>
        ''' Mirrors the Next handler. A pending typed page wins over a one-step move back.
        ''' </summary>
        Private Sub OnBackPageClicked(ByVal sender As Object, ByVal e As EventArgs) Handles BackButton.Click
            If _isExportRunning Then
                If ValidatePageNumber() Then
                    GoToTypedPage()
                End If
            Else
                GoToPreviousPage()
            End If
            UpdateItemCountLabel(Me.SearchListView, Me.SearchCountItemLabel)
        End Sub

        ''' <summary>
        ''' Accepts the page box text only when it is non-empty, not zero and not above the total
        ''' page count held in _currentPage. For example, with 3 pages, "4" and "0" are rejected and
        ''' "2" is accepted. The comparisons rely on implicit conversion of the text to a number. An
        ''' exception is logged and the method returns False.
        ''' </summary>
        Private Function ValidatePageNumber() As Boolean
            'Change page if page number textbox empty

            Dim isValid As Boolean = False
            Try
                If String.IsNullOrEmpty(PageCountTextBox.Text.Trim()) Then
                    MessageBox.Show(StringTable.DecodeAt46786Len28(), StringTable.DecodeAt11774Len24(), MessageBoxButtons.OK, _
                        MessageBoxIcon.Exclamation)
                    Return False
                Else
                    'Set a valid page number
                    If PageCountTextBox.Text > _currentPage Or PageCountTextBox.Text = 0 Then
                        MessageBox.Show(StringTable.DecodeAt16926Len50(), StringTable.DecodeAt11774Len24(), MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
                        Return isValid

                    Else
                        Return True
                    End If
                End If

            Catch ex As Exception
                Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt11494Len34(), StringTable.DecodeAt10480Len46(), ex.Message)
            End Try

            Return isValid
        End Function

        ''' <summary>
        ''' Recomputed after every page move. The box is read-only when there are fewer than 100
        ''' items. With 0 items, (0 - 1) \ 100 truncates toward zero to 0, so one page is still
        ''' shown.
        ''' </summary>
        Private Sub UpdatePageCountDisplay()
            PageCountTextBox.Enabled = True
            'There is no Page count textbox when the total item count is less then 100(that is 1 page)
            PageCountTextBox.ReadOnly = _totalItemCount < 100
            ' The total page count is one plus the whole hundreds before the last item, so 250
            ' items give 3 pages and 200 give 2. It
            ' is recomputed after every search because the total comes from the latest query.
            _currentPage = 1 'Resetting the count of page
            _currentPage += (_totalItemCount - 1) \ 100
            ' The box shows the page on screen, _currentPage2, while the label shows the total
            ' page count.
            PageCountTextBox.Text = _currentPage2
            PageCountLabel.Text = StringTable.DecodeAt4990Len8() & _currentPage
        End Sub

        ''' <summary>
        ''' When the server's version family is SharePoint2013, every search and paging control is
        ''' disabled and the search results tab is removed. The folder box and explore button are
        ''' re-anchored to the right edge.
        ''' </summary>
        Private Sub DisableUnsupportedControls()
            If _siteContext.GetServerInfo().GetVersionFamily() = SPVersionFamily.SharePoint2013 Then
                SearchTextBox.Enabled = False
                NextButton.Enabled = False
                BackButton.Enabled = False
                PageCountTextBox.Enabled = False
                AdvancedSearchLinkLabel.Enabled = False
                SearchButton.Enabled = False

                Me.FolderUrlTextBox.Anchor = AnchorStyles.Right
                Me.ExploreButton.Anchor = AnchorStyles.Right
                Me.SourceTabControl.TabPages.Remove(Me.SearchResultsTabPage)
            End If
        End Sub

        ''' <summary>
        ''' Moves forward one page. The start row is the first row after the current page, so on
        ''' page 2 _pageNumber becomes 201. The page counter is then incremented to 3.
        ''' </summary>
        Private Sub GoToNextPage()
            'Gets executed when next button clicked
            Try
                BackButton.Enabled = True
                _currentPage = 1
                SearchListView.Items.Clear()
                _pageNumber = (_currentPage2 * 100) + 1
                ' Version families whose numeric value is 2 or less use the basic query, or
                ' RunSearch when advanced search is on. Later families use the keyword query.
                If CInt(_siteContext.GetServerInfo().GetVersionFamily()) <= 2 Then
                    If _isAdvancedSearch Then
                        RunSearch(_pageNumber, _pageSize2)
                    Else
                        ExecuteSearch()
                    End If
                Else
                    ExecuteSearchAndUpdateView()
                End If
                _currentPage2 = _currentPage2 + 1
                ' The total page count is recomputed from the fresh result count before it is
                ' compared with the new page number.
                UpdatePageCountDisplay()
                ' Next is turned off on the last page, or when the page came back empty.
                If _currentPage2 = _currentPage Or SearchListView.Items.Count = 0 Then
                    NextButton.Enabled = False
                End If
            Catch ex As Exception
                Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt9668Len36(), ex.Message)
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Moves back one page, or lands on a typed page when a jump is pending.
        ''' </summary>
        Private Sub GoToPreviousPage()
            'Get executed when back button is clicked
            Try
                _currentPage = 1
                SearchListView.Items.Clear()
                'Calculating the initial item of the pages
                If _isExportRunning Then
                    ' For a jump, GoToTypedPage has already set _currentPage2 to the target page,
                    ' so page 3 starts at row 201 and page 1 at row 1.
                    _pageNumber = (_currentPage2 * 100) - 99
                Else
                    ' A normal step back subtracts one page of rows from the current start row,
                    ' for example 201 to 101. The page counter is decremented further down to
                    ' match.
                    _pageNumber = _pageNumber - 100
                End If

                If CInt(_siteContext.GetServerInfo().GetVersionFamily()) <= 2 Then
                    If _isAdvancedSearch Then
                        RunSearch(_pageNumber, _pageSize2)
                        ' For older families, Back is also turned off when the query reports start
                        ' row 1.
                        If _advancedSearch.GetStartRow() = 1 Then
                            BackButton.Enabled = False
                        End If
                    Else
                        ExecuteSearch()
                        If _basicSearch.GetStartRow() = 1 Then
                            BackButton.Enabled = False
                        End If
                    End If
                Else
                    ExecuteSearchAndUpdateView()
                End If
                NextButton.Enabled = True
                If Not _isExportRunning Then
                    _currentPage2 = _currentPage2 - 1
                End If

                ' Back is turned off once the first page is reached, whatever path led there.
                If _currentPage2 <= 1 Then
                    BackButton.Enabled = False

                End If

                UpdatePageCountDisplay()
            Catch ex As Exception
                Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt9122Len44(), ex.Message)
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Jumps to the page typed in the box. A forward jump sets the counter one below the target
        ''' so that GoToNextPage computes its start row and steps onto it. Typing 3 sets 2, the
        ''' start row becomes 201 and the counter ends at 3. A backward jump sets the counter to the
        ''' target itself for GoToPreviousPage.
        ''' </summary>
        Private Sub GoToTypedPage()
            'Enable or Disable of back and net button based on the selected page number as page count textbox dont have change event.
            Try
                Dim typedPage As Int64 = Convert.ToInt64(PageCountTextBox.Text)
                If typedPage >= _currentPage2 Then
                    _currentPage2 = typedPage - 1
                    GoToNextPage()
                Else
                    If typedPage = 1 Then

                        _currentPage2 = 1
                    Else
                        _currentPage2 = typedPage
                    End If
                    GoToPreviousPage()
                End If
                ' The pending-jump flag is cleared only after the move, because GoToPreviousPage
                ' reads it to choose how the start row is computed. Later Next and Back clicks
                ' then step one page at a time.
                _isExportRunning = False
            Catch ex As Exception
                Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt11494Len34(), StringTable.DecodeAt8470Len50(), ex.Message)
            End Try
        End Sub

        Private Sub OnResultsTabSelected(ByVal sender As Object, ByVal e As EventArgs) Handles _
            SourceTabControl.SelectedIndexChanged

            ' Focus reports whether the tab page took focus. The source tree view is bound to the
            ' list of whichever tab did.
            If ItemsTabPage.Focus() Then
                SourceTreeView.SetListView(SourceListView)
            ElseIf (SearchResultsTabPage.Focus()) Then
                SourceTreeView.SetListView(SearchListView)
                SearchListView.Focus()
            End If
        End Sub

        ''' <summary>
        ''' Switches to the Windows account running the process. The account name, in
        ''' domain-plus-user form, is shown on the button, stored in the task settings for trial
        ''' searches and shared with the search result form. The method then reconnects.
        ''' </summary>
        Private Sub OnLogonUserClicked(ByVal sender As Object, ByVal e As EventArgs)
            _credentialsLoaded = True
            _credentials = CredentialCache.DefaultCredentials
            LoggedOnUserDropDownButton.Text = Environment.UserDomainName & StringTable.DecodeAt8050Len2() & Environment.UserName
            _taskSettings.SourceSite.DomainUserNameToPerformTrialSearch = LoggedOnUserDropDownButton.Text
            SearchResultsUI.SearchResultForm.Credentials = CredentialCache.DefaultCredentials
            ConnectToSite()
        End Sub

        Private Sub OnCredentialsClicked(ByVal sender As Object, ByVal e As EventArgs) Handles _
            SignInAsDifferentUserToolStripMenuItem.Click

            PromptForCredentials()
        End Sub

        ''' <summary>
        ''' Shows the credentials dialog, prefilled with the stored domain user name for claims
        ''' connections or with the name shown on the button otherwise. It returns False on cancel
        ''' and leaves all state unchanged.
        ''' </summary>
        Private Function PromptForCredentials() As Boolean
            'Task credentials differnt user
            Dim credentialsDialog As New CredentialsDialog("", True)
            credentialsDialog.AuthenticationMode = _authenticationMode
            credentialsDialog.UseCurrentUserContext = False
            If _stsProvider = StsProvider.ClaimsProvider Then
                credentialsDialog.UserName = _taskSettings.SourceSite.DomainUserName
            Else
                credentialsDialog.UserName = LoggedOnUserDropDownButton.Text
            End If
            If credentialsDialog.ShowDialog() = DialogResult.OK Then
                If credentialsDialog.UseCurrentUserContext Then

                End If
                _credentials = CredentialCache.DefaultCredentials
                _credentials = credentialsDialog.Credentials
                _authenticationMode = credentialsDialog.AuthenticationMode
                _stsProvider = StsProvider.WindowsNTLMProvider
                ' Claims authentication switches to default credentials and the claims provider.
                ' Otherwise the typed password is kept in _favoriteName, which SaveConnectionState
                ' later reads.
                If _authenticationMode = SPAuthenticationMode.ClaimsAuthentication Then
                    _credentials = CredentialCache.DefaultCredentials
                    _stsProvider = StsProvider.ClaimsProvider
                Else
                    _favoriteName = credentialsDialog.txtPassword.Text
                End If

            Else
                Return False
            End If
            ' Claims connections show a fixed label until ConnectToSite replaces it with the user
            ' the server reports.
            If _stsProvider = StsProvider.ClaimsProvider Then
                LoggedOnUserDropDownButton.Text = StringTable.DecodeAt59640Len36()
            Else
                LoggedOnUserDropDownButton.Text = credentialsDialog.UserName
            End If
            Return True
        End Function


        Private Sub OnSourcePathKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _
            SourcePathTextBox.KeyDown
            ' Enter connects only when the task name equals the source task name.
            If e.KeyCode = Keys.Enter And _taskSettings.GetTaskName() = StringTable.GetSourceTaskName() Then
                ConnectToSite()
            End If
        End Sub

        ''' <summary>
        ''' Connects to the path in the source box using the current credentials, authentication
        ''' mode and provider. The connected flag is cleared first, so a failed or empty attempt
        ''' leaves it False for OnSourceRefreshClicked to read.
        ''' </summary>
        Private Sub ConnectToSite()
            _isConnected2 = False
            Try
                If String.IsNullOrEmpty(SourcePathTextBox.Text.Trim()) Then
                    MessageBox.Show(StringTable.DecodeAt7282Len44(), ApplicationInfo.Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If

                'Clear the treeview and listview
                SourceTreeView.Nodes.Clear()
                SourceListView.Clear()
                SourceViewOptions.Enabled = False

                _siteConnector = New ITreeViewEventHandler(_credentials, AppConfiguration.GetApplicationName(), _authenticationMode, _
                    _stsProvider, Me)
                _siteContext = _siteConnector.Connect(SourcePathTextBox.Text, "", processStatusUpdater)
                ' Connect may return Nothing. The flag is set only when a context comes back.
                If _siteContext IsNot Nothing Then
                    If _stsProvider = StsProvider.ClaimsProvider Then
                        Dim loggedOnUser As String = _siteContext.RequestManager.GetLoggedOnUser()
                        LoggedOnUserDropDownButton.Text = loggedOnUser
                    End If
                    _isConnected2 = True
                End If
            Catch ex As Exception
                ' Connection errors are shown to the user instead of being logged.
                MessageBox.Show(ex.Message, StringTable.DecodeAt446Len14(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        Private Sub OpenSelectedItemUrl(ByVal sender As Object, ByVal e As EventArgs) Handles _
            SearchListView.DoubleClick
            ' The list item's Tag holds the tree node, and its Path is passed as the argument to
            ' the started process.
            Dim selectedItem As SPTreeNode = CType(SearchListView.FocusedItem.Tag, SPTreeNode)
            Process.Start(StringTable.DecodeAt75970Len24(), selectedItem.Path)
        End Sub

        ''' <summary>
        ''' Refreshes the source tree for the path in the box. Root sites are loaded, and the
        ''' connection state is saved, only when the connected flag is set after the progress run.
        ''' </summary>
        Private Sub OnSourceRefreshClicked(ByVal sender As Object, ByVal e As EventArgs) Handles GoButton.Click
            If String.IsNullOrEmpty(SourcePathTextBox.Text.Trim()) Then
                MessageBox.Show(StringTable.DecodeAt7282Len44(), ApplicationInfo.Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            ' For non-claims connections, the credentials match the user shown on the button: a
            ' saved trial credential if one exists, else the current network credential if the
            ' name matches the stored signed-in name. In any other case the existing credentials
            ' stay as they are.
            If _stsProvider <> StsProvider.ClaimsProvider Then
                If Not String.IsNullOrEmpty(LoggedOnUserDropDownButton.Text) Then
                    If ConfigHelpers.CredentialStore.IsTrialUserAdded(LoggedOnUserDropDownButton.Text) Then
                        _credentials = ConfigHelpers.CredentialStore.GetTrialCredential(LoggedOnUserDropDownButton.Text)
                    Else
                        If ConfigHelpers.CredentialStore.GetEncryptedCurrentSignedInUserName().Equals(LoggedOnUserDropDownButton.Text) Then
                            _credentials = ConfigHelpers.CredentialStore.GetCurrentNetworkCredential()
                        End If
                    End If
                End If
            End If

            RunWithProgress(Nothing, StringTable.GetTableText380())

            If _isConnected2 Then

                'Load the treeview with the root sites
                SourceTreeView.SetRequestManager(_siteContext.RequestManager)
                SourceTreeView.SetSiteUrl(_siteContext.GetSiteUrl())
                SourceTreeView.LoadRootSites()
                SourceTreeView.Select()
                ExpandRootNode(SourceTreeView)
                Me.Refresh()
                Me.Select()
                SaveConnectionState()
            End If
        End Sub

        Private Sub OnSearchKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SearchTextBox.KeyDown
            If e.KeyCode = Keys.Enter Then
                StartSearch()
                UpdateItemCountLabel(Me.SearchListView, Me.SearchCountItemLabel)
            End If
        End Sub

        Private Sub OnSourcePathChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _
            HomeToolStripDropDownButton.DropDownOpening
            Dim isRootSiteChanged As Boolean = False
            Dim isConnectedSiteChanged As Boolean = False
            isRootSiteChanged = Not String.Equals(SourcePathTextBox.Text.TrimEnd(New Char() {"/"c, " "c, "\"c}), _
                _destinationSiteUrl, StringComparison.InvariantCultureIgnoreCase)
            isConnectedSiteChanged = Not String.Equals(SourcePathTextBox.Text.TrimEnd(New Char() {"/"c, " "c, "\"c}), _
                _connectedSiteUrl, StringComparison.InvariantCultureIgnoreCase)
            ConnectedSiteToolStripMenuItem.Enabled = isConnectedSiteChanged
            RootSiteToolStripMenuItem.Enabled = isRootSiteChanged
        End Sub

        Private Sub OnPageCountKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _
            PageCountTextBox.KeyDown
            ' Any key in the page box marks a pending jump, even without Enter. A later Next or
            ' Back click then goes to the typed page.
            _isExportRunning = True
            If e.KeyCode = Keys.Enter Then
                If ValidatePageNumber() Then
                    GoToTypedPage()
                End If
                UpdateItemCountLabel(Me.SearchListView, Me.SearchCountItemLabel)
            End If
        End Sub

        Private Sub OnPageCountKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles _
            PageCountTextBox.KeyPress

            ' Only digits and control keys get through, so typed text is numeric before
            ' ValidatePageNumber converts it.
            If Not [Char].IsDigit(e.KeyChar) And Not [Char].IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Keeps only the paths that start with the source path, ignoring case, and returns them
        ''' relative to it. An exact match to the root gives an empty remainder and is skipped. Any
        ''' other remainder gets the table prefix unless it already starts with it. On an exception
        ''' the error is logged and the function returns Nothing.
        ''' </summary>
        Private Function FilterMatchingPaths(ByVal treeNodeEnumerator As List(Of String).Enumerator) As String()
            'Enumerate the treeview node to populating the Custom Object with which the Datahannel to process the items
            Try
                Dim relativePaths As New List(Of String)
                Dim rootPath As [String] = String.Empty
                Dim relativePath As String = String.Empty
                rootPath = SourcePathTextBox.Text.Trim()

                While treeNodeEnumerator.MoveNext()
                    If treeNodeEnumerator.Current.StartsWith(rootPath, StringComparison.InvariantCultureIgnoreCase) Then
                        relativePath = treeNodeEnumerator.Current.Substring(rootPath.Length)

                        If Not String.IsNullOrEmpty(relativePath) Then
                            If Not relativePath.StartsWith(StringTable.GetTableText043()) Then
                                relativePath = StringTable.GetTableText043() & relativePath
                            End If
                            relativePaths.Add(relativePath)
                        End If
                    End If
                End While

                Return relativePaths.ToArray()
            Catch ex As Exception
                Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt5920Len30(), ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Records the connected URL, provider and authentication mode so the connection can be
        ''' restored. For non-claims connections it also decides whether to store the user's
        ''' credentials.
        ''' </summary>
        Private Sub SaveConnectionState()
            Try
                _currentUrl = _siteContext.GetSiteUrl()
                _lastStsProvider = _stsProvider
                ' Claims connections never store a password. The current Windows account becomes
                ' the export location, and the button text is kept in _lastSearchText.
                If _authenticationMode = SPAuthenticationMode.ClaimsAuthentication Then
                    _lastStsProvider = StsProvider.ClaimsProvider
                    _isConnected = False
                    _exportLocation = String.Concat(Environment.UserDomainName, StringTable.DecodeAt8050Len2(), Environment.UserName)
                    _isSearchResultsVisible = False
                    _lastAuthenticationMode = SPAuthenticationMode.ClaimsAuthentication
                    _lastSearchText = LoggedOnUserDropDownButton.Text
                Else
                    _lastStsProvider = StsProvider.WindowsNTLMProvider
                    _lastAuthenticationMode = _authenticationMode
                    ' When the button shows the current Windows account and _favoriteName equals
                    ' the stored marker text, the connection is treated as the current user and
                    ' nothing is written to the credential store.
                    If String.Equals(LoggedOnUserDropDownButton.Text, _
                        String.Concat(Environment.UserDomainName, StringTable.DecodeAt8050Len2(), Environment.UserName), _
                        StringComparison.InvariantCultureIgnoreCase) AndAlso _
                        String.Compare(StringTable.DecodeAt58730Len34(), _favoriteName, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        _isConnected = True
                        _exportLocation = String.Concat(Environment.UserDomainName, StringTable.DecodeAt8050Len2(), Environment.UserName)
                        _isSearchResultsVisible = False
                    Else
                        _isConnected = False
                        _exportLocation = LoggedOnUserDropDownButton.Text
                        Dim UserName As String = LoggedOnUserDropDownButton.Text
                        Dim Password As String = _favoriteName
                        ' When _favoriteName holds the marker text, the real password is read from
                        ' the current credentials. Otherwise _favoriteName itself is stored as the
                        ' password.
                        If String.Compare(StringTable.DecodeAt58730Len34(), _favoriteName, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                            Password = _credentials.Password
                        Else
                            Password = _favoriteName
                        End If
                        ' The store entry for this user name is updated if it exists and added
                        ' otherwise, so there is at most one entry per user.
                        If ConfigHelpers.CredentialStore.IsTrialUserAdded(UserName) Then
                            ConfigHelpers.CredentialStore.UpdateTrialUser(UserName, Password)
                        Else
                            ConfigHelpers.CredentialStore.AddTrialUser(UserName, Password)
                        End If
                        _isSearchResultsVisible = True
                    End If
                End If
            Catch ex As Exception
                Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt5320Len28(), ex.Message)
            Finally
            End Try
        End Sub


#End Region
    End Class
End Namespace
