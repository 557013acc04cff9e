' Builds a multi-page report viewer over one task's activity log and rebuilds each page's grid
' columns on demand. The constructor loads the task settings from a path built from
' ActivityLogPath, creates every page, pulls out each page's child controls, wires their events
' and appends the pages to viewerPages. Initialize(pageViewName) then reloads the settings and
' clears and repopulates the columns of the page whose name matches. Most layouts depend on
' FileOptions.ExportPhysicalFile, so the settings object is the main shared state. The constructor
' must run first, because Initialize reads the page and control fields that only the constructor
' assigns.
Imports App.Export.Forms

Namespace ActivityReports

    Public Class ActivityLogReport
        Inherits AppEnvironment.ReportBase

        Private totalCount As Long = 0
        Private parentPath As String = String.Empty
        ''' <summary>
        ''' Field initializers run before the constructor body, so this value is read from
        ''' ReportStrings once, when the object is created.
        ''' </summary>
        Private pageSize As Integer = ReportStrings.dfa()
        Private decrementAfterRead As Boolean = False
        Private currentPath As String = String.Empty
        Private currentFilter As String = String.Empty
        Private currentIndex As Integer = 0
        Private currentName As String = String.Empty
        ''' <summary>
        ''' Starts at -1 instead of the 0 used by the other counters, so it is set apart from any
        ''' index a zero-based count can reach.
        ''' </summary>
        Private currentLevel As Integer = -1
        Private currentSite As String = String.Empty
        Private isLoading As Boolean = False
        Private pathParts As String() = Nothing
        Private rowIndex As Integer = 0
        Private currentUrl As String = String.Empty
        ''' <summary>
        ''' Nullable, so Nothing can mean no run time has been recorded yet, separate from any real
        ''' DateTime.
        ''' </summary>
        Private lastRunTime As DateTime? = Nothing
        Private groupName As String = ""
        Private showErrors As Boolean = True
        Private showWarnings As Boolean = True
        Dim statusText As String = ""
        Dim xmlDocument As System.Xml.XmlDocument = Nothing

        ''' <summary>
        ''' Loaded in the constructor and loaded again on every Initialize call. It may be Nothing,
        ''' and every read of FileOptions below checks for that first.
        ''' </summary>
        Dim taskSettings As Pelvera.SPListX.Exporting.Model.TaskSettings

        ''' <summary>
        ''' Page objects and the controls taken from them in the constructor. All AddHandler calls
        ''' happen there, so Initialize only rebuilds columns and never wires events again.
        ''' </summary>
        Private summaryPage As ReportPages.BannerGridPage
        Private summaryGrid As System.Windows.Forms.DataGridView
        Private settingsPage As ReportPages.BannerGridPage
        Private contentGrid As System.Windows.Forms.DataGridView
        Private activityLogPage As ReportPages.FilterGridPage
        Private activityLogTree As ExportControls.ContentTree
        Private activityTipBrowser As System.Windows.Forms.WebBrowser
        Private activityTipButton As System.Windows.Forms.ToolStripButton
        Private activityFilterCombo As System.Windows.Forms.ToolStripComboBox
        Private activityErrorButton As System.Windows.Forms.ToolStripButton
        Private activityWarningButton As System.Windows.Forms.ToolStripButton
        Private activityIgnoredButton As System.Windows.Forms.ToolStripButton
        Private activitySuccessButton As System.Windows.Forms.ToolStripButton
        Private activityGroupByLabel As System.Windows.Forms.ToolStripLabel

        Private errorSummaryPage As ReportPages.BannerGridPage
        Private exportPage As ReportPages.FilterGridPage
        Private exportStatusStrip As System.Windows.Forms.ToolStrip
        Private exportTipBrowser As System.Windows.Forms.WebBrowser
        Private exportTipButton As System.Windows.Forms.ToolStripButton

        Private fileSummaryPage As ReportPages.BannerGridPage
        Private catalogPage As ReportPages.FilterGridPage
        Private catalogTipBrowser As System.Windows.Forms.WebBrowser
        Private catalogTipButton As System.Windows.Forms.ToolStripButton
        Private catalogGroupByLabel As System.Windows.Forms.ToolStripLabel
        Private catalogFilterCombo As System.Windows.Forms.ToolStripComboBox
        Private catalogErrorButton As System.Windows.Forms.ToolStripButton
        Private catalogWarningButton As System.Windows.Forms.ToolStripButton
        Private catalogSuccessButton As System.Windows.Forms.ToolStripButton
        Private catalogIgnoredButton As System.Windows.Forms.ToolStripButton

        Dim reportPage As ReportPages.BrowserPage
        Dim finishPage As ReportPages.BrowserPage

        ''' <summary>
        ''' The order matters: TaskName, TaskType and ActivityLogPath must be set before the
        ''' settings load, and viewerPages is filled last, after every page exists.
        ''' </summary>
        Public Sub New(ByVal newTaskName As String, ByVal newTaskType As String, ByVal logPath As String)
            TaskName = newTaskName
            TaskType = newTaskType
            ActivityLogPath = logPath

            ' The settings path is plain string concatenation of ActivityLogPath and
            ' ReportStrings.cur(), with no separator added. The result decides below whether the
            ' file summary page is added.
            taskSettings = Pelvera.SPListX.Exporting.Model.TaskSettings.__n7c6805c69d6f2747d1d935f8(TaskName, TaskType, ActivityLogPath & ReportStrings.cur())

            viewerPages = New System.Collections.Generic.List(Of ReportPages.ContentTreeForm)()

            summaryPage = New ReportPages.BannerGridPage(ReportStrings.crx())
            summaryPage.Description = ReportStrings.dfb()
            summaryPage.BannerText = ReportStrings.dfc()
            ' CType throws if ContentView is not a DataGridView, so these pages must expose a grid
            ' as their content view.
            summaryGrid = CType(summaryPage.ContentView, System.Windows.Forms.DataGridView)
            ' The summary and settings grids react to Click and MouseDown, while the activity log
            ' grid below reacts to CellContentClick and KeyDown.
            AddHandler summaryGrid.Click, New System.EventHandler(AddressOf Me.OpenLinkOnClick)
            AddHandler summaryGrid.MouseDown, New System.Windows.Forms.MouseEventHandler(AddressOf Me.TrackLeftButtonDown)

            settingsPage = New ReportPages.BannerGridPage(ReportStrings.crv())
            settingsPage.Description = ReportStrings.dfd()
            settingsPage.BannerText = ReportStrings.dfe()
            settingsPage.FooterText = ReportStrings.dff()
            contentGrid = CType(settingsPage.ContentView, System.Windows.Forms.DataGridView)
            AddHandler contentGrid.Click, New System.EventHandler(AddressOf Me.OpenLinkOnClick)
            AddHandler contentGrid.MouseDown, New System.Windows.Forms.MouseEventHandler(AddressOf Me.TrackLeftButtonDown)

            activityLogPage = New ReportPages.FilterGridPage(ReportStrings.crt())
            activityLogPage.Description = ReportStrings.dfg()
            activityLogPage.BannerText = ReportStrings.dfh()
            ' contentGrid is reused here. After this line it holds the activity log page's grid.
            contentGrid = CType(activityLogPage.ContentView, System.Windows.Forms.DataGridView)
            AddHandler contentGrid.CellContentClick, New System.Windows.Forms.DataGridViewCellEventHandler(AddressOf Me.OpenLinkCellOnClick)
            AddHandler contentGrid.KeyDown, New System.Windows.Forms.KeyEventHandler(AddressOf Me.OpenLinkOnEnterKey)
            activityLogTree = CType(activityLogPage.ContentTreeView, ExportControls.ContentTree)
            ' The tree takes its callbacks through setter methods rather than events. Expanding,
            ' export and finish each get one delegate.
            activityLogTree.SetExpandingHandler(New ExportControls.BandExpandingHandler(AddressOf Me.StartReportOnBandChange))
            activityLogTree.SetExportHandler(New ExportControls.ExportHookHandler(AddressOf Me.IgnoreExportEvent))
            activityLogTree.SetFinishedHandler(New ExportControls.TreeFinishedHandler(AddressOf Me.ResetCursorOnFinish))
            ' The cast to DataGridView relies on ContentTree deriving from it, which lets the
            ' tree's link cells raise CellContentClick like a plain grid's.
            AddHandler CType(activityLogTree, DataGridView).CellContentClick, New System.Windows.Forms.DataGridViewCellEventHandler(AddressOf Me.OpenLinkCellFromReportGrid)

            activityTipBrowser = activityLogPage.ResolutionTipBrowserControl
            activityTipButton = activityLogPage.ShowResolutionTipControl
            AddHandler activityTipButton.CheckedChanged, New System.EventHandler(AddressOf Me.OnPhysicalExportToggled)
            activityFilterCombo = activityLogPage.FilterControl
            AddHandler activityFilterCombo.SelectedIndexChanged, New System.EventHandler(AddressOf Me.UpdateColumnSorting)
            ' The handler is attached first, so this assignment raises SelectedIndexChanged
            ' whenever the index actually changes. UpdateColumnSorting therefore runs here, before
            ' the later pages are built. Index 0 is also what the column visibility checks in
            ' RebuildExportGrid treat as the default.
            activityFilterCombo.SelectedIndex = 0
            activityErrorButton = activityLogPage.ErrorControl
            ' All four status toggle buttons on the activity log page share the one handler.
            AddHandler activityErrorButton.CheckedChanged, New System.EventHandler(AddressOf Me.ExportCurrentView)
            activityWarningButton = activityLogPage.WarningControl
            AddHandler activityWarningButton.CheckedChanged, New System.EventHandler(AddressOf Me.ExportCurrentView)
            activityIgnoredButton = activityLogPage.IgnoredControl
            AddHandler activityIgnoredButton.CheckedChanged, New System.EventHandler(AddressOf Me.ExportCurrentView)
            activitySuccessButton = activityLogPage.SuccessControl
            AddHandler activitySuccessButton.CheckedChanged, New System.EventHandler(AddressOf Me.ExportCurrentView)
            activityGroupByLabel = activityLogPage.GroupByControl

            errorSummaryPage = New ReportPages.BannerGridPage(ReportStrings.crh())
            errorSummaryPage.Description = ReportStrings.dfi()
            errorSummaryPage.BannerText = ReportStrings.dfj()

            exportPage = New ReportPages.FilterGridPage(ReportStrings.cum())
            exportPage.Description = ReportStrings.dfk()
            exportPage.BannerText = ReportStrings.dfl()
            ' The export page's status strip and tip controls are stored but not wired. Initialize
            ' hides all three.
            exportStatusStrip = exportPage.StatusControl
            exportTipBrowser = exportPage.ResolutionTipBrowserControl
            exportTipButton = exportPage.ShowResolutionTipControl

            fileSummaryPage = New ReportPages.BannerGridPage(ReportStrings.cul())
            fileSummaryPage.Description = ReportStrings.dfm()
            fileSummaryPage.BannerText = ReportStrings.dfn()
            ' Shares its footer string with settingsPage.
            fileSummaryPage.FooterText = ReportStrings.dff()

            catalogPage = New ReportPages.FilterGridPage(ReportStrings.crr())
            catalogPage.Description = ReportStrings.dfo()
            catalogPage.BannerText = ReportStrings.dfp()
            catalogTipBrowser = catalogPage.ResolutionTipBrowserControl
            catalogTipButton = catalogPage.ShowResolutionTipControl
            catalogGroupByLabel = catalogPage.GroupByControl
            catalogFilterCombo = catalogPage.FilterControl
            AddHandler catalogFilterCombo.SelectedIndexChanged, New System.EventHandler(AddressOf Me.UpdateSecondaryColumnSorting)
            ' As on the activity page, the handler is attached before the index is set, so
            ' UpdateSecondaryColumnSorting runs now if the index changes. Initialize reads this
            ' index when it lays out the catalog grid.
            catalogFilterCombo.SelectedIndex = 0
            catalogErrorButton = catalogPage.ErrorControl
            ' The catalog page's four status toggles share StartGridExport, much as the activity
            ' page's toggles share one handler.
            AddHandler catalogErrorButton.CheckedChanged, New System.EventHandler(AddressOf Me.StartGridExport)
            catalogWarningButton = catalogPage.WarningControl
            AddHandler catalogWarningButton.CheckedChanged, New System.EventHandler(AddressOf Me.StartGridExport)
            catalogSuccessButton = catalogPage.SuccessControl
            AddHandler catalogSuccessButton.CheckedChanged, New System.EventHandler(AddressOf Me.StartGridExport)
            catalogIgnoredButton = catalogPage.IgnoredControl
            AddHandler catalogIgnoredButton.CheckedChanged, New System.EventHandler(AddressOf Me.StartGridExport)

            reportPage = New ReportPages.BrowserPage(ReportStrings.cup())
            reportPage.Description = ReportStrings.dfq()
            ' Only the report browser's Navigating event is handled. The finish page's browser
            ' gets no handler.
            AddHandler CType(reportPage.ContentView, System.Windows.Forms.WebBrowser).Navigating, New System.Windows.Forms.WebBrowserNavigatingEventHandler(AddressOf Me.ReportBrowser_Navigating)

            finishPage = New ReportPages.BrowserPage(ReportStrings.cun())
            finishPage.Description = ""

            ' Pages are appended in viewer order. With physical export on, the list holds nine
            ' pages, with fileSummaryPage between exportPage and catalogPage. Otherwise it holds
            ' eight.
            viewerPages.Add(summaryPage)
            viewerPages.Add(settingsPage)
            viewerPages.Add(exportPage)

            ' A settings load that returns Nothing is treated like ExportPhysicalFile being off,
            ' so the file summary page is left out. The check runs only once, here, and a later
            ' reload in Initialize does not add or remove the page.
            If taskSettings IsNot Nothing Then
                If taskSettings.FileOptions.ExportPhysicalFile Then
                    viewerPages.Add(fileSummaryPage)
                End If
            End If

            viewerPages.Add(catalogPage)
            viewerPages.Add(activityLogPage)
            viewerPages.Add(errorSummaryPage)
            viewerPages.Add(reportPage)
            viewerPages.Add(finishPage)

            EnableSave(True)
            EnableLogFolder(True)
        End Sub

        ''' <summary>
        ''' After the base call and the settings reload, the matching case clears the named page's
        ''' grid and adds its columns again. A name that matches no case changes nothing beyond
        ''' those two steps. The activity log page has two cases: crt builds its tree view and deo
        ''' builds its plain grid view.
        ''' </summary>
        Public Overrides Sub Initialize(ByVal pageViewName As String)
            MyBase.Initialize(pageViewName)
            ' Settings are reloaded on every call, so the column layout follows the current
            ' settings rather than those read in the constructor. Every case except the report
            ' page reads FileOptions, and a load that returns Nothing is treated as no physical export.
            taskSettings = Pelvera.SPListX.Exporting.Model.TaskSettings.__n7c6805c69d6f2747d1d935f8(TaskName, TaskType, ActivityLogPath & ReportStrings.cur())
            Select Case pageViewName
                Case ReportStrings.crx()
                    Dim grid As DataGridView = CType(summaryPage.ContentView, System.Windows.Forms.DataGridView)
                    ' Each grid case calls LockWindowPainting with the grid's handle, changes the
                    ' columns, then calls it again with IntPtr.Zero. The column rebuild sits
                    ' between these two calls.
                    AppEnvironment.NativeHandles.LockWindowPainting(grid.Handle)
                    grid.Rows.Clear()
                    grid.Columns.Clear()
                    grid.Columns.Add(ReportStrings.crf(), ReportStrings.crf())
                    grid.Columns.Add(ReportStrings.cru(), ReportStrings.cru())
                    ' Summary rows are shown in the order they are added, because neither column
                    ' can be sorted by clicking its header.
                    grid.Columns(ReportStrings.crf()).SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
                    grid.Columns(ReportStrings.cru()).SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
                    ' Setting Fill and then None lets Fill spread the columns across the width
                    ' once. Those widths then stay as fixed widths that FitGridColumns and the
                    ' user can change.
                    grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
                    grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.None
                    AppEnvironment.NativeHandles.FitGridColumns(grid)
                    grid.BackgroundColor = System.Drawing.Color.FromKnownColor(KnownColor.Window)
                    AppEnvironment.NativeHandles.LockWindowPainting(System.IntPtr.Zero)

                Case ReportStrings.crv()
                    Dim grid As DataGridView = CType(settingsPage.ContentView, System.Windows.Forms.DataGridView)
                    AppEnvironment.NativeHandles.LockWindowPainting(grid.Handle)
                    grid.Rows.Clear()
                    grid.Columns.Clear()
                    grid.Columns.Add(ReportStrings.crf(), ReportStrings.crf())
                    grid.Columns.Add(ReportStrings.cru(), ReportStrings.cru())
                    ' Same two-column layout as the summary grid, with a third column added.
                    grid.Columns.Add(ReportStrings.Ο(), ReportStrings.Ο())
                    grid.Columns(ReportStrings.crf()).SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
                    grid.Columns(ReportStrings.cru()).SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
                    grid.Columns(ReportStrings.Ο()).SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
                    grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
                    grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.None
                    AppEnvironment.NativeHandles.FitGridColumns(grid)
                    grid.BackgroundColor = System.Drawing.Color.FromKnownColor(KnownColor.Window)
                    AppEnvironment.NativeHandles.LockWindowPainting(System.IntPtr.Zero)

                Case ReportStrings.crr()
                    Dim grid As DataGridView = CType(catalogPage.ContentView, System.Windows.Forms.DataGridView)
                    ' Only the catalog and export grids are set to DockStyle.Fill here.
                    grid.Dock = DockStyle.Fill
                    AppEnvironment.NativeHandles.LockWindowPainting(grid.Handle)
                    grid.Rows.Clear()
                    grid.Columns.Clear()
                    ' AndAlso stops at a Nothing result before FileOptions is read. The physical
                    ' layout adds four leading columns where the other layout adds two.
                    If taskSettings IsNot Nothing AndAlso taskSettings.FileOptions.ExportPhysicalFile = True Then
                        AddPlainColumn(grid, ReportStrings.cwm(), ReportStrings.crl(), GetType(String))
                        AddPlainColumn(grid, ReportStrings.cwo(), ReportStrings.crg(), GetType(String))
                        AddPlainColumn(grid, ReportStrings.Ι(), ReportStrings.crk(), GetType(String))
                        ' cwm and cwn share the header crl, so the filter combo below decides
                        ' which of the two same-titled columns shows.
                        AddPlainColumn(grid, ReportStrings.cwn(), ReportStrings.crl(), GetType(String))

                        ' Example: with physical export and SelectedIndex 0, cwm is hidden and cwn
                        ' shown, so 7 of the 8 columns are visible. Any other index shows cwm and
                        ' hides cwn instead.
                        If catalogFilterCombo.SelectedIndex = 0 Then
                            grid.Columns.Item(ReportStrings.cwm()).Visible = False
                            grid.Columns.Item(ReportStrings.cwn()).Visible = True
                        Else
                            grid.Columns.Item(ReportStrings.cwm()).Visible = True
                            grid.Columns.Item(ReportStrings.cwn()).Visible = False
                        End If
                    Else
                        AddPlainColumn(grid, ReportStrings.cwo(), ReportStrings.crg(), GetType(String))
                        AddPlainColumn(grid, ReportStrings.Ι(), ReportStrings.crk(), GetType(String))
                    End If
                    ' The four trailing columns are common to both layouts. They are typed Double,
                    ' String, String and DateTime, so a physical catalog has 8 columns and a
                    ' non-physical one has 6.
                    AddPlainColumn(grid, ReportStrings.Κ(), ReportStrings.crm(), GetType(Double))
                    AddPlainColumn(grid, ReportStrings.Μ(), ReportStrings.Μ(), GetType(String))
                    AddPlainColumn(grid, ReportStrings.Ο(), ReportStrings.Ο(), GetType(String))
                    AddPlainColumn(grid, ReportStrings.Π(), ReportStrings.cro(), GetType(DateTime))
                    ' The catalog page never shows the resolution tip. Together with the two lines
                    ' below, it keeps only the error and warning toggles visible.
                    catalogTipBrowser.Visible = False
                    catalogTipButton.Visible = False
                    AppEnvironment.NativeHandles.LockWindowPainting(System.IntPtr.Zero)
                    catalogIgnoredButton.Visible = False
                    catalogSuccessButton.Visible = False

                Case ReportStrings.crt()
                    Dim treeGrid As ExportControls.ContentTree = CType(activityLogPage.ContentTreeView, ExportControls.ContentTree)
                    ' The tree uses LockGridPainting, not the window-handle call, and its rows are
                    ' cleared through GetTreeRows() instead of Rows.
                    AppEnvironment.NativeHandles.LockGridPainting(treeGrid)
                    treeGrid.GetTreeRows().Clear()
                    treeGrid.Columns.Clear()

                    If taskSettings IsNot Nothing AndAlso taskSettings.FileOptions.ExportPhysicalFile = True Then
                        ' The first column is a TreeColumn sized to its displayed cells. Its
                        ' header is des in the physical layout and cwo otherwise.
                        Dim nameColumn As New ExportControls.TreeColumn()
                        nameColumn.Name = ReportStrings.cwo()
                        nameColumn.HeaderText = ReportStrings.des()
                        nameColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                        treeGrid.Columns.Add(nameColumn)

                        treeGrid.Columns.Add(ReportStrings.dat(), ReportStrings.dat())
                        treeGrid.Columns.Add(ReportStrings.det(), ReportStrings.det())
                        ' deu here and czl below both use the header dev, so the physical layout
                        ' shows two columns titled the same way.
                        treeGrid.Columns.Add(ReportStrings.deu(), ReportStrings.dev())
                        treeGrid.Columns.Add(ReportStrings.Κ(), ReportStrings.Κ())
                        Dim linkColumn As DataGridViewLinkColumn = New System.Windows.Forms.DataGridViewLinkColumn()
                        linkColumn.Name = ReportStrings.cwn()
                        linkColumn.HeaderText = ReportStrings.dew()
                        treeGrid.Columns.Add(linkColumn)

                        ' The physical branch ends with 7 columns: the tree column, four text
                        ' columns, the cwn link column and dex. The other branch ends with 4.
                        treeGrid.Columns.Add(ReportStrings.dex(), ReportStrings.dex())
                    Else
                        Dim nameColumn As New ExportControls.TreeColumn()
                        nameColumn.Name = ReportStrings.cwo()
                        nameColumn.HeaderText = ReportStrings.cwo()
                        nameColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                        treeGrid.Columns.Add(nameColumn)
                        treeGrid.Columns.Add(ReportStrings.dat(), ReportStrings.dat())
                        treeGrid.Columns.Add(ReportStrings.det(), ReportStrings.det())
                        treeGrid.Columns.Add(ReportStrings.Κ(), ReportStrings.Κ())
                    End If

                    ' Added in both layouts. With the three AddTreeGridColumn calls below, this
                    ' gives 14 columns in total with physical export and 11 without.
                    treeGrid.Columns.Add(ReportStrings.czl(), ReportStrings.dev())
                    treeGrid.Columns.Add(ReportStrings.Μ(), ReportStrings.Μ())
                    treeGrid.Columns.Add(ReportStrings.Ο(), ReportStrings.Ο())
                    treeGrid.Columns.Add(ReportStrings.Π(), ReportStrings.cro())

                    ' These three go through AddTreeGridColumn with False as the last argument,
                    ' unlike the Columns.Add calls above.
                    AddTreeGridColumn(treeGrid, ReportStrings.Ώ(), ReportStrings.Ώ(), GetType(String), False)
                    AddTreeGridColumn(treeGrid, ReportStrings.dey(), ReportStrings.dey(), GetType(String), False)
                    AddTreeGridColumn(treeGrid, ReportStrings.dez(), ReportStrings.dez(), GetType(String), False)

                    'Showing resolution
                    activityTipBrowser.Visible = activityTipButton.Checked
                    ' Clearing DocumentText drops tip text left from an earlier selection.
                    ' Visibility follows the toggle's Checked state, so a checked button shows an
                    ' empty browser until new text is set.
                    activityTipBrowser.DocumentText = Nothing

                    ' Runs after every column exists, so all 11 or 14 columns are fitted.
                    AppEnvironment.NativeHandles.FitGridColumns(treeGrid)

                ' Plain-grid view of the activity log page. Unlike RebuildExportGrid, it has no
                ' leading cwm column and does not touch the filter combo or group-by label.
                Case ReportStrings.deo()
                    Dim grid As DataGridView = CType(activityLogPage.ContentView, System.Windows.Forms.DataGridView)
                    AppEnvironment.NativeHandles.LockWindowPainting(grid.Handle)
                    grid.Rows.Clear()
                    grid.Columns.Clear()
                    If taskSettings IsNot Nothing AndAlso taskSettings.FileOptions.ExportPhysicalFile = True Then
                        AddPlainColumn(grid, ReportStrings.cwo(), ReportStrings.crg(), GetType(String))
                        AddPlainColumn(grid, ReportStrings.Ι(), ReportStrings.crk(), GetType(String))
                        ' Here cwn is a link column added with AddLinkGridColumn, not a plain one.
                        AddLinkGridColumn(grid, ReportStrings.cwn(), ReportStrings.crl(), GetType(String))
                    Else
                        AddPlainColumn(grid, ReportStrings.cwo(), ReportStrings.crg(), GetType(String))
                        AddPlainColumn(grid, ReportStrings.Ι(), ReportStrings.crk(), GetType(String))
                    End If
                    AddPlainColumn(grid, ReportStrings.Κ(), ReportStrings.crm(), GetType(Double))
                    ' cxa is a second Double column. This grid has it, but the catalog and export
                    ' grids do not.
                    AddPlainColumn(grid, ReportStrings.cxa(), ReportStrings.crn(), GetType(Double))
                    AddPlainColumn(grid, ReportStrings.Μ(), ReportStrings.Μ(), GetType(String))
                    AddPlainColumn(grid, ReportStrings.Ο(), ReportStrings.Ο(), GetType(String))
                    AddPlainColumn(grid, ReportStrings.Π(), ReportStrings.cro(), GetType(DateTime))

                    activityTipBrowser.Visible = activityTipButton.Checked
                    activityTipBrowser.DocumentText = Nothing
                    ' BringToFront raises the grid above its sibling controls in the z-order, so
                    ' it draws over whatever else shares its container.
                    grid.BringToFront()

                    AppEnvironment.NativeHandles.LockWindowPainting(System.IntPtr.Zero)

                ' No ExportPhysicalFile check is made here. The constructor adds this page to
                ' viewerPages only when that option was on.
                Case ReportStrings.cul()
                    Dim grid As DataGridView = CType(fileSummaryPage.ContentView, System.Windows.Forms.DataGridView)
                    AppEnvironment.NativeHandles.LockWindowPainting(grid.Handle)
                    grid.Rows.Clear()
                    grid.Columns.Clear()

                    AddPlainColumn(grid, ReportStrings.cwo(), ReportStrings.crg(), GetType(String))
                    AddPlainColumn(grid, ReportStrings.Ι(), ReportStrings.crk(), GetType(String))
                    ' Λ sits where the catalog uses cwm/cwn, and this grid always has it. The
                    ' result is 8 columns.
                    AddPlainColumn(grid, ReportStrings.Λ(), ReportStrings.crl(), GetType(String))
                    AddPlainColumn(grid, ReportStrings.Κ(), ReportStrings.crm(), GetType(Double))
                    AddPlainColumn(grid, ReportStrings.cxa(), ReportStrings.crn(), GetType(Double))
                    AddPlainColumn(grid, ReportStrings.Μ(), ReportStrings.Μ(), GetType(String))
                    AddPlainColumn(grid, ReportStrings.Ο(), ReportStrings.Ο(), GetType(String))
                    AddPlainColumn(grid, ReportStrings.Π(), ReportStrings.cro(), GetType(DateTime))

                    AppEnvironment.NativeHandles.LockWindowPainting(System.IntPtr.Zero)

                ' The layout matches the settings grid: three non-sortable columns sized by Fill
                ' and then fixed.
                Case ReportStrings.crh()
                    Dim grid As DataGridView = CType(errorSummaryPage.ContentView, System.Windows.Forms.DataGridView)
                    AppEnvironment.NativeHandles.LockWindowPainting(grid.Handle)
                    grid.Rows.Clear()
                    grid.Columns.Clear()
                    grid.Columns.Add(ReportStrings.crf(), ReportStrings.crf())
                    grid.Columns.Add(ReportStrings.cru(), ReportStrings.cru())
                    grid.Columns.Add(ReportStrings.Ο(), ReportStrings.Ο())
                    grid.Columns(ReportStrings.crf()).SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
                    grid.Columns(ReportStrings.cru()).SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
                    grid.Columns(ReportStrings.Ο()).SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
                    grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
                    grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.None
                    AppEnvironment.NativeHandles.FitGridColumns(grid)
                    grid.BackgroundColor = System.Drawing.Color.FromKnownColor(KnownColor.Window)
                    AppEnvironment.NativeHandles.LockWindowPainting(System.IntPtr.Zero)

                Case ReportStrings.cum()
                    Dim grid As DataGridView = CType(exportPage.ContentView, System.Windows.Forms.DataGridView)
                    grid.Dock = DockStyle.Fill
                    AppEnvironment.NativeHandles.LockWindowPainting(grid.Handle)
                    grid.Rows.Clear()
                    grid.Columns.Clear()
                    AddPlainColumn(grid, ReportStrings.cwo(), ReportStrings.crg(), GetType(String))
                    AddPlainColumn(grid, ReportStrings.Ι(), ReportStrings.crk(), GetType(String))

                    ' Example: with physical export the grid has 7 columns (cwo, Ι, Λ, Κ, Μ, Ο,
                    ' Π). Without it, Λ is skipped and 6 remain.
                    If taskSettings IsNot Nothing AndAlso taskSettings.FileOptions.ExportPhysicalFile = True Then
                        AddPlainColumn(grid, ReportStrings.Λ(), ReportStrings.crl(), GetType(String))
                    End If

                    AddPlainColumn(grid, ReportStrings.Κ(), ReportStrings.crm(), GetType(Double))
                    AddPlainColumn(grid, ReportStrings.Μ(), ReportStrings.Μ(), GetType(String))
                    AddPlainColumn(grid, ReportStrings.Ο(), ReportStrings.Ο(), GetType(String))
                    AddPlainColumn(grid, ReportStrings.Π(), ReportStrings.cro(), GetType(DateTime))

                    ' The status strip and both resolution tip controls on the export page are
                    ' hidden each time it is initialized.
                    exportStatusStrip.Visible = False
                    exportTipButton.Visible = False
                    exportTipBrowser.Visible = False
                    AppEnvironment.NativeHandles.LockWindowPainting(System.IntPtr.Zero)

                Case ReportStrings.cup()
                    Dim browser As WebBrowser = CType(reportPage.ContentView, System.Windows.Forms.WebBrowser)
                    ' The report page has no grid. Initializing it only empties the browser.
                    browser.DocumentText = ""
            End Select

        End Sub

        ''' <summary>
        ''' Rebuilds the activity log page's plain grid with both cwm and cwn as link columns, both
        ''' headed crl. activityFilterCombo chooses which one shows, so with physical export 8 of
        ''' the 9 columns are visible. Without it, the combo and group-by label are hidden and the
        ''' grid has 7 columns.
        ''' </summary>
        Private Sub RebuildExportGrid()
            Dim grid As DataGridView = CType(activityLogPage.ContentView, System.Windows.Forms.DataGridView)
            AppEnvironment.NativeHandles.LockWindowPainting(grid.Handle)
            grid.Rows.Clear()
            grid.Columns.Clear()
            If taskSettings IsNot Nothing AndAlso taskSettings.FileOptions.ExportPhysicalFile = True Then
                AddLinkGridColumn(grid, ReportStrings.cwm(), ReportStrings.crl(), GetType(String))
                AddPlainColumn(grid, ReportStrings.cwo(), ReportStrings.crg(), GetType(String))
                AddPlainColumn(grid, ReportStrings.Ι(), ReportStrings.crk(), GetType(String))
                AddLinkGridColumn(grid, ReportStrings.cwn(), ReportStrings.crl(), GetType(String))

                ' The combo and its label appear only when there are two link columns to choose
                ' between.
                activityFilterCombo.Visible = True
                activityGroupByLabel.Visible = True

                ' Example: SelectedIndex 0 shows cwo, Ι, cwn and the five trailing columns. Index
                ' 1 shows cwm instead of cwn. Both columns stay in the grid, so switching only
                ' changes Visible and does not rebuild anything.
                If activityFilterCombo.SelectedIndex = 0 Then
                    grid.Columns.Item(ReportStrings.cwm()).Visible = False
                    grid.Columns.Item(ReportStrings.cwn()).Visible = True
                Else
                    grid.Columns.Item(ReportStrings.cwm()).Visible = True
                    grid.Columns.Item(ReportStrings.cwn()).Visible = False
                End If
            Else
                ' In this branch the combo is hidden and its SelectedIndex has no effect on the
                ' columns.
                activityFilterCombo.Visible = False
                activityGroupByLabel.Visible = False
                AddPlainColumn(grid, ReportStrings.cwo(), ReportStrings.crg(), GetType(String))
                AddPlainColumn(grid, ReportStrings.Ι(), ReportStrings.crk(), GetType(String))
            End If

            AddPlainColumn(grid, ReportStrings.Κ(), ReportStrings.crm(), GetType(Double))
            AddPlainColumn(grid, ReportStrings.cxa(), ReportStrings.crn(), GetType(Double))
            AddPlainColumn(grid, ReportStrings.Μ(), ReportStrings.Μ(), GetType(String))
            AddPlainColumn(grid, ReportStrings.Ο(), ReportStrings.Ο(), GetType(String))
            AddPlainColumn(grid, ReportStrings.Π(), ReportStrings.cro(), GetType(DateTime))
            'Showing resolution
            activityTipBrowser.Visible = activityTipButton.Checked
            ' As in the tree case, the tip browser follows the toggle button's Checked state and
            ' loses any earlier document text.
            activityTipBrowser.DocumentText = Nothing
            grid.BringToFront()

            AppEnvironment.NativeHandles.LockWindowPainting(System.IntPtr.Zero)
        End Sub

    End Class

End Namespace
