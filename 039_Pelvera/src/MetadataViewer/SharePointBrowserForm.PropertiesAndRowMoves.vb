' Holds the export browser form's site and task properties, its show and reload handlers, and the
' toolbar actions that reorder rows in the export content grid. Setting SourceSite or
' DestinationSite caches trimmed and resolved site URLs in private fields. If resolution fails,
' the raw URL is stored instead and the failure is logged. When the form is shown, the grid is
' bound to the export task's content table and sorted ascending by the order column, and Reload
' repeats that binding. The move handlers never shift rows directly: they rewrite values in that
' order column, and each one ends by calling UpdateButtonStates, even after a logged failure.
Imports ExportWizard
Imports Logging
Imports SiteAccess
Imports Pelvera.XPlica.Exporting.Model

Namespace MetadataViewer
Partial Public Class SharePointBrowserForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses.
    ''' </summary>
    Friend WithEvents FilterTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ApplyButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CancelButton2 As System.Windows.Forms.Button
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton2 As System.Windows.Forms.Button
    Friend WithEvents SettingsTab As System.Windows.Forms.TabPage
    Friend WithEvents OptionsPanel As ITreeModel.FolderTreeView
    Friend WithEvents SourceView As ITreeModel.ItemListView
    Friend WithEvents DetailsPanel As ITreeModel.FolderTreeView
    Friend WithEvents MainToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ExportButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SecondaryFilterBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ClearButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ItemsView As ITreeModel.ItemListView
    Friend WithEvents ContentView As ITreeModel.ItemListView
    Friend WithEvents NameColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents SourceLink As System.Windows.Forms.LinkLabel
    Friend WithEvents DestinationLink As System.Windows.Forms.LinkLabel
    Friend WithEvents SizeColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents NavigationLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents CountLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SelectColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NumberColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TitleColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UrlColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StatusColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PriorityColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CategoryColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AuthorColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CreatedColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ModifiedColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SizeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExtraActionsButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents PathColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TagColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LanguageColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IdColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RemoveButtonColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents OwnerColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NoteColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VersionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ChecksumColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LengthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EncodingColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParentColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OrderColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ScopeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RatingColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LocationColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ReferenceColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FormatColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ChannelColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RegionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LabelColumn As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Plain holder for the task whose content table and site URLs HandleLoad and HandleReload
    ''' read. HandleLoad dereferences it without a check, so it must be assigned before the form is
    ''' shown.
    ''' </summary>
    Public Property ExportTask() As TaskSettings
        Get
            Return _taskSettings
        End Get
        Set(ByVal value As TaskSettings)
            _taskSettings = value
        End Set
    End Property


    Public Property SourceSite() As SiteConnection
        Get
            Return _sourceConnection
        End Get
        Set(ByVal value As SiteConnection)
            Try
                _sourceConnection = value

                _initialSourceBase = _sourceConnection.GetSiteUrl()
                _initialSourceBase = _initialSourceBase.TrimEnd(New Char() {"/"c, "\"c, " "c})

                ' The resolved form comes from PathNormalizer and is trimmed the same way. If a
                ' step above throws, the catch stores the untrimmed raw URL instead, so
                ' _initialSourcePath can keep a trailing slash in that case.
                _initialSourcePath = PathNormalizer.ResolveSiteUrl(_sourceConnection.GetSiteUrl(), _sourceConnection.RequestManager)
                _initialSourcePath = _initialSourcePath.TrimEnd(New Char() {"/"c, "\"c, " "c})
            Catch ex As Exception
                _initialSourcePath = _sourceConnection.GetSiteUrl()

                ' Only the exception message is logged here; unlike the destination setter, the
                ' URL itself is not written.
                LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.SourceSiteUrlError(), ex.Message)
            End Try
        End Set
    End Property


    Public Property DestinationSite() As SiteConnection
        Get
            Return _destinationConnection
        End Get
        Set(ByVal value As SiteConnection)
            Try
                _destinationConnection = value
                ' Despite its name, _destinationTitle receives the trimmed site URL, not a title.
                _destinationTitle = _destinationConnection.GetSiteUrl()
                _destinationTitle = _destinationTitle.TrimEnd(New Char() {"/"c, "\"c, " "c})

                ' This entry is written before resolution, so it appears in the log even when
                ' ResolveSiteUrl throws.
                LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.TargetSiteTitle(), Strings2.TargetSiteResolving())

                _initialTargetPath = PathNormalizer.ResolveSiteUrl(_destinationConnection.GetSiteUrl(), _destinationConnection.RequestManager)
                _initialTargetPath = _initialTargetPath.TrimEnd(New Char() {"/"c, "\"c, " "c})
            Catch ex As Exception
                ' Same fallback as the source setter: the raw, untrimmed URL. The URL and the
                ' exception message go to the log as two separate entries.
                _initialTargetPath = _destinationConnection.GetSiteUrl()
                LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.TargetSiteUrlError(), _destinationConnection.GetSiteUrl())
                LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.TargetSiteException(), ex.Message)
            End Try
        End Set
    End Property


    ''' <summary>
    ''' Clears the two flags that HandleLoad sets or tests.
    ''' </summary>
    Private Sub HandleFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me._isBusy = False
        Me._sourceLoaded = False
    End Sub


    ''' <summary>
    ''' Runs on Shown rather than Load, so the form is already visible while the status text and
    ''' grid binding are processed.
    ''' </summary>
    Private Sub HandleLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        _sourceLoaded = True
        _exporting = False
        RunStatusOperation(Nothing, Strings2.LoadingFormStatus())

        ' _isBusy works as a one-shot request. When it is set, both trees are navigated to the
        ' task's source and destination URLs, and the flag is cleared first so this block does not
        ' repeat.
        If _isBusy Then
            _isBusy = False
            NavigatePrimaryPath(_taskSettings.SourceSite.URL)
            NavigateSecondaryPath(_taskSettings.DestinationSite.URL)
            FolderTree.SelectedNode = FolderTree.TopNode
            ' Refresh forces a repaint before the slower grid binding below.
            Refresh()
            Me.Select()
            RunStatusOperation(Nothing, Strings2.LoadingSitesStatus())
        End If

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' With auto-generation off, binding the content table fills only the columns already
        ' defined on the grid.
        GridView.AutoGenerateColumns = False
        GridView.RowTemplate.Height = 40
        GridView.AutoResizeRows(System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells)
        GridView.DataSource = _taskSettings.GetExportContent().ContentTable
        ' Sorting ascending by the order column is what the move handlers rely on, because they
        ' reorder rows only by changing numbers in that column.
        GridView.Sort(GridView.Columns(Strings2.DataColumnKey()), System.ComponentModel.ListSortDirection.Ascending)
        ' The id column stays bound but is not displayed.
        IdColumn.Visible = False


        ' Panels and state are reset after binding. Button states are computed last, so they
        ' reflect the bound grid.
        ResetAllPanels()

        ClearState()

        UpdateButtonStates()

        FolderTree.AttachListView(ContentView)

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub HandleEmptyClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EmptyActionButton.Click

    End Sub

    ''' <summary>
    ''' Detaches the grid from the content table without altering the table itself, after setting
    ''' _closePromptShown.
    ''' </summary>
    Private Sub HandleClearData(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearDataButton.Click
        _closePromptShown = True
        GridView.DataSource = Nothing
        RunStatusOperation(Nothing, Strings2.ClearingDataStatus())
    End Sub


    ''' <summary>
    ''' Only reports a status; no filtering is applied here.
    ''' </summary>
    Private Sub HandleFilterClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilterButton.Click
        RunStatusOperation(Nothing, Strings2.FilteringStatus())
    End Sub


    ''' <summary>
    ''' Rebinds to the table returned by a new GetExportContent call and reapplies the ascending
    ''' sort. Unlike HandleLoad, it leaves row heights, panels and hidden columns as they are.
    ''' </summary>
    Private Sub HandleReload(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReloadButton.Click
        RunStatusOperation(Nothing, Strings2.ReloadingDataStatus())
        Refresh()

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        GridView.AutoGenerateColumns = False
        GridView.DataSource = _taskSettings.GetExportContent().ContentTable
        GridView.Sort(GridView.Columns(Strings2.DataColumnKey()), System.ComponentModel.ListSortDirection.Ascending)
        UpdateButtonStates()

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Swaps the order values of the current row and the row above, so orders of 5 and 3 become 3
    ''' and 5. On the first row Rows(-1) throws; the exception is only logged, and Finally still
    ''' updates the buttons.
    ''' </summary>
    Private Sub HandleMoveUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveUpButton.Click

        Try
            Dim currentRow As DataGridViewRow = GridView.CurrentRow
            Dim otherRow As DataGridViewRow = GridView.Rows(currentRow.Index - 1)
            ' The current value is held in a Double before the swap, so the other row's value can
            ' overwrite this cell.
            Dim currentOrder As Double = currentRow.Cells(Strings2.DataColumnKey()).Value
            currentRow.Cells(Strings2.DataColumnKey()).Value = otherRow.Cells(Strings2.DataColumnKey()).Value
            otherRow.Cells(Strings2.DataColumnKey()).Value = currentOrder
            ' The current cell moves to a cell of the row captured as otherRow.
            GridView.CurrentCell = otherRow.Cells(Strings2.NextRowCellKey())
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.MoveUpError(), ex.Message)
        Finally
            UpdateButtonStates()
        End Try

    End Sub

    ''' <summary>
    ''' Puts the current row ahead of all others by giving it one less than the first row's value;
    ''' if the first row holds 1, the current row gets 0. Repeated use can push values to zero or
    ''' below. An empty grid makes Rows(0) throw, and that is only logged.
    ''' </summary>
    Private Sub HandleMoveToTop(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveToTopButton.Click

        Try
            Dim firstRow As DataGridViewRow
            Dim currentRow As DataGridViewRow = GridView.CurrentRow
            firstRow = GridView.Rows(0)
            currentRow.Cells(Strings2.DataColumnKey()).Value = firstRow.Cells(Strings2.DataColumnKey()).Value - 1
            ' The current cell is set on the row captured as firstRow.
            GridView.CurrentCell = firstRow.Cells(Strings2.NextRowCellKey())
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.MoveToTopError(), ex.Message)
        Finally
            UpdateButtonStates()
        End Try

    End Sub

    ''' <summary>
    ''' Moves the current row to the end rather than one step down: it takes the last row's value
    ''' plus one, so 12 gives 13. With no rows, Rows(-1) throws and the failure is only logged.
    ''' </summary>
    Private Sub HandleMoveDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveDownButton.Click

        Try
            Dim currentRow As DataGridViewRow = GridView.CurrentRow
            Dim lastRow As DataGridViewRow = GridView.Rows(GridView.Rows.Count - 1)
            currentRow.Cells(Strings2.DataColumnKey()).Value = lastRow.Cells(Strings2.DataColumnKey()).Value + 1
            ' The current cell is set on the row captured as lastRow.
            GridView.CurrentCell = lastRow.Cells(Strings2.NextRowCellKey())
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.MoveDownError(), ex.Message)
        Finally
            UpdateButtonStates()
        End Try
    End Sub


End Class
End Namespace
