' Builds a multi-page export report for a task and drives how each page is set up and filled. The
' constructor creates five pages (summary, source site, problematic documents, resolution tip and
' activity log), pulls their toolbar and grid controls into fields and wires those controls to
' filter, sort and column-visibility handlers. The host then calls Initialize with a page name to
' rebuild that page's grid columns, and Load with the same name to fill it through a GridContext.
' Serialize writes the export file. LoadDocumentResource puts an embedded log document into the
' activity log browser.
Imports System.IO
Imports System.Reflection
Imports ExportWizard

Namespace ActivityLogExport
    Partial Public Class ActivityLogReport2
        Inherits AppHost.ExportTaskBase

        ''' <summary>
        ''' Shared across all instances and overwritten by every constructor call, so it holds the
        ''' task type of the most recently created report.
        ''' </summary>
        Public Shared m_taskType As String = String.Empty

        Private isLeftButtonDown As Boolean = False

        ''' <summary>
        ''' Builds every page and wires every handler before any page is initialized. Handlers are
        ''' attached before the matching SelectedIndex assignments, so those assignments can run
        ''' handlers during construction.
        ''' </summary>
        Public Sub New(ByVal newTaskName As String, ByVal newTaskType As String)
            MyBase.New()
            TaskName = newTaskName
            TaskType = newTaskType
            m_taskType = newTaskType
            ' Pages are appended to this list further down in display order: summary, source site,
            ' problematic documents, resolution tip, activity log.
            m_pageViews = New List(Of GridControls.ActivityPage)()
            m_summaryView = New GridControls.GridPage(Strings2.Summary())
            m_summaryView.Description = Strings2.TaskSummaryDescription()
            m_summaryView.BannerText = Strings2.SummaryBannerText()
            m_sourceSiteView = New GridControls.GridPage(Strings2.SourceSite())
            m_sourceSiteView.Description = Strings2.SourceSiteDescription()
            m_sourceSiteView.BannerText = Strings2.SourceSiteBannerText()
            m_sourceSiteView.FooterText = Strings2.SourceSiteFooterText()
            ' CType raises InvalidCastException if the page's content view is not a DataGridView,
            ' so this page must hold a grid.
            m_sourceSiteSummary = CType(m_sourceSiteView.ContentView, DataGridView)
            ' Double-click, key-down and mouse-up on the source site grid all go to handlers that
            ' treat them as grid navigation.
            AddHandler m_sourceSiteSummary.DoubleClick, AddressOf OnGridEntered
            AddHandler m_sourceSiteSummary.KeyDown, AddressOf OnGridKeyDown
            AddHandler m_sourceSiteSummary.MouseUp, AddressOf OnGridMouseDown
            m_resolutionTipView = New GridControls.ToolbarGridPage(Strings2.ResolutionTip())
            m_resolutionTipView.Description = Strings2.ResolutionTipDescription()
            m_resolutionTipView.BannerText = Strings2.ResolutionTipBannerText()
            m_resolutionTipBrowser = CType(m_resolutionTipView.ResolutionTipBrowserControl, WebBrowser)
            m_resolutionTipToggleButton = CType(m_resolutionTipView.ShowResolutionTipControl, ToolStripButton)
            AddHandler m_resolutionTipToggleButton.CheckedChanged, AddressOf ToggleDetailPanel
            m_resolutionTipViewFilter = CType(m_resolutionTipView.ViewFilterControl, ToolStripComboBox)
            m_resolutionTipFilter = CType(m_resolutionTipView.FilterControl, ToolStripComboBox)
            ' The handler is attached first so that setting the index just below, which moves it
            ' from -1 to 0, raises SelectedIndexChanged and applies the default sort choice. If
            ' the combo has no items, setting index 0 throws ArgumentOutOfRangeException.
            AddHandler m_resolutionTipFilter.SelectedIndexChanged, AddressOf ApplySortByChoice
            m_resolutionTipFilter.SelectedIndex = 0

            m_simpleViewButton = CType(m_resolutionTipView.SimpleViewControl, ToolStripButton)
            m_advancedViewButton = CType(m_resolutionTipView.AdvancedViewControl, ToolStripButton)
            ' Simple and advanced view buttons share one handler, so toggling either one
            ' recomputes column visibility.
            AddHandler m_simpleViewButton.CheckedChanged, AddressOf ApplyColumnVisibility
            AddHandler m_advancedViewButton.CheckedChanged, AddressOf ApplyColumnVisibility
            m_resolutionTipViewBy = CType(m_resolutionTipView.ViewByControl, ToolStripLabel)

            ' Fetches the same view-filter control again, then attaches its handler. Setting index
            ' 0 afterwards makes SetSummaryColumnsVisibility run once during construction.
            m_resolutionTipViewFilter = CType(m_resolutionTipView.ViewFilterControl, ToolStripComboBox)
            AddHandler m_resolutionTipViewFilter.SelectedIndexChanged, AddressOf SetSummaryColumnsVisibility
            m_resolutionTipViewFilter.SelectedIndex = 0

            m_problematicDocumentView = New GridControls.ToolbarGridPage(Strings2.ProblematicDocuments())
            m_problematicDocumentView.Description = Strings2.ProblematicDocumentDescription()
            m_problematicDocumentView.BannerText = Strings2.ProblematicDocumentBannerText()
            m_problematicDocumentBrowser = CType(m_problematicDocumentView.ResolutionTipBrowserControl, WebBrowser)
            m_problematicDocumentToggleButton = CType(m_problematicDocumentView.ShowResolutionTipControl, ToolStripButton)
            m_problematicDocumentGroupBy = CType(m_problematicDocumentView.GroupByControl, ToolStripLabel)
            m_problematicDocumentFilter = CType(m_problematicDocumentView.FilterControl, ToolStripComboBox)
            ' Attaching before setting index 0 makes SortByGroupChoice run for the initial
            ' problematic-documents grouping.
            AddHandler m_problematicDocumentFilter.SelectedIndexChanged, AddressOf SortByGroupChoice
            m_problematicDocumentFilter.SelectedIndex = 0

            m_errorButtonForProblematic = CType(m_problematicDocumentView.ErrorControl, ToolStripButton)
            ' The error, warning, resolved and ignored buttons of the problematic page all call
            ' RefreshGridWithFilters, so any toggle re-filters the grid using all four states.
            AddHandler m_errorButtonForProblematic.CheckedChanged, AddressOf RefreshGridWithFilters
            m_warningButtonForProblematic = CType(m_problematicDocumentView.WarningControl, ToolStripButton)
            AddHandler m_warningButtonForProblematic.CheckedChanged, AddressOf RefreshGridWithFilters
            m_resolvedButtonForProblematic = CType(m_problematicDocumentView.SuccessControl, ToolStripButton)
            AddHandler m_resolvedButtonForProblematic.CheckedChanged, AddressOf RefreshGridWithFilters
            m_ignoredButtonForProblematic = CType(m_problematicDocumentView.IgnoredControl, ToolStripButton)
            AddHandler m_ignoredButtonForProblematic.CheckedChanged, AddressOf RefreshGridWithFilters
            m_problematicDocumentViewFilter = CType(m_problematicDocumentView.ViewFilterControl, ToolStripComboBox)
            AddHandler m_problematicDocumentViewFilter.SelectedIndexChanged, AddressOf SetSecondaryColumnsByMode
            ' The filter already holds index 0 from above. Assigning the same value does not raise
            ' SelectedIndexChanged again.
            m_problematicDocumentFilter.SelectedIndex = 0

            m_errorButton = CType(m_resolutionTipView.ErrorControl, ToolStripButton)
            ' The resolution tip page's four state buttons share RefreshGridWithOptions, separate
            ' from the problematic page's handler.
            AddHandler m_errorButton.CheckedChanged, AddressOf RefreshGridWithOptions
            m_warningButton = CType(m_resolutionTipView.WarningControl, ToolStripButton)
            AddHandler m_warningButton.CheckedChanged, AddressOf RefreshGridWithOptions
            m_ignoreButton = CType(m_resolutionTipView.IgnoredControl, ToolStripButton)
            AddHandler m_ignoreButton.CheckedChanged, AddressOf RefreshGridWithOptions
            m_resolvedButton = CType(m_resolutionTipView.SuccessControl, ToolStripButton)
            AddHandler m_resolvedButton.CheckedChanged, AddressOf RefreshGridWithOptions
            m_resolutionTipGroupBy = CType(m_resolutionTipView.GroupByControl, ToolStripLabel)

            ' The activity log page is a browser page with no grid. Its content is supplied later
            ' by LoadDocumentResource.
            m_activityLogView = New GridControls.BrowserPage(Strings2.ActivityLog())
            m_activityLogView.Description = ""
            m_activityLogView.BannerText = Strings2.ActivityLogBannerText()
            m_pageViews.Add(m_summaryView)
            m_pageViews.Add(m_sourceSiteView)
            m_pageViews.Add(m_problematicDocumentView)
            m_pageViews.Add(m_resolutionTipView)
            m_pageViews.Add(m_activityLogView)
            ' Runs only after every page field has been assigned and added to the list.
            AppendSummary(True)
            AppendLog(True)
        End Sub

        ''' <summary>
        ''' Rebuilds the grid for the named page after the base setup runs. A name that matches no
        ''' Case does nothing beyond the base call. Each branch locks the grid by handle, clears
        ''' rows and columns, adds columns, then releases the lock.
        ''' </summary>
        Public Overrides Sub Initialize(ByVal pageViewName As String)
            MyBase.Initialize(pageViewName)
            Dim grdView As DataGridView
            Select Case pageViewName
                ' The Case values are runtime string calls, so the page name must match the
                ' localized page title exactly.
                Case Strings2.Summary()
                    grdView = CType(m_summaryView.ContentView, DataGridView)
                    ' The grid's handle is passed to the lock so that the clear-and-rebuild below
                    ' happens as one guarded change.
                    AppHost.GridHelper.gvLockNewControlAddRemoval(grdView.Handle)
                    grdView.Rows.Clear()
                    grdView.Columns.Clear()

                    ' The first argument is the column name. The indexer lookups below use that
                    ' name, not the header text.
                    grdView.Columns.Add(Strings2.Item(), Strings2.Item())
                    grdView.Columns.Add(Strings2.Description(), Strings2.Description())
                    grdView.Columns(Strings2.Item()).SortMode = DataGridViewColumnSortMode.NotSortable
                    grdView.Columns(Strings2.Description()).SortMode = DataGridViewColumnSortMode.NotSortable

                    ' Switching to Fill sizes the columns to the grid width once. Switching
                    ' straight back to None keeps those widths, but they no longer track resizes.
                    grdView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    grdView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

                    AppHost.GridHelper.gvUnLockNewControlAddRemoval(grdView)
                    grdView.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
                    ' Passing IntPtr.Zero ends the locked section started with the grid's handle.
                    AppHost.GridHelper.gvLockNewControlAddRemoval(IntPtr.Zero)
                Case Strings2.LibraryComparison()
                    grdView = CType(m_comparisonView.ContentView, DataGridView)
                    AppHost.GridHelper.gvLockNewControlAddRemoval(grdView.Handle)
                    grdView.Rows.Clear()
                    grdView.Columns.Clear()
                    grdView.Columns.Add(Strings2.Item(), Strings2.Item())
                    grdView.Columns.Add(Strings2.Category(), Strings2.Category())
                    grdView.Columns.Add(Strings2.Value(), Strings2.Value())
                    grdView.Columns(Strings2.Item()).SortMode = DataGridViewColumnSortMode.NotSortable
                    grdView.Columns(Strings2.Category()).SortMode = DataGridViewColumnSortMode.NotSortable
                    grdView.Columns(Strings2.Value()).SortMode = DataGridViewColumnSortMode.NotSortable

                    grdView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    grdView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    AppHost.GridHelper.gvUnLockNewControlAddRemoval(grdView)
                    grdView.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
                    AppHost.GridHelper.gvLockNewControlAddRemoval(IntPtr.Zero)

                Case Strings2.SourceSite()
                    grdView = CType(m_sourceSiteView.ContentView, DataGridView)
                    AppHost.GridHelper.gvLockNewControlAddRemoval(grdView.Handle)
                    grdView.Rows.Clear()
                    grdView.Columns.Clear()
                    grdView.Columns.Add(Strings2.Item(), Strings2.Item())
                    grdView.Columns.Add(Strings2.Category(), Strings2.Category())
                    grdView.Columns.Add(Strings2.Value(), Strings2.Value())
                    grdView.Columns.Add(Strings2.Notes(), Strings2.Notes())
                    grdView.Columns(Strings2.Item()).SortMode = DataGridViewColumnSortMode.NotSortable
                    grdView.Columns(Strings2.Category()).SortMode = DataGridViewColumnSortMode.NotSortable
                    grdView.Columns(Strings2.Value()).SortMode = DataGridViewColumnSortMode.NotSortable
                    grdView.Columns(Strings2.Notes()).SortMode = DataGridViewColumnSortMode.NotSortable

                    grdView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    grdView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    AppHost.GridHelper.gvUnLockNewControlAddRemoval(grdView)
                    grdView.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
                    AppHost.GridHelper.gvLockNewControlAddRemoval(IntPtr.Zero)

                Case Strings2.ProblematicDocuments()
                    grdView = CType(m_problematicDocumentView.ContentView, DataGridView)
                    AppHost.GridHelper.gvLockNewControlAddRemoval(grdView.Handle)
                    grdView.Rows.Clear()
                    grdView.Columns.Clear()
                    ' Columns are added with a name, a header and a value type. SourceReference
                    ' here and ItemReference below share the SiteLocation header, and only one of
                    ' them is shown at a time.
                    AddColumnViaInvoke(grdView, Strings2.SourceReference(), Strings2.SiteLocation(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.Category(), Strings2.SitePath(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.ItemReferenceBefore(), Strings2.ItemReferenceBeforeHeader(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.TargetPathBefore(), Strings2.TargetPathBeforeHeader(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.ItemReference(), Strings2.SiteLocation(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.TargetPath(), Strings2.TargetPathHeader(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.DocumentLibraries(), Strings2.DocumentLibrariesHeader(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.CountBefore(), Strings2.CountBeforeHeader(), GetType(Double))
                    AddColumnViaInvoke(grdView, Strings2.CountAfter(), Strings2.CountAfterHeader(), GetType(Double))
                    AddColumnViaInvoke(grdView, Strings2.ItemName(), Strings2.ItemName(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.Notes(), Strings2.Notes(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.Modified(), Strings2.ModifiedDate(), GetType(DateTime))

                    m_problematicDocumentFilter.Visible = True
                    m_problematicDocumentGroupBy.Visible = True
                    ' With filter index 0 the item reference column shows and the source reference
                    ' column hides, otherwise the reverse. Because both use the same header, the
                    ' user sees one location column whose source changes with the filter.
                    If m_problematicDocumentFilter.SelectedIndex = 0 Then
                        grdView.Columns(Strings2.SourceReference()).Visible = False
                        grdView.Columns(Strings2.ItemReference()).Visible = True
                    Else
                        grdView.Columns(Strings2.SourceReference()).Visible = True
                        grdView.Columns(Strings2.ItemReference()).Visible = False
                    End If

                    ' The tip browser, its toggle, and the ignored and resolved buttons are hidden
                    ' on this page. Only the error and warning buttons stay available.
                    m_problematicDocumentBrowser.Visible = False
                    m_problematicDocumentToggleButton.Visible = False
                    m_ignoredButtonForProblematic.Visible = False
                    m_resolvedButtonForProblematic.Visible = False
                    ' Setting index 1 raises SetSecondaryColumnsByMode whenever the previous index
                    ' differed, so the secondary columns follow that mode after every rebuild.
                    m_problematicDocumentViewFilter.SelectedIndex = 1
                    AppHost.GridHelper.gvLockNewControlAddRemoval(IntPtr.Zero)

                Case Strings2.ResolutionTip()
                    grdView = CType(m_resolutionTipView.ContentView, DataGridView)
                    AppHost.GridHelper.gvLockNewControlAddRemoval(grdView.Handle)
                    grdView.Rows.Clear()
                    grdView.Columns.Clear()

                    ' Uses the same column set as the problematic documents page, plus one extra
                    ' Items count column (13 columns against 12).
                    AddColumnViaInvoke(grdView, Strings2.SourceReference(), Strings2.SiteLocation(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.Category(), Strings2.SitePath(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.ItemReferenceBefore(), Strings2.ItemReferenceBeforeHeader(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.TargetPathBefore(), Strings2.TargetPathBeforeHeader(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.ItemReference(), Strings2.SiteLocation(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.TargetPath(), Strings2.TargetPathHeader(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.DocumentLibraries(), Strings2.DocumentLibrariesHeader(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.CountBefore(), Strings2.CountBeforeHeader(), GetType(Double))
                    AddColumnViaInvoke(grdView, Strings2.CountAfter(), Strings2.CountAfterHeader(), GetType(Double))
                    AddColumnViaInvoke(grdView, Strings2.Items(), Strings2.ItemsCount(), GetType(Double))
                    AddColumnViaInvoke(grdView, Strings2.ItemName(), Strings2.ItemName(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.Notes(), Strings2.Notes(), GetType(String))
                    AddColumnViaInvoke(grdView, Strings2.Modified(), Strings2.ModifiedDate(), GetType(DateTime))

                    m_resolutionTipFilter.Visible = True

                    m_resolutionTipGroupBy.Visible = True
                    ' Visibility is chosen from the current filter index before the index is reset
                    ' below. The filter's own handler then runs only if the index was not already
                    ' 0.
                    If m_resolutionTipFilter.SelectedIndex = 0 Then
                        grdView.Columns(Strings2.SourceReference()).Visible = False
                        grdView.Columns(Strings2.ItemReference()).Visible = True
                    Else
                        grdView.Columns(Strings2.SourceReference()).Visible = True
                        grdView.Columns(Strings2.ItemReference()).Visible = False
                    End If

                    m_resolutionTipFilter.SelectedIndex = 0
                    ' Index 1 raises SetSummaryColumnsVisibility whenever it changes the
                    ' selection.
                    m_resolutionTipViewFilter.SelectedIndex = 1

                    m_resolutionTipToggleButton.Visible = False
                    ' The toggle button is hidden, but the browser's visibility still follows its
                    ' last checked state.
                    m_resolutionTipBrowser.Visible = m_resolutionTipToggleButton.Checked
                    ' Clears any tip left from an earlier load so a rebuilt page does not show a
                    ' stale tip.
                    m_resolutionTipBrowser.DocumentText = Nothing
                    ' Puts the grid above the browser in the z-order when the two overlap.
                    grdView.BringToFront()

                    AppHost.GridHelper.gvLockNewControlAddRemoval(IntPtr.Zero)

            End Select

        End Sub

        ''' <summary>
        ''' Fills the named page. Every grid page gets a GridContext built from this report, its
        ''' grid and a load message. The activity log page is filled from an embedded resource
        ''' instead.
        ''' </summary>
        Public Overrides Sub Load(ByVal pageViewName As String)
            ' Cleared on every Load, whatever the page, so resolution tip data appended during an
            ' earlier load is not treated as already present.
            resolvedProblematicDocumentsAppendedInResolutionTip = False
            Select Case pageViewName
                Case Strings2.Summary()
                    Dim intOpt As New GridContext(Me, CType(m_summaryView.ContentView, DataGridView), Strings2.SummaryLoadMessage())
                    GenerateExportReport(intOpt)
                Case Strings2.LibraryComparison()
                    Dim intOpt As New GridContext(Me, CType(m_comparisonView.ContentView, DataGridView), Strings2.LibraryComparisonLoadMessage())
                    ExportLibraryComparison(intOpt)
                Case Strings2.SourceSite()
                    Dim intOpt As New GridContext(Me, CType(m_sourceSiteView.ContentView, DataGridView), Strings2.SourceSiteLoadMessage())
                    ExportActivityLog(intOpt)
                Case Strings2.ResolutionTip()
                    Dim intOpt As New GridContext(Me, CType(m_resolutionTipView.ContentView, DataGridView), Strings2.ResolutionTipLoadMessage())
                    ' The resolution tip page is generated with all four boolean options set to
                    ' True.
                    GenerateReport(intOpt, True, True, True, True)

                Case Strings2.ProblematicDocuments()
                    Dim intOpt As New GridContext(Me, CType(m_problematicDocumentView.ContentView, DataGridView), Strings2.ProblematicDocumentLoadMessage())
                    ' The problematic documents page loads with both filter flags set to True.
                    LoadFilteredRows(intOpt, True, True)
                Case Strings2.ActivityLog()
                    LoadDocumentResource()
            End Select
        End Sub

        ''' <summary>
        ''' Runs the base serialization first, then writes the export database to the same file
        ''' name.
        ''' </summary>
        Public Overrides Sub Serialize(ByVal pageViewName As String, ByVal fileName As String)
            MyBase.Serialize(pageViewName, fileName)
            BuildExportDatabase(fileName)
        End Sub

        ''' <summary>
        ''' Maps the flag to the word used in result text: True gives Only, False gives Except.
        ''' </summary>
        Private Function GetResultText(ByVal includeOnly As Boolean) As String
            If includeOnly Then
                Return Strings2.Only()
            End If
            Return Strings2.Except()
        End Function


        ''' <summary>
        ''' Reports 0 percent, builds the task report into the task log browser, then reports 100
        ''' percent. No intermediate progress is reported during the build.
        ''' </summary>
        Private Sub RunTaskExport()
            ProgressReporter.ReportProgress(Strings2.FillingActivityLog(), 0)

            ' The report path is ActivityLogPath joined directly to the resource path string, with
            ' no separator added, so one of the two must supply it.
            Dim reportBuilder As New TaskReportBuilder(Me.TaskName, Me.TaskType, DirectCast(Me.m_taskLogView.ContentView, WebBrowser), ActivityLogPath & Strings2.ActivityLogUNCFilePath())
            reportBuilder.BuildReport()

            ProgressReporter.ReportProgress(Strings2.FillingActivityLog(), 100)

        End Sub


        ''' <summary>
        ''' Shows the embedded activity log page in the browser. The stream is either handed to the
        ''' browser or closed in Finally, never both.
        ''' </summary>
        Private Sub LoadDocumentResource()
            Dim browser As WebBrowser = Nothing
            Dim stream As Stream = Nothing
            Try
                browser = CType(m_activityLogView.ContentView, WebBrowser)

                ' Simulation tasks get their own embedded page. Contains is case-sensitive, so
                ' TaskType must include the Simulation text exactly. A Nothing TaskType throws
                ' here and ends in the Catch branch.
                If Not TaskType.Contains(Strings2.Simulation()) Then
                    ' GetManifestResourceStream returns Nothing when no resource has this name,
                    ' which leads to the not-found message below.
                    stream = Assembly.GetExecutingAssembly.GetManifestResourceStream(Strings2.ActivityLogResourceName())
                Else
                    stream = Assembly.GetExecutingAssembly.GetManifestResourceStream(Strings2.ActivityLogSimulationResourceName())
                End If

                If Not stream Is Nothing Then
                    browser.DocumentStream = stream
                    ' The browser reads the stream after navigation and owns it from here.
                    stream = Nothing
                Else
                    ' Shown when neither embedded resource exists under the expected name.
                    browser.DocumentText = Strings2.LogResourceNotFoundMessage()
                End If
            Catch ex As Exception
                ' The error page text is built from the prefix, the exception message and the
                ' suffix, and the exception is also written to the module log.
                browser.DocumentText = Strings2.FailedToLoadLogMessage() & ex.Message & Strings2.FailedToLoadLogSuffix()
                Logging.LogManager.GetLogger().WriteToLog(Strings2.ModuleName(), Strings2.LoadActivityLog(), ex)
            Finally
                ' The Finally block runs on both success and failure, so the stream is closed on
                ' every path where the browser has not taken it.
                If Not stream Is Nothing Then
                    ' Close and then Dispose both release the stream. Clearing the variable
                    ' afterwards makes the release happen once.
                    stream.Close()
                    stream.Dispose()
                    stream = Nothing
                End If
            End Try
        End Sub

    End Class

End Namespace
