' Builds and fills a multi-page activity-log report view on top of ExportJobBase. The constructor
' creates each page section, takes out its grid, filter combo and status toggle buttons, wires
' their events, and registers the sections in _subPageViewCollection in display order. Both
' Initialize and Load pick a page by comparing the page name with ResourceStrings values.
' Initialize rebuilds that page's empty grid columns or clears its browser, and Load for the same
' name fills it through a GridLoader handed to a base routine, or renders HTML into a browser.
' Serialize defers to the base and then exports every sheet to the given file.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT
Imports Pelvera.DocKIT.UIManagement
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating
Imports AppUtilities

Namespace ActivityLogExport
Partial Public Class ActivityLogExporter
    Inherits ExportJobBase

    Private _isRefreshing As Boolean = False

    Private bnlPendingRecommendation As HorizantalScrollListView

    Private bnlSummary As ContentHost

    ''' <summary>
    ''' Each StatusSection below bundles a grid, a filter combo and four status toggle buttons; the
    ''' fields keep typed references to those parts so later handlers and loaders can reach them
    ''' without casting again.
    ''' </summary>
    Private bnlAuditedResult As StatusSection
    Private lvwSummary As DataGridView
    Private cmbType As ToolStripComboBox
    Private btnShowErrors As ToolStripButton
    Private btnShowWarnings As ToolStripButton
    Private btnShowSuccess As ToolStripButton
    Private btnShowIgnored As ToolStripButton

    Private bnlResultFilter As StatusSection
    Private cmbModule As ToolStripComboBox
    Private btnShowErrorsFilter As ToolStripButton
    Private btnShowWarningsFilter As ToolStripButton
    Private btnShowSuccessFilter As ToolStripButton
    Private btnShowIgnoredFilter As ToolStripButton


    ''' <summary>
    ''' The Files section repeats the Audited Result layout, but its combo drives
    ''' OnSortOptionChanged rather than OnSortModeChanged.
    ''' </summary>
    Private lvwFiles As DataGridView
    Private bnlFiles As StatusSection
    Private cmbMode As ToolStripComboBox
    Private btnShowErrorsFiles As ToolStripButton
    Private btnShowWarningsFiles As ToolStripButton
    Private btnShowSuccessFiles As ToolStripButton
    Private btnShowIgnoredFiles As ToolStripButton

    Private bnlDetails As WebSection

    Private bnlConsole As WebSection

    Private _informationIcon As Icon


    ''' <summary>
    ''' Set once in the constructor; TaskType decides whether a Summary page is created, and both
    ''' values are passed to the report renderer in LoadLog.
    ''' </summary>
    Private TaskName As String

    Private TaskType As String

    Public Sub New(ByVal taskNameGiven As String, ByVal taskTypeGiven As String)
        MyBase.New()

        TaskName = taskNameGiven
        TaskType = taskTypeGiven

        ' The collection is filled at the end of the constructor, and the order of the Add calls
        ' there sets the order the pages are registered in.
        _subPageViewCollection = New List(Of ContentHost)

        ' Pending Recommendation
        bnlPendingRecommendation = New HorizantalScrollListView(ResourceStrings.PendingRecommendations())
        bnlPendingRecommendation.Description = ResourceStrings.PendingRecommendationOverview()
        bnlPendingRecommendation.BannerText = ResourceStrings.PendingRecommendationOverviewBanner()
        _informationIcon = CreateInformationIcon()

        ' Audited Result
        bnlAuditedResult = New StatusSection(ResourceStrings.AuditedResults())
        bnlAuditedResult.Description = ResourceStrings.AuditedResultsOverview()
        bnlAuditedResult.BannerText = ResourceStrings.AuditedResultsOverviewBanner()
        ' ContentView and the filter and status controls are cast to the concrete WinForms types
        ' this class works with; a section exposing other control types would make these casts
        ' throw.
        lvwSummary = CType(bnlAuditedResult.ContentView, DataGridView)
        AddHandler lvwSummary.CellFormatting, AddressOf OnCellFormatting
        cmbType = CType(bnlAuditedResult.FilterControl, ToolStripComboBox)
        AddHandler cmbType.SelectedIndexChanged, AddressOf OnSortModeChanged
        ' The index is set after the handler is attached, so a change here raises
        ' OnSortModeChanged while the object is still being constructed.
        cmbType.SelectedIndex = 0
        btnShowErrors = CType(bnlAuditedResult.ErrorControl, ToolStripButton)
        AddHandler btnShowErrors.CheckedChanged, AddressOf OnFirstFilterClicked
        btnShowWarnings = CType(bnlAuditedResult.WarningControl, ToolStripButton)
        AddHandler btnShowWarnings.CheckedChanged, AddressOf OnFirstFilterClicked
        btnShowSuccess = CType(bnlAuditedResult.SuccessControl, ToolStripButton)
        AddHandler btnShowSuccess.CheckedChanged, AddressOf OnFirstFilterClicked
        btnShowIgnored = CType(bnlAuditedResult.IgnoredControl, ToolStripButton)
        AddHandler btnShowIgnored.CheckedChanged, AddressOf OnFirstFilterClicked

        ' Result Filter
        bnlResultFilter = New StatusSection(ResourceStrings.Result())
        bnlResultFilter.Description = ResourceStrings.ResultCountOverview()
        bnlResultFilter.BannerText = ResourceStrings.ResultCountOverviewBanner()
        cmbModule = CType(bnlResultFilter.FilterControl, ToolStripComboBox)
        ' cmbType and cmbModule share OnSortModeChanged, so that handler receives events from both
        ' the Audited Result and the Result Filter combos.
        AddHandler cmbModule.SelectedIndexChanged, AddressOf OnSortModeChanged
        cmbModule.SelectedIndex = 0
        btnShowErrorsFilter = CType(bnlResultFilter.ErrorControl, ToolStripButton)
        ' The Result Filter buttons and the Files buttons all feed OnSecondFilterClicked, while
        ' the Audited Result buttons use OnFirstFilterClicked.
        AddHandler btnShowErrorsFilter.CheckedChanged, AddressOf OnSecondFilterClicked
        btnShowWarningsFilter = CType(bnlResultFilter.WarningControl, ToolStripButton)
        AddHandler btnShowWarningsFilter.CheckedChanged, AddressOf OnSecondFilterClicked
        btnShowIgnoredFilter = CType(bnlResultFilter.IgnoredControl, ToolStripButton)
        AddHandler btnShowIgnoredFilter.CheckedChanged, AddressOf OnSecondFilterClicked
        btnShowSuccessFilter = CType(bnlResultFilter.SuccessControl, ToolStripButton)
        AddHandler btnShowSuccessFilter.CheckedChanged, AddressOf OnSecondFilterClicked

        ' Files
        bnlFiles = New StatusSection(ResourceStrings.Files())
        bnlFiles.Description = ResourceStrings.FilesOverview()
        bnlFiles.BannerText = ResourceStrings.FilesOverviewBanner()
        lvwFiles = CType(bnlFiles.ContentView, DataGridView)
        AddHandler lvwFiles.CellFormatting, AddressOf OnCellFormatting
        cmbMode = CType(bnlFiles.FilterControl, ToolStripComboBox)
        AddHandler cmbMode.SelectedIndexChanged, AddressOf OnSortOptionChanged
        cmbMode.SelectedIndex = 0
        btnShowErrorsFiles = CType(bnlFiles.ErrorControl, ToolStripButton)
        AddHandler btnShowErrorsFiles.CheckedChanged, AddressOf OnSecondFilterClicked
        btnShowWarningsFiles = CType(bnlFiles.WarningControl, ToolStripButton)
        AddHandler btnShowWarningsFiles.CheckedChanged, AddressOf OnSecondFilterClicked
        btnShowIgnoredFiles = CType(bnlFiles.IgnoredControl, ToolStripButton)
        AddHandler btnShowIgnoredFiles.CheckedChanged, AddressOf OnSecondFilterClicked
        btnShowSuccessFiles = CType(bnlFiles.SuccessControl, ToolStripButton)
        AddHandler btnShowSuccessFiles.CheckedChanged, AddressOf OnSecondFilterClicked

        ' Details
        bnlDetails = New WebSection(ResourceStrings.Details())
        bnlDetails.Description = ResourceStrings.DetailsOverview()
        bnlDetails.BannerText = ResourceStrings.DetailsBanner()
        ' Link clicks in the details browser go through OnBrowserNavigating; the console browser
        ' gets no such handler.
        AddHandler CType(bnlDetails.ContentView, WebBrowser).Navigating, AddressOf OnBrowserNavigating

        bnlConsole = New WebSection(ResourceStrings.ActivityLog())
        ' The console section is given an empty description, unlike the other sections, which all
        ' take theirs from ResourceStrings.
        bnlConsole.Description = ""
        bnlConsole.BannerText = ResourceStrings.ActivityLogOverviewBanner()

        ' Add the banner labels 
        _subPageViewCollection.Add(bnlPendingRecommendation)

        ' The Summary page exists only when the task type matches ExportReqs; for any other type
        ' bnlSummary stays Nothing, so the Summary branches in Initialize and Load must only be
        ' reached for that task type.
        If (TaskType = ResourceStrings.ExportReqs()) Then
            bnlSummary = New HorizantalScrollListView(ResourceStrings.Summary())
            _subPageViewCollection.Add(bnlSummary)
        End If
        _subPageViewCollection.Add(bnlResultFilter)
        _subPageViewCollection.Add(bnlFiles)
        _subPageViewCollection.Add(bnlAuditedResult)
        _subPageViewCollection.Add(bnlDetails)
        _subPageViewCollection.Add(bnlConsole)

        ' Collapse and header settings are applied only after all sections exist and are
        ' registered.
        Me.CollapseControl(True)
        Me.SetHeader(True)
    End Sub


    ''' <summary>
    ''' Runs the base initialization, then resets only the page whose name matches; a name that
    ''' matches no case leaves every page unchanged.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal pageViewName As String)
        MyBase.Initialize(pageViewName)

        Dim grid As DataGridView
        Dim browser As WebBrowser

        Select Case pageViewName

            Case ResourceStrings.PendingRecommendations()
                grid = CType(bnlPendingRecommendation.ContentView, DataGridView)
                ' Window updates are locked on the grid while rows and columns are cleared and
                ' rebuilt, and released with IntPtr.Zero at the end of each grid branch, so one
                ' lock is released before the next page can take its own.
                ComHandles.LockWindowUpdate(grid.Handle)
                grid.Rows.Clear()
                grid.Columns.Clear()
                grid.Columns.Add(ResourceStrings.NameColumn(), ResourceStrings.NameColumn())
                grid.Columns.Add(ResourceStrings.ValueColumn(), ResourceStrings.ValueColumn())
                grid.Columns(ResourceStrings.NameColumn()).SortMode = DataGridViewColumnSortMode.NotSortable
                grid.Columns(ResourceStrings.ValueColumn()).SortMode = DataGridViewColumnSortMode.NotSortable
                ' Fill first sizes the columns to the grid width; switching back to None keeps
                ' those widths but lets the user resize the columns afterwards.
                grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                ComHandles.ApplyGridStyle(grid)
                grid.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
                ComHandles.LockWindowUpdate(IntPtr.Zero)

            Case ResourceStrings.Summary()
                ' This branch dereferences bnlSummary, which the constructor creates only for the
                ' export task type.
                grid = CType(bnlSummary.ContentView, DataGridView)
                ComHandles.LockWindowUpdate(grid.Handle)
                grid.Rows.Clear()
                grid.Columns.Clear()
                grid.Columns.Add(ResourceStrings.NameColumn(), ResourceStrings.NameColumn())
                grid.Columns.Add(ResourceStrings.CountColumn(), ResourceStrings.CountColumn())
                grid.Columns.Add(ResourceStrings.MessageColumn(), ResourceStrings.MessageColumn())
                grid.Columns(ResourceStrings.NameColumn()).SortMode = DataGridViewColumnSortMode.NotSortable
                grid.Columns(ResourceStrings.CountColumn()).SortMode = DataGridViewColumnSortMode.NotSortable
                grid.Columns(ResourceStrings.MessageColumn()).SortMode = DataGridViewColumnSortMode.NotSortable
                grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                ComHandles.ApplyGridStyle(grid)
                grid.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
                ComHandles.LockWindowUpdate(IntPtr.Zero)

            Case ResourceStrings.Files()
                grid = CType(bnlFiles.ContentView, DataGridView)
                ComHandles.LockWindowUpdate(grid.Handle)
                grid.Rows.Clear()
                grid.Columns.Clear()
                ' The final AddGridColumn argument is True only for the Icon column, the single
                ' non-text, non-date column on this page.
                AddGridColumn(grid, ResourceStrings.SourceColumn(), ResourceStrings.SourceHeader(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.ItemColumn(), ResourceStrings.ItemColumn(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.TargetColumn(), ResourceStrings.SourceHeader(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.PathColumn(), ResourceStrings.PathHeader(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.UserColumn(), ResourceStrings.UserColumn(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.MessageColumn(), ResourceStrings.MessageColumn(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.IconColumn(), ResourceStrings.IconHeader(), GetType(Icon), True)
                AddGridColumn(grid, ResourceStrings.DateColumn(), ResourceStrings.DateHeader(), GetType(DateTime), False)
                ' Only the Errors and Warnings toggles stay visible on this page, matching Load,
                ' which passes just those two button states to FillFilteredReport.
                cmbMode.Visible = True
                btnShowIgnoredFiles.Visible = False
                btnShowSuccessFiles.Visible = False
                ' The combo's index decides which location column is shown: at index 0 Source is
                ' hidden and Target visible, and at any other index, say 1, Source is visible and
                ' Target hidden.
                If cmbMode.SelectedIndex = 0 Then
                    grid.Columns(ResourceStrings.SourceColumn()).Visible = False
                    grid.Columns(ResourceStrings.TargetColumn()).Visible = True
                Else
                    grid.Columns(ResourceStrings.SourceColumn()).Visible = True
                    grid.Columns(ResourceStrings.TargetColumn()).Visible = False
                End If
                ComHandles.LockWindowUpdate(IntPtr.Zero)

            Case ResourceStrings.AuditedResults()
                grid = CType(bnlAuditedResult.ContentView, DataGridView)
                ComHandles.LockWindowUpdate(grid.Handle)
                grid.Rows.Clear()
                grid.Columns.Clear()
                AddGridColumn(grid, ResourceStrings.SourceColumn(), ResourceStrings.SourceHeader(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.ItemColumn(), ResourceStrings.ItemColumn(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.TargetColumn(), ResourceStrings.SourceHeader(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.PathColumn(), ResourceStrings.PathHeader(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.UserColumn(), ResourceStrings.UserColumn(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.MessageColumn(), ResourceStrings.MessageColumn(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.IconColumn(), ResourceStrings.IconHeader(), GetType(Icon), True)
                AddGridColumn(grid, ResourceStrings.DateColumn(), ResourceStrings.DateHeader(), GetType(DateTime), False)
                ' Same column set and Source/Target switch as the Files page, but all four status
                ' toggles stay visible, because Load passes every one of them to WriteDataRows.
                cmbType.Visible = True
                If cmbType.SelectedIndex = 0 Then
                    grid.Columns(ResourceStrings.SourceColumn()).Visible = False
                    grid.Columns(ResourceStrings.TargetColumn()).Visible = True
                Else
                    grid.Columns(ResourceStrings.SourceColumn()).Visible = True
                    grid.Columns(ResourceStrings.TargetColumn()).Visible = False
                End If
                ComHandles.LockWindowUpdate(IntPtr.Zero)

            Case ResourceStrings.Result()
                grid = CType(bnlResultFilter.ContentView, DataGridView)
                ComHandles.LockWindowUpdate(grid.Handle)
                grid.Rows.Clear()
                grid.Columns.Clear()
                ' This page has six columns: a single Location column takes the place of the
                ' Source/Target pair, and there is no Icon column.
                AddGridColumn(grid, ResourceStrings.ItemColumn(), ResourceStrings.ItemColumn(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.LocationColumn(), ResourceStrings.SourceHeader(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.PathColumn(), ResourceStrings.PathHeader(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.UserColumn(), ResourceStrings.UserColumn(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.MessageColumn(), ResourceStrings.MessageColumn(), GetType(String), False)
                AddGridColumn(grid, ResourceStrings.DateColumn(), ResourceStrings.DateHeader(), GetType(DateTime), False)
                ' The combo and all four toggles are hidden, so the Result page shows no filter
                ' controls and FillRecentReport is called without any button states.
                cmbModule.Visible = False
                btnShowIgnoredFilter.Visible = False
                btnShowErrorsFilter.Visible = False
                btnShowWarningsFilter.Visible = False
                btnShowSuccessFilter.Visible = False
                ComHandles.LockWindowUpdate(IntPtr.Zero)

            Case ResourceStrings.Details()
                browser = CType(bnlDetails.ContentView, WebBrowser)
                ' The details browser is only blanked here; its content is produced later by
                ' LoadLog when Load is called for the Details page.
                browser.DocumentText = ""

        End Select

    End Sub

    ''' <summary>
    ''' IsUpdating is cleared on the base before the dispatch, and this is the only change Load
    ''' makes for a page name that matches no case.
    ''' </summary>
    Public Overloads Overrides Sub Load(ByVal pageViewName As String)
        MyBase.IsUpdating = False

        Select Case pageViewName

            Case ResourceStrings.PendingRecommendations()

                ' Each grid page builds a GridLoader from this object, the page's grid and its
                ' ResourceStrings filter key, then hands it to a different base routine for that
                ' page.
                Dim loader As New GridLoader(Me, _
                    CType(bnlPendingRecommendation.ContentView, DataGridView), _
                    ResourceStrings.PendingRecommendationsFilter())
                RunExport(loader)

            Case ResourceStrings.AuditedResults()

                Dim loader As New GridLoader(Me, _
                    CType(bnlAuditedResult.ContentView, DataGridView), _
                    ResourceStrings.AuditedResultsFilter())
                ' Button states are passed in the order errors, warnings, ignored, success, which
                ' differs from the order the handlers were attached.
                WriteDataRows(loader, btnShowErrors.Checked, btnShowWarnings.Checked, btnShowIgnored.Checked, btnShowSuccess.Checked)

            Case ResourceStrings.Files()

                Dim loader As New GridLoader(Me, _
                    CType(bnlFiles.ContentView, DataGridView), _
                    ResourceStrings.FilesFilter())
                ' Here the warnings state comes before the errors state.
                FillFilteredReport(loader, btnShowWarningsFiles.Checked, btnShowErrorsFiles.Checked)

            Case ResourceStrings.Result()

                Dim loader As New GridLoader(Me, _
                    CType(bnlResultFilter.ContentView, DataGridView), _
                    ResourceStrings.ResultFilter())
                FillRecentReport(loader)

            Case ResourceStrings.Details()
                LoadLog()

            Case ResourceStrings.ActivityLog()
                LoadTemplate()

        End Select

    End Sub

    ''' <summary>
    ''' After the base serialization, every sheet is exported to fileName; apart from the base call,
    ''' pageViewName has no effect on what is written.
    ''' </summary>
    Public Overrides Sub Serialize(ByVal pageViewName As String, ByVal fileName As String)
        MyBase.Serialize(pageViewName, fileName)

        ExportAllSheets(fileName)

    End Sub
    ''' <summary>
    ''' Maps an applied flag to the localized Applied or NotApplied text.
    ''' </summary>
    Private Function GetStatusLabel(ByVal isUpdate As Boolean) As String
        If (isUpdate = True) Then
            Return ResourceStrings.Applied()
        Else
            Return ResourceStrings.NotApplied()
        End If
    End Function
    ' Load Console Log
    Private Sub LoadLog()
        ' Progress is reported as 0 before rendering and 100 after it, with no intermediate steps,
        ' because the renderer's Load runs as one call.
        UpdateHost.OnProcessStatusUpdate(ResourceStrings.LoadingConsoleLog(), 0)
        ' The XML source path is ActivityLogPath joined directly with the AuditedResultsDetailsXML
        ' resource name, with no separator added here.
        Dim taskSummary As New TaskReportRenderer(TaskName, TaskType, CType(bnlDetails.ContentView, WebBrowser), ActivityLogPath & ResourceStrings.AuditedResultsDetailsXML())
        taskSummary.Load()
        UpdateHost.OnProcessStatusUpdate(ResourceStrings.LoadingConsoleLog(), 100)
    End Sub

    ''' <summary>
    ''' Shows an HTML page embedded in the running assembly in the console browser, falling back to
    ''' NotAvailable text when the resource is missing and to an error paragraph when an exception
    ''' occurs.
    ''' </summary>
    Private Sub LoadTemplate()
        Dim browser As WebBrowser = Nothing
        Dim objStream As IO.Stream = Nothing
        Try
            browser = CType(bnlConsole.ContentView, WebBrowser)
            ' GetManifestResourceStream returns Nothing when no embedded resource has that name,
            ' which the If below handles without raising an exception.
            objStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(ResourceStrings.ActivityLogFilePath())
            If objStream IsNot Nothing Then
                browser.DocumentStream = objStream
            Else
                browser.DocumentText = ResourceStrings.NotAvailable()
            End If
        Catch ex As Exception
            browser.DocumentText = ResourceStrings.ErrorPrefix() & ex.Message & ResourceStrings.ParagraphEnd()
            ' The exception is written to the error log as well as shown in the browser, so the
            ' failure reaches the user and the log.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorLogModuleName(), ResourceStrings.ErrorLogCategoryName(), ex)
        Finally
            ' The message loop is pumped while the browser is busy so it can finish reading
            ' DocumentStream before the stream is closed below; closing it earlier could cut off
            ' the document.
            While browser IsNot Nothing AndAlso browser.IsBusy
                System.Windows.Forms.Application.DoEvents()
            End While

            ' The stream is released in Finally, so it is closed whether the document loaded, the
            ' fallback text was shown, or an exception was caught.
            If objStream IsNot Nothing Then
                objStream.Close()
                objStream.Dispose()
                objStream = Nothing
            End If
        End Try

    End Sub

End Class
End Namespace
