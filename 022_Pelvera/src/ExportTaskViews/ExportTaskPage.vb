' Shows the results of one export task as a set of viewer pages: statistics, export details (only
' for the task type that equals MessageText.blj), source log, metadata log, activity log, library
' settings, a report and help. The constructor builds the sections and wires their filter and
' toggle handlers, Initialize rebuilds a page's grid columns, and Load fills the page by passing a
' row writer to one of the Load* methods. Those methods talk only to IRowWriter (OnStart,
' AppendRow, OnBeginPage, OnEndPage, OnEnd and the count properties). Because of that, the same
' loading code fills a DataGridView through GridRowWriter, or fills buffered tables through the
' nested table writers when Serialize calls ExportToWorkbook. Data comes from two sources: XML
' files under ActivityLogPath, read into a TaskRunnerCore, and OLE DB queries over log files in
' the same folder.
Imports ResultGridSupport
Imports App.MetadataPages
Imports AppHost
Imports Formatting
Imports Logging
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.AllList.Updating.ProcessManagement
Imports Pelvera.DocKIT.AllList.Updating.Schema

Namespace ExportTaskViews
Partial Public Class ExportTaskPage
    Inherits Pelvera.DMS.Controls.TaskActivityViewerBase

    ''' <summary>
    ''' Plain banner pages whose ContentView is cast to DataGridView wherever a grid is needed.
    ''' Their titles double as the page names that Initialize and Load switch on.
    ''' </summary>
    Private statisticsSection As BannerGridPage
    Private detailsSection As BannerGridPage
    ''' <summary>
    ''' The details grid is kept so its double-click, Enter and mouse-up handlers can reach
    ''' OpenLinkedFile. Only this grid gets those handlers, and only LoadExportDetails writes link
    ''' rows into it.
    ''' </summary>
    Private detailsGrid As DataGridView

    ''' <summary>
    ''' Activity page controls. Each of the four toggle buttons reloads the whole activity log using
    ''' the current Checked state of all four, and the combo box switches which of two
    ''' identical-content columns is visible.
    ''' </summary>
    Private activitySection As FilterableGridSection
    Private activityFilter As ToolStripComboBox
    Private activityErrorButton As ToolStripButton
    Private activityWarningButton As ToolStripButton
    Private activitySuccessButton As ToolStripButton
    Private activityIgnoredButton As ToolStripButton

    ''' <summary>
    ''' Settings page grid. It uses the same three-column layout as the details page.
    ''' </summary>
    Private settingsSection As BannerGridPage

    ''' <summary>
    ''' Source page controls. Its combo box is routed to OnActivityFilterChanged and its toggles to
    ''' OnMetadataOptionChanged, and Initialize hides all of them when the source page is built.
    ''' </summary>
    Private sourceSection As FilterableGridSection
    Private sourceFilter As ToolStripComboBox
    Private sourceErrorButton As ToolStripButton
    Private sourceWarningButton As ToolStripButton
    Private sourceIgnoredButton As ToolStripButton
    Private sourceSuccessButton As ToolStripButton

    ''' <summary>
    ''' Metadata page controls. Only the error and warning toggles are shown, because
    ''' LoadMetadataLog counts just those two categories.
    ''' </summary>
    Private metadataSection As FilterableGridSection
    Private metadataFilter As ToolStripComboBox
    Private metadataErrorButton As ToolStripButton
    Private metadataWarningButton As ToolStripButton
    Private metadataIgnoredButton As ToolStripButton
    Private metadataSuccessButton As ToolStripButton

    ''' <summary>
    ''' Browser-backed sections: the report is rendered by TaskReportPage, and help is loaded from
    ''' an embedded resource.
    ''' </summary>
    Private reportSection As WebSection
    Private helpSection As WebSection

    ''' <summary>
    ''' Builds every section, wires its handlers, then registers the sections in viewerPages in
    ''' display order. The title text given to each section must match the Case values in Initialize
    ''' and Load, or the page is never filled.
    ''' </summary>
    Public Sub New(ByVal newTaskName As String, ByVal newTaskType As String)
        MyBase.New()
        TaskName = newTaskName
        TaskType = newTaskType

        ' Must exist before the Add calls at the end of the constructor. The base viewer reads its
        ' pages from this list.
        viewerPages = New List(Of IActivityPageView)

        ' MessageText.cqo() is also the Case value in Initialize and Load, so this one text ties
        ' the page to its column layout and its loader.
        statisticsSection = New BannerGridPage(MessageText.cqo())
        CType(statisticsSection, IActivityPageView).Description = MessageText.cra()
        statisticsSection.BannerText = MessageText.crb()

        detailsSection = New BannerGridPage(MessageText.cqq())
        CType(detailsSection, IActivityPageView).Description = MessageText.crc()
        detailsSection.BannerText = MessageText.crd()
        detailsSection.FooterText = MessageText.cre()

        ' ContentView is typed loosely by the interface; the cast assumes a banner grid page hosts
        ' a DataGridView.
        detailsGrid = CType(CType(detailsSection, IActivityPageView).ContentView, DataGridView)
        ' Double-click, Enter and left mouse-up together decide when OpenLinkedFile runs for the
        ' row under the cursor.
        AddHandler detailsGrid.DoubleClick, AddressOf OnGridDoubleClick
        AddHandler detailsGrid.KeyDown, AddressOf OnGridKeyDown
        AddHandler detailsGrid.MouseUp, AddressOf OnGridMouseUp

        activitySection = New FilterableGridSection(MessageText.cqs())
        CType(activitySection, IActivityPageView).Description = MessageText.crf()
        activitySection.BannerText = MessageText.crg()

        ' The filter control is reached through IFilterablePage and assumed to be a
        ' ToolStripComboBox.
        activityFilter = CType(CType(activitySection, IFilterablePage).FilterControl, ToolStripComboBox)
        AddHandler activityFilter.SelectedIndexChanged, AddressOf OnActivityFilterChanged
        ' The handler is attached before the index is set, so this assignment may raise
        ' SelectedIndexChanged. OnActivityFilterChanged returns early while the grid has no
        ' columns yet, so nothing changes during construction.
        activityFilter.SelectedIndex = 0

        ' Every toggle shares one handler, which rebuilds the activity grid from scratch instead
        ' of filtering rows already shown.
        activityErrorButton = CType(CType(activitySection, IFilterablePage).ErrorControl, ToolStripButton)
        AddHandler activityErrorButton.CheckedChanged, AddressOf OnActivityOptionChanged

        activityWarningButton = CType(CType(activitySection, IFilterablePage).WarningControl, ToolStripButton)
        AddHandler activityWarningButton.CheckedChanged, AddressOf OnActivityOptionChanged

        activitySuccessButton = CType(CType(activitySection, IFilterablePage).SuccessControl, ToolStripButton)
        AddHandler activitySuccessButton.CheckedChanged, AddressOf OnActivityOptionChanged

        activityIgnoredButton = CType(CType(activitySection, IFilterablePage).IgnoredControl, ToolStripButton)
        AddHandler activityIgnoredButton.CheckedChanged, AddressOf OnActivityOptionChanged

        ' Settings rows are written by LoadLibrarySettings into the same three-column layout
        ' Initialize gives the details grid.
        settingsSection = New BannerGridPage(MessageText.cqt())
        CType(settingsSection, IActivityPageView).Description = MessageText.crh()
        settingsSection.BannerText = MessageText.cri()

        sourceSection = New FilterableGridSection(MessageText.cqv())
        CType(sourceSection, IActivityPageView).Description = MessageText.crj()
        sourceSection.BannerText = MessageText.crk()

        ' The source combo box is wired to the activity handler, so changing it reorders and
        ' switches columns on the activity grid, not the source grid.
        sourceFilter = CType(CType(sourceSection, IFilterablePage).FilterControl, ToolStripComboBox)
        AddHandler sourceFilter.SelectedIndexChanged, AddressOf OnActivityFilterChanged
        sourceFilter.SelectedIndex = 0

        ' Toggling any source button reloads the metadata grid through OnMetadataOptionChanged.
        sourceErrorButton = CType(CType(sourceSection, IFilterablePage).ErrorControl, ToolStripButton)
        AddHandler sourceErrorButton.CheckedChanged, AddressOf OnMetadataOptionChanged

        sourceWarningButton = CType(CType(sourceSection, IFilterablePage).WarningControl, ToolStripButton)
        AddHandler sourceWarningButton.CheckedChanged, AddressOf OnMetadataOptionChanged

        sourceIgnoredButton = CType(CType(sourceSection, IFilterablePage).IgnoredControl, ToolStripButton)
        AddHandler sourceIgnoredButton.CheckedChanged, AddressOf OnMetadataOptionChanged

        sourceSuccessButton = CType(CType(sourceSection, IFilterablePage).SuccessControl, ToolStripButton)
        AddHandler sourceSuccessButton.CheckedChanged, AddressOf OnMetadataOptionChanged

        ' The metadata section's title, MessageText.cji(), is also the default base sheet name in
        ' ChunkedTableWriter.
        metadataSection = New FilterableGridSection(MessageText.cji())
        CType(metadataSection, IActivityPageView).Description = MessageText.crl()
        metadataSection.BannerText = MessageText.crm()

        ' As with the activity combo box, setting index 0 after wiring is harmless while the grid
        ' has no columns.
        metadataFilter = CType(CType(metadataSection, IFilterablePage).FilterControl, ToolStripComboBox)
        AddHandler metadataFilter.SelectedIndexChanged, AddressOf OnMetadataFilterChanged
        metadataFilter.SelectedIndex = 0

        ' The error and warning buttons feed LoadMetadataLog. The ignored and success buttons are
        ' hidden later in Initialize.
        metadataErrorButton = CType(CType(metadataSection, IFilterablePage).ErrorControl, ToolStripButton)
        AddHandler metadataErrorButton.CheckedChanged, AddressOf OnMetadataOptionChanged

        metadataWarningButton = CType(CType(metadataSection, IFilterablePage).WarningControl, ToolStripButton)
        AddHandler metadataWarningButton.CheckedChanged, AddressOf OnMetadataOptionChanged

        metadataIgnoredButton = CType(CType(metadataSection, IFilterablePage).IgnoredControl, ToolStripButton)
        AddHandler metadataIgnoredButton.CheckedChanged, AddressOf OnMetadataOptionChanged

        metadataSuccessButton = CType(CType(metadataSection, IFilterablePage).SuccessControl, ToolStripButton)
        AddHandler metadataSuccessButton.CheckedChanged, AddressOf OnMetadataOptionChanged

        ' The report browser's Navigating event is intercepted so that links inside the generated
        ' report open lookup dialogs instead of navigating.
        reportSection = New WebSection(MessageText.cae())
        CType(reportSection, IActivityPageView).Description = MessageText.crn()
        reportSection.BannerText = MessageText.cro()

        ' The handler cancels navigation only for the specific paths it recognises; all other
        ' links load normally.
        AddHandler CType(CType(reportSection, IActivityPageView).ContentView, WebBrowser).Navigating, AddressOf OnReportNavigating

        helpSection = New WebSection(MessageText.cqx())
        ' Help is the only page with an empty description.
        CType(helpSection, IActivityPageView).Description = ""
        helpSection.BannerText = MessageText.crp()

        ' Registration order is the order the pages appear. The details page is inserted second
        ' only for the MessageText.blj task type, the same test LoadStatistics and
        ' ExportToWorkbook apply.
        viewerPages.Add(CType(statisticsSection, IActivityPageView))
        If newTaskType = MessageText.blj() Then
            viewerPages.Add(CType(detailsSection, IActivityPageView))
        End If
        viewerPages.Add(CType(sourceSection, IActivityPageView))
        viewerPages.Add(CType(metadataSection, IActivityPageView))
        viewerPages.Add(CType(activitySection, IActivityPageView))
        viewerPages.Add(CType(settingsSection, IActivityPageView))
        viewerPages.Add(CType(reportSection, IActivityPageView))
        viewerPages.Add(CType(helpSection, IActivityPageView))

        EnableSave(True)
        EnableLogFolder(True)

    End Sub

    ''' <summary>
    ''' Resets one page before it is loaded: the base runs first, then the matching grid is emptied
    ''' and its columns recreated. Painting is suspended with LockWindowPainting(grid.Handle) for
    ''' the duration. Unknown page names fall through with only the base work done.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal pageViewName As String)
        MyBase.Initialize(pageViewName)
        Select Case pageViewName
            ' Unlike the other grid cases, this one does not end by calling
            ' LockWindowPainting(IntPtr.Zero) itself. GridRowWriter.EndLoad makes that call when a
            ' grid load finishes.
            Case MessageText.cqo()
                Dim grid As DataGridView = CType(CType(Me.statisticsSection, IActivityPageView).ContentView, DataGridView)
                WindowRedrawLock.LockWindowPainting(grid.Handle)
                grid.Rows.Clear()
                grid.Columns.Clear()
                ' Column name and header are the same text. LoadStatistics writes one-value
                ' heading rows and two-value label/value rows into these two columns.
                grid.Columns.Add(MessageText.cjq(), MessageText.cjq())
                grid.Columns.Add(MessageText.cjz(), MessageText.cjz())
                ' Sorting is disabled so label and value rows stay in the order they were written;
                ' a sort would separate headings from their figures.
                grid.Columns(MessageText.cjq()).SortMode = DataGridViewColumnSortMode.NotSortable
                grid.Columns(MessageText.cjz()).SortMode = DataGridViewColumnSortMode.NotSortable
                ' Switching to Fill spreads the columns across the grid width once, and switching
                ' back to None freezes those widths so later rows do not resize them before
                ' FitGridColumns adjusts them.
                grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                WindowRedrawLock.FitGridColumns(grid)
                grid.BackgroundColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.Window)

            ' The details layout has three columns, and DetailsTableWriter maps its insert
            ' parameters to the same names: cjq, bxq and cjd.
            Case MessageText.cqq()
                Dim grid As DataGridView = CType(CType(Me.detailsSection, IActivityPageView).ContentView, DataGridView)
                WindowRedrawLock.LockWindowPainting(grid.Handle)
                grid.Rows.Clear()
                grid.Columns.Clear()
                grid.Columns.Add(MessageText.cjq(), MessageText.cjq())
                grid.Columns.Add(MessageText.bxq(), MessageText.bxq())
                grid.Columns.Add(MessageText.cjd(), MessageText.cjd())
                grid.Columns(MessageText.cjq()).SortMode = DataGridViewColumnSortMode.NotSortable
                grid.Columns(MessageText.bxq()).SortMode = DataGridViewColumnSortMode.NotSortable
                grid.Columns(MessageText.cjd()).SortMode = DataGridViewColumnSortMode.NotSortable
                grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                WindowRedrawLock.FitGridColumns(grid)
                grid.BackgroundColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.Window)
                WindowRedrawLock.LockWindowPainting(IntPtr.Zero)

            ' Seven columns. cln and clo share caption ciz, and the grid loaders feed both from
            ' the same reader field, so the filter only chooses which copy is visible.
            Case MessageText.cji()
                Dim grid As DataGridView = CType(CType(Me.metadataSection, IActivityPageView).ContentView, DataGridView)
                WindowRedrawLock.LockWindowPainting(grid.Handle)
                grid.Rows.Clear()
                grid.Columns.Clear()
                ' AddColumn goes through grid.Invoke, so it can run from a thread other than the
                ' grid's.
                AddColumn(grid, MessageText.cln(), MessageText.ciz(), GetType(String))
                AddColumn(grid, MessageText.bxo(), MessageText.bxo(), GetType(String))
                AddColumn(grid, MessageText.clo(), MessageText.ciz(), GetType(String))
                AddColumn(grid, MessageText.cng(), MessageText.cqy(), GetType(String))
                AddColumn(grid, MessageText.cjf(), MessageText.cjf(), GetType(String))
                AddColumn(grid, MessageText.cjd(), MessageText.cjd(), GetType(String))
                AddColumn(grid, MessageText.cjh(), MessageText.cqz(), GetType(DateTime))
                ' Only error and warning counts exist for metadata, so the ignored and success
                ' toggles are hidden while the filter stays usable.
                Me.metadataFilter.Visible = True
                Me.metadataIgnoredButton.Visible = False
                Me.metadataSuccessButton.Visible = False
                ' Index 0 shows clo and hides cln. Any other index shows cln instead, the same
                ' rule OnMetadataFilterChanged applies when the selection changes later.
                Dim showFirst As Boolean = (Me.metadataFilter.SelectedIndex = 0)
                If showFirst Then
                    grid.Columns(MessageText.cln()).Visible = False
                    grid.Columns(MessageText.clo()).Visible = True
                Else
                    grid.Columns(MessageText.cln()).Visible = True
                    grid.Columns(MessageText.clo()).Visible = False
                End If
                WindowRedrawLock.LockWindowPainting(IntPtr.Zero)

            ' Same seven-column layout as metadata. All four toggle buttons stay visible because
            ' LoadActivityLog counts four categories.
            Case MessageText.cqs()
                Dim grid As DataGridView = CType(CType(Me.activitySection, IActivityPageView).ContentView, DataGridView)
                WindowRedrawLock.LockWindowPainting(grid.Handle)
                grid.Rows.Clear()
                grid.Columns.Clear()
                AddColumn(grid, MessageText.cln(), MessageText.ciz(), GetType(String))
                AddColumn(grid, MessageText.bxo(), MessageText.bxo(), GetType(String))
                AddColumn(grid, MessageText.clo(), MessageText.ciz(), GetType(String))
                AddColumn(grid, MessageText.cng(), MessageText.cqy(), GetType(String))
                AddColumn(grid, MessageText.cjf(), MessageText.cjf(), GetType(String))
                AddColumn(grid, MessageText.cjd(), MessageText.cjd(), GetType(String))
                AddColumn(grid, MessageText.cjh(), MessageText.cqz(), GetType(DateTime))
                ' The activity combo box is shown. Its SelectedIndex picks the visible column just
                ' below, and OnActivityFilterChanged applies the same rule afterwards.
                activityFilter.Visible = True
                Dim showFirst As Boolean = (Me.activityFilter.SelectedIndex = 0)
                If showFirst Then
                    grid.Columns(MessageText.cln()).Visible = False
                    grid.Columns(MessageText.clo()).Visible = True
                Else
                    grid.Columns(MessageText.cln()).Visible = True
                    grid.Columns(MessageText.clo()).Visible = False
                End If
                WindowRedrawLock.LockWindowPainting(IntPtr.Zero)

            ' Library settings share the three-column details layout, matching the
            ' DetailsTableWriter used for them in ExportToWorkbook.
            Case MessageText.cqt()
                Dim grid As DataGridView = CType(CType(Me.settingsSection, IActivityPageView).ContentView, DataGridView)
                WindowRedrawLock.LockWindowPainting(grid.Handle)
                grid.Rows.Clear()
                grid.Columns.Clear()
                grid.Columns.Add(MessageText.cjq(), MessageText.cjq())
                grid.Columns.Add(MessageText.bxq(), MessageText.bxq())
                grid.Columns.Add(MessageText.cjd(), MessageText.cjd())
                grid.Columns(MessageText.cjq()).SortMode = DataGridViewColumnSortMode.NotSortable
                grid.Columns(MessageText.bxq()).SortMode = DataGridViewColumnSortMode.NotSortable
                grid.Columns(MessageText.cjd()).SortMode = DataGridViewColumnSortMode.NotSortable
                grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                WindowRedrawLock.FitGridColumns(grid)
                grid.BackgroundColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.Window)
                WindowRedrawLock.LockWindowPainting(IntPtr.Zero)

            ' Six columns, in exactly the order LoadSourceLog appends its six values: bxo, cgs,
            ' cng, cjf, cjd, cjh.
            Case MessageText.cqv()
                Dim grid As DataGridView = CType(CType(Me.sourceSection, IActivityPageView).ContentView, DataGridView)
                WindowRedrawLock.LockWindowPainting(grid.Handle)
                grid.Rows.Clear()
                grid.Columns.Clear()
                AddColumn(grid, MessageText.bxo(), MessageText.bxo(), GetType(String))
                AddColumn(grid, MessageText.cgs(), MessageText.ciz(), GetType(String))
                AddColumn(grid, MessageText.cng(), MessageText.cqy(), GetType(String))
                AddColumn(grid, MessageText.cjf(), MessageText.cjf(), GetType(String))
                AddColumn(grid, MessageText.cjd(), MessageText.cjd(), GetType(String))
                AddColumn(grid, MessageText.cjh(), MessageText.cqz(), GetType(DateTime))
                ' The source page has no filtering, so the combo box and all four toggles are
                ' hidden.
                Me.sourceFilter.Visible = False
                Me.sourceIgnoredButton.Visible = False
                Me.sourceErrorButton.Visible = False
                Me.sourceWarningButton.Visible = False
                Me.sourceSuccessButton.Visible = False
                WindowRedrawLock.LockWindowPainting(IntPtr.Zero)

            ' Clearing the document here means a reload starts from a blank report rather than
            ' showing the previous one.
            Case MessageText.cae()
                Dim browser As WebBrowser = CType(CType(Me.reportSection, IActivityPageView).ContentView, WebBrowser)
                browser.DocumentText = ""

        End Select
    End Sub

    ''' <summary>
    ''' Fills one page after Initialize has prepared it. Each grid case wraps its grid in a new
    ''' GridRowWriter whose caption becomes the progress text, then hands it to the matching loader.
    ''' </summary>
    Public Overrides Sub Load(ByVal pageViewName As String)

        ' Cleared on each load so a cancel from an earlier load does not carry over.
        LoadCancelled = False

        Select Case pageViewName
            Case MessageText.cqo()
                ' MessageText.cqp() becomes writer.ProcessText, which the loader passes to
                ' ProgressWindow.ShowStatusText.
                Dim statisticsWriter As New GridRowWriter(Me, CType(CType(Me.statisticsSection, IActivityPageView).ContentView, DataGridView), MessageText.cqp())
                LoadStatistics(statisticsWriter)

            Case MessageText.cqq()
                Dim detailsWriter As New GridRowWriter(Me, CType(CType(Me.detailsSection, IActivityPageView).ContentView, DataGridView), MessageText.cqr())
                LoadExportDetails(detailsWriter)

            Case MessageText.cqs()
                Dim activityWriter As New GridRowWriter(Me, CType(CType(Me.activitySection, IActivityPageView).ContentView, DataGridView), MessageText.cll())
                ' The argument order is errors, warnings, ignored, success, matching
                ' LoadActivityLog's parameter order.
                LoadActivityLog(activityWriter, activityErrorButton.Checked, activityWarningButton.Checked, activityIgnoredButton.Checked, activitySuccessButton.Checked)

            Case MessageText.cqt()
                Dim settingsWriter As New GridRowWriter(Me, CType(CType(Me.settingsSection, IActivityPageView).ContentView, DataGridView), MessageText.cqu())
                LoadLibrarySettings(settingsWriter)

            Case MessageText.cji()
                Dim metadataWriter As New GridRowWriter(Me, CType(CType(Me.metadataSection, IActivityPageView).ContentView, DataGridView), MessageText.clk())
                ' LoadMetadataLog takes warnings before errors, so the button states are passed in
                ' that order.
                LoadMetadataLog(metadataWriter, metadataWarningButton.Checked, metadataErrorButton.Checked)

            Case MessageText.cqv()
                Dim sourceWriter As New GridRowWriter(Me, CType(CType(Me.sourceSection, IActivityPageView).ContentView, DataGridView), MessageText.cqw())
                ' LoadSourceLog takes no filter options; it always reads every source row.
                LoadSourceLog(sourceWriter)

            Case MessageText.cae()
                LoadReport()

            Case MessageText.cqx()
                LoadHelp()

        End Select
    End Sub

    ''' <summary>
    ''' The base serialization runs first, then the whole task is written to fileName regardless of
    ''' which page was active.
    ''' </summary>
    Public Overrides Sub Serialize(ByVal pageViewName As String, ByVal fileName As String)
        MyBase.Serialize(pageViewName, fileName)
        ExportToWorkbook(fileName)
    End Sub

#Region "Functions"

    ''' <summary>
    ''' Returns MessageText.bkj() for True and MessageText.bkh() for False. LoadExportDetails
    ''' compares a stored flag against bkj, so both places rely on the same text.
    ''' </summary>
    Private Function YesNoText(ByVal value As Boolean) As String
        If value Then
            Return MessageText.bkj()
        End If
        Return MessageText.bkh()
    End Function

    ''' <summary>
    ''' Progress is set to 0 and then 100 around the report build. TaskReportPage renders into the
    ''' report browser from the file at ActivityLogPath &amp; cku, the same file OnReportNavigating
    ''' reads for its dialogs.
    ''' </summary>
    Private Sub LoadReport()

        ProgressWindow.ShowStatusText(MessageText.cqn(), 0)

        Dim report As New TaskReportPage(TaskName, TaskType, CType(CType(reportSection, IActivityPageView).ContentView, WebBrowser), ActivityLogPath & MessageText.cku())
        report.Load()

        ProgressWindow.ShowStatusText(MessageText.cqn(), 100)

    End Sub

    ''' <summary>
    ''' Loads the embedded help document into the help browser. A missing resource shows the cql
    ''' text, and a failure shows the error message wrapped in cqm and chv and is logged.
    ''' </summary>
    Private Sub LoadHelp()
        Dim browser As WebBrowser = Nothing
        Dim resourceStream As IO.Stream = Nothing
        Try
            browser = CType(CType(helpSection, IActivityPageView).ContentView, WebBrowser)
            ' GetManifestResourceStream returns Nothing when no resource has the given name, which
            ' selects the fallback text below.
            resourceStream = Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(MessageText.cqk())
            If resourceStream IsNot Nothing Then
                ' The browser reads the stream after this call, so the local reference is cleared
                ' next. That keeps the Finally block from closing a stream the browser still
                ' needs.
                browser.DocumentStream = resourceStream
                resourceStream = Nothing
            Else
                browser.DocumentText = MessageText.cql()
            End If
        Catch ex As Exception
            ' The exception text is shown inside the help browser so the user sees why help is
            ' missing.
            browser.DocumentText = MessageText.cqm() & ex.Message & MessageText.chv()
            LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.ble(), ex)
        Finally
            ' Reached only when the stream was opened but never handed to the browser, for example
            ' when the assignment threw.
            If resourceStream IsNot Nothing Then
                resourceStream.Close()
                resourceStream.Dispose()
                resourceStream = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes the statistics page: an overall summary (for the blj task type) and then one block
    ''' per library that has statistics rows. The writer sequence is OnStart, rows, then OnEndPage
    ''' once, with OnEnd in the Finally. For a table writer this means every row is sent in a single
    ''' adapter update.
    ''' </summary>
    Private Sub LoadStatistics(ByVal writer As IRowWriter)
        Dim hasResult As Boolean = False
        Dim taskData As ListUpdaterEngine.TaskRunnerCore = Nothing

        Try
            ' Starts the writer before any file is read, so a read failure can still be reported
            ' as a row.
            writer.OnStart()

            Try
                ' The empty names and Nothing are passed only to get a TaskRunnerCore that holds
                ' the result and library-settings datasets.
                taskData = New ListUpdaterEngine.TaskRunnerCore(String.Empty, String.Empty, Nothing)
                Dim resultFile As String = ActivityLogPath & MessageText.clr()
                ' Only the result file decides hasResult. A missing settings file leaves the
                ' library table empty, so the page shows only the heading rows.
                If IO.File.Exists(resultFile) Then
                    taskData.GetExportProcessResult().ReadXml(resultFile)
                    hasResult = True
                End If
                Dim settingsFile As String = ActivityLogPath & MessageText.cls()
                If IO.File.Exists(settingsFile) Then
                    taskData.GetTaskLibrarySettings().ReadXml(settingsFile)
                End If
            Catch ex As Exception
                ' The message is logged and also written as a bold one-cell row. If the result
                ' file loaded before the failure, hasResult is already True and the page continues
                ' with partial data.
                LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.cpl(), ex.Message)
                writer.AppendRow(New Object() {ex.Message}, True)
            End Try

            ' With no result file, the else branch writes a single cmy row instead of any figures.
            If hasResult Then
                Dim statistics As ExportProcessResult.ListProcessStatisticsDataTable = taskData.GetExportProcessResult().ListProcessStatistics
                Dim details As ExportProcessResult.TaskProcessDetailsDataTable = taskData.GetExportProcessResult().TaskProcessDetails

                Dim detailsRow As ExportProcessResult.TaskProcessDetailsRow = Nothing
                Dim remainingLibraries As Int32 = 0

                Dim totalFolders As Int32 = 0
                Dim totalFiles As Int32 = 0
                Dim totalVersions As Int32 = 0
                Dim totalSize As Double = 0.0
                Dim libraryTotal As Int32 = 0
                Dim taskErrors As Int32 = 0
                Dim processedLibraries As Int32 = 0
                Dim foldersCreated As Int32 = 0
                Dim foldersDeleted As Int32 = 0
                Dim filesExported As Int32 = 0
                Dim filesDeleted As Int32 = 0
                Dim versionsExported As Int32 = 0
                Dim filesIgnored As Int32 = 0
                Dim totalErrors As Int32 = 0
                Dim otherSize As Double = 0.0

                ' Only a table with exactly one details row is treated as the task's details. Zero
                ' or several rows leave taskErrors at 0.
                If details.Rows.Count = 1 Then
                    detailsRow = CType(details.Rows(0), ExportProcessResult.TaskProcessDetailsRow)
                    If Not (detailsRow Is Nothing) Then
                        taskErrors = detailsRow.TotalTaskErrorCount
                    End If
                End If

                ' First pass over the libraries: it only accumulates totals for the summary. The
                ' second pass below writes the per-library blocks.
                If Not (taskData.GetTaskLibrarySettings() Is Nothing) Then
                    Dim libraries As LibrarySettings.LibraryDataTable = taskData.GetTaskLibrarySettings().Library
                    Dim libraryIndex As Int32 = 0

                    Dim libraryCount As Int32 = libraries.Rows.Count
                    libraryTotal = libraryCount

                    For Each library As LibrarySettings.LibraryRow In libraries.Rows

                        ' A DataTable.Select filter built from clu and the quoted library name
                        ' picks this library's statistics rows. A library name containing the
                        ' quote character depends on ValueFormatter.Quotes to stay a valid
                        ' expression.
                        Dim libraryRows() As DataRow = statistics.Select(MessageText.clu() & ValueFormatter.Quotes(library.Name))

                        Dim folders As Int32 = 0
                        Dim files As Int32 = 0
                        Dim versions As Int32 = 0

                        Dim size As Double = 0.0

                        Dim errors As Int32 = 0
                        Dim createdFolders As Int32 = 0
                        Dim deletedFolders As Int32 = 0

                        Dim exportedFiles As Int32 = 0
                        Dim createdFiles As Int32 = 0
                        Dim deletedFiles As Int32 = 0
                        Dim exportedVersions As Int32 = 0
                        Dim ignoredFiles As Int32 = 0

                        Dim librarySize As Double = 0.0

                        ' Each row's counters are added inside its own Try. A typed column holding
                        ' DBNull throws, the error is logged, and counters already added from that
                        ' row stay added.
                        For Each stat As ExportProcessResult.ListProcessStatisticsRow In libraryRows
                            Try
                                folders += stat.TotalFolders
                                files += stat.TotalFiles
                                versions += stat.TotalFileVersions
                                errors += stat.TotalErrors
                                createdFolders += stat.FoldersCreated
                                deletedFolders += stat.FoldersDeleted
                                exportedFiles += stat.FilesExported
                                exportedVersions += stat.FileVersionsExported
                                ignoredFiles += stat.FilesIgnored
                                createdFiles += stat.FilesCreated
                                deletedFiles += stat.FilesDeleted
                            Catch ex As Exception
                                LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.cpl(), New Object() {MessageText.cpm(), ex.Message})
                            End Try
                        Next

                        ' Only libraries with at least one statistics row count as processed and
                        ' add to the totals. Libraries with no rows are counted in libraryTotal
                        ' only.
                        If libraryRows.Length > 0 Then
                            processedLibraries += 1
                            totalFolders += folders
                            totalFiles += files
                            totalVersions += versions
                            totalSize = totalSize + size
                            foldersCreated += createdFolders
                            foldersDeleted += deletedFolders
                            ' Exported and created files are reported together. For example, a
                            ' library with FilesExported 3 and FilesCreated 2 adds 5 to
                            ' filesExported.
                            filesExported = filesExported + (exportedFiles + createdFiles)
                            filesDeleted += deletedFiles
                            versionsExported += exportedVersions
                            filesIgnored += ignoredFiles
                            totalErrors += errors
                        End If
                    Next

                    Dim sizeText As String = totalSize & MessageText.cpn()
                    Dim otherSizeText As String = otherSize & MessageText.cpn()

                    ' For example, 6 libraries with 4 processed gives 2. With all 6 processed the
                    ' result is 0, which is then replaced by 6.
                    remainingLibraries = libraryTotal - processedLibraries
                    If remainingLibraries <= 0 Then remainingLibraries = processedLibraries

                    ' The bold cpo heading is written for every task type; the summary rows under
                    ' it only for blj.
                    writer.AppendRow(New Object() {MessageText.cpo()}, True)
                    ' Summary block for the blj task type, which is also the type that gets the
                    ' details page.
                    If TaskType = MessageText.blj() Then
                        writer.AppendRow(New Object() {MessageText.cpp(), processedLibraries}, False)
                        writer.AppendRow(New Object() {MessageText.cpq(), foldersCreated}, False)
                        writer.AppendRow(New Object() {MessageText.cpr(), foldersDeleted}, False)
                        writer.AppendRow(New Object() {MessageText.cps(), filesExported}, False)
                        writer.AppendRow(New Object() {MessageText.cpt(), filesDeleted}, False)
                        writer.AppendRow(New Object() {MessageText.cpu(), filesIgnored}, False)
                        writer.AppendRow(New Object() {MessageText.cpv(), totalErrors}, False)
                        writer.AppendRow(New Object() {String.Empty, String.Empty}, False)
                        ' The per-library heading appears only when the settings file listed at
                        ' least one library.
                        If libraryCount > 0 Then
                            writer.AppendRow(New Object() {MessageText.cpw()}, True)
                        End If
                    End If

                    ' Second pass: recomputes each library's sums from the same Select filter and
                    ' writes a block of label/value rows per library.
                    For Each library As LibrarySettings.LibraryRow In libraries.Rows

                        Dim libraryRows() As DataRow = statistics.Select(MessageText.clu() & ValueFormatter.Quotes(library.Name))

                        Dim shownRows As Int32 = 0
                        Dim folders As Int32 = 0
                        Dim files As Int32 = 0
                        Dim versions As Int32 = 0
                        Dim errors As Int32 = 0
                        Dim createdFolders As Int32 = 0
                        Dim exportedFiles As Int32 = 0
                        Dim createdFiles As Int32 = 0
                        Dim deletedFiles As Int32 = 0
                        Dim deletedFolders As Int32 = 0
                        Dim exportedVersions As Int32 = 0
                        Dim ignoredFiles As Int32 = 0
                        Dim librarySize As Double = 0.0

                        For Each stat As ExportProcessResult.ListProcessStatisticsRow In libraryRows
                            Try
                                folders += stat.TotalFolders
                                files += stat.TotalFiles
                                versions += stat.TotalFileVersions
                                errors += stat.TotalErrors
                                createdFolders += stat.FoldersCreated
                                exportedFiles += stat.FilesExported
                                ignoredFiles += stat.FilesIgnored
                                createdFiles += stat.FilesCreated
                                deletedFiles += stat.FilesDeleted
                                deletedFolders += stat.FoldersDeleted
                            Catch ex As Exception
                                LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.cpx(), New Object() {MessageText.cpm(), ex.Message})
                            End Try
                        Next

                        ' The byl task type groups file counts and folder counts under two bold
                        ' sub-headings (cqb, cqe). Other types list the same figures flat, with
                        ' cqi and cqj labels for the ignored and error rows.
                        If TaskType = MessageText.byl() Then

                            ' Libraries with no statistics rows produce no block but still advance
                            ' the progress count.
                            If libraryRows.Length > 0 Then
                                Dim firstRow As DataRow = libraryRows(0)
                                shownRows += 1
                                writer.AppendRow(New Object() {MessageText.cpy(), library(MessageText.clv())}, False)
                                writer.AppendRow(New Object() {MessageText.cpz(), folders}, False)
                                writer.AppendRow(New Object() {MessageText.cqa(), files}, False)
                                writer.AppendRow(New Object() {MessageText.cqb()}, True)
                                writer.AppendRow(New Object() {MessageText.cqc(), exportedFiles + createdFiles}, False)
                                writer.AppendRow(New Object() {MessageText.cqd(), deletedFiles}, False)
                                writer.AppendRow(New Object() {MessageText.cqe()}, True)
                                writer.AppendRow(New Object() {MessageText.cqf(), createdFolders}, False)
                                writer.AppendRow(New Object() {MessageText.cqg(), deletedFolders}, False)
                                writer.AppendRow(New Object() {String.Empty, String.Empty}, False)
                                writer.AppendRow(New Object() {MessageText.cqh(), errors}, False)
                                writer.AppendRow(New Object() {MessageText.cpu(), ignoredFiles}, False)
                                writer.AppendRow(New Object() {String.Empty, String.Empty}, False)
                            End If
                            ' libraryIndex counts every library, shown or not, so the progress
                            ' reaches 100 on the last one.
                            libraryIndex += 1
                            ' CInt rounds half to even. For example, 3 of 8 libraries is 37.5,
                            ' which shows as 38. libraryCount is at least 1 inside this loop, so
                            ' the division is safe.
                            ProgressWindow.ShowStatusText(writer.ProcessText, CInt(libraryIndex / libraryCount * 100))
                        Else

                            If libraryRows.Length > 0 Then
                                Dim firstRow As DataRow = libraryRows(0)
                                shownRows += 1
                                writer.AppendRow(New Object() {MessageText.cpy(), library(MessageText.clv())}, False)
                                writer.AppendRow(New Object() {MessageText.cpz(), folders}, False)
                                writer.AppendRow(New Object() {MessageText.cqa(), files}, False)
                                writer.AppendRow(New Object() {MessageText.cqf(), createdFolders}, False)
                                writer.AppendRow(New Object() {MessageText.cqg(), deletedFolders}, False)
                                writer.AppendRow(New Object() {MessageText.cqc(), exportedFiles + createdFiles}, False)
                                writer.AppendRow(New Object() {MessageText.cqd(), deletedFiles}, False)
                                writer.AppendRow(New Object() {String.Empty, String.Empty}, False)
                                writer.AppendRow(New Object() {MessageText.cqi(), ignoredFiles}, False)
                                writer.AppendRow(New Object() {MessageText.cqj(), errors}, False)
                                writer.AppendRow(New Object() {String.Empty, String.Empty}, False)
                            End If
                            libraryIndex += 1
                            ProgressWindow.ShowStatusText(writer.ProcessText, CInt(libraryIndex / libraryCount * 100))
                        End If
                    Next
                End If

            Else
                ' The cmy row stands in for all figures when no result file existed.
                writer.AppendRow(New Object() {MessageText.cmy()}, False)
            End If

            ' For GridRowWriter this only resets its count. For StatisticsTableWriter and
            ' DetailsTableWriter it runs adapter.Update, which sends every buffered row.
            writer.OnEndPage()
            ProgressWindow.ShowStatusText(writer.ProcessText, 100)

        Catch ex As Exception
            LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.cpl(), ex.Message)
        Finally
            taskData = Nothing
            ' OnEnd runs even after a failure. GridRowWriter uses it to resume grid painting.
            writer.OnEnd()
        End Try

    End Sub

    ''' <summary>
    ''' Writes the export details page: a bold block of task-level facts from the single details
    ''' row, then one block per export library pair. Each pair block lists external content types
    ''' and associated fields, with existence flags. File loading and error handling mirror
    ''' LoadStatistics.
    ''' </summary>
    Private Sub LoadExportDetails(ByVal writer As IRowWriter)
        Dim hasResult As Boolean = False
        Dim taskData As ListUpdaterEngine.TaskRunnerCore = Nothing

        Try
            writer.OnStart()

            Try
                ' A fresh TaskRunnerCore is read from the same two XML files as the other loaders,
                ' so each page reflects the files as they are at load time.
                taskData = New ListUpdaterEngine.TaskRunnerCore(String.Empty, String.Empty, Nothing)
                Dim resultFile As String = ActivityLogPath & MessageText.clr()
                If IO.File.Exists(resultFile) Then
                    taskData.GetExportProcessResult().ReadXml(resultFile)
                    hasResult = True
                End If
                Dim settingsFile As String = ActivityLogPath & MessageText.cls()
                If IO.File.Exists(settingsFile) Then
                    taskData.GetTaskLibrarySettings().ReadXml(settingsFile)
                End If
            Catch ex As Exception
                LogHost.GetErrorLogWriter().WriteToLog(MessageText.coo(), MessageText.clt(), ex.Message)
                writer.AppendRow(New Object() {ex.Message}, True)
            End Try

            ' Without the result file only the bold cmy row is written, and library pairs are not
            ' listed even if the settings file exists.
            If hasResult Then
                Dim statistics As ExportProcessResult.ListProcessStatisticsDataTable = taskData.GetExportProcessResult().ListProcessStatistics
                Dim details As ExportProcessResult.TaskProcessDetailsDataTable = taskData.GetExportProcessResult().TaskProcessDetails

                Dim detailsRow As ExportProcessResult.TaskProcessDetailsRow = Nothing

                ' Task-level rows are written only when the details table holds exactly one row.
                If details.Rows.Count = 1 Then
                    detailsRow = CType(details.Rows(0), ExportProcessResult.TaskProcessDetailsRow)
                    If Not (detailsRow Is Nothing) Then

                        Dim hasExtractionError As Boolean = detailsRow.DoesContainExtractionError
                        Dim errorCount As Int32 = detailsRow.TotalTaskErrorCount
                        Dim metadataExists As String = String.Empty
                        If Not (detailsRow.IsDoesMetadataFileExistNull) Then metadataExists = detailsRow.DoesMetadataFileExist

                        ' The metadata rows below appear only when the stored flag equals bkj, the
                        ' same text YesNoText gives for True.
                        Dim showMetadata As Boolean = CBool(IIf(metadataExists = MessageText.bkj(), True, False))

                        writer.AppendRow(New Object() {MessageText.cop()}, True)
                        writer.AppendRow(New Object() {String.Empty, MessageText.coq(), MessageText.cjz()}, True)

                        Dim sourceUser As String = MessageText.cor()

                        Dim defaultUser As String = MessageText.cor()
                        ' A null SourceDomainUserName leaves the cor default in place.
                        If Not (detailsRow.IsSourceDomainUserNameNull) Then sourceUser = detailsRow.SourceDomainUserName

                        writer.AppendRow(New Object() {String.Empty, MessageText.eko(), sourceUser}, False)

                        If TaskType = MessageText.blj() Then
                            Dim batchExists As String = String.Empty
                            If Not (detailsRow.IsDoesBatchFileExistNull) Then batchExists = detailsRow.DoesBatchFileExist
                        End If

                        ' The raw flag text is shown as stored, which may be empty when the column
                        ' is null.
                        writer.AppendRow(New Object() {String.Empty, MessageText.cos(), metadataExists}, False)

                        ' The extraction rows appear only when metadata existed. The second row
                        ' either links to the extraction log or shows the coy text.
                        If showMetadata Then
                            writer.AppendRow(New Object() {String.Empty, MessageText.cot(), IIf(hasExtractionError, MessageText.cou(), MessageText.cov())}, False)
                            If hasExtractionError Then
                                ' Passing True for link makes GridRowWriter call AddLinkRow with
                                ' index 2. That underlines the third cell (the file path) and
                                ' stores 2 in the row's Tag, which OpenLinkedFile reads on Enter
                                ' or double-click. Table writers ignore the link flag.
                                writer.AppendRow(New Object() {String.Empty, MessageText.cow(), ActivityLogPath & MessageText.cox()}, True, True)
                            Else
                                writer.AppendRow(New Object() {String.Empty, MessageText.cow(), MessageText.coy()}, False)
                            End If
                        End If
                        ' A one-cell blank row separates the task block from the library pairs.
                        writer.AppendRow(New Object() {String.Empty}, False)
                    End If
                End If

                ' This part runs whenever the result file loaded. The pair, library, content-type
                ' and field tables come from the settings file and are empty when it was missing.
                If Not (taskData.GetTaskLibrarySettings() Is Nothing) Then
                    Dim pairs As LibrarySettings.ExportLibraryPairDataTable = taskData.GetTaskLibrarySettings().ExportLibraryPair
                    Dim pairIndex As Int32 = 0
                    Dim pairCount As Int32 = pairs.Rows.Count
                    Dim libraries As LibrarySettings.LibraryDataTable = taskData.GetTaskLibrarySettings().Library
                    Dim contentTypes As LibrarySettings.ContentTypeDataTable = taskData.GetTaskLibrarySettings().ContentType
                    Dim libraryColumns As LibrarySettings.LibraryColumnDataTable = taskData.GetTaskLibrarySettings().LibraryColumn
                    Dim associatedFields As LibrarySettings.AssociatedFieldDataTable = taskData.GetTaskLibrarySettings().AssociatedField
                    Dim externalTypes As LibrarySettings.ExternalContentTypeDataTable = taskData.GetTaskLibrarySettings().ExternalContentType
                    Dim pairNumber As Int32 = 1
                    ' The bold pair heading is written only when at least one pair exists.
                    If pairCount > 0 Then
                        writer.AppendRow(New Object() {MessageText.coz(), String.Empty, String.Empty}, True)
                    End If

                    ' Pairs are visited in table order. ExportIndex supplies both the displayed
                    ' number and the key for the external-type and field lookups.
                    For Each pair As LibrarySettings.ExportLibraryPairRow In pairs.Rows
                        Dim exportIndex As Int32 = pair.ExportIndex
                        Dim destinationName As String = pair.DestinationName
                        ' Rows.Find searches the Library table's primary key. A pair whose
                        ' destination library is not found is skipped entirely, with no heading
                        ' row.
                        Dim library As LibrarySettings.LibraryRow = CType(libraries.Rows.Find(destinationName), LibrarySettings.LibraryRow)
                        If Not (library Is Nothing) Then
                            ' ExportIndex is zero-based, so an index of 0 is shown as 1 followed
                            ' by cpa.
                            pairNumber = exportIndex + 1
                            writer.AppendRow(New Object() {pairNumber & MessageText.cpa(), destinationName, pair.Remarks}, True)
                            ' External content types belong to the pair (matched by export index)
                            ' and are sorted by clv. The library's own content types below are
                            ' matched by library name.
                            Dim externalRows As DataRow() = externalTypes.Select(MessageText.cpb() & ValueFormatter.Quotes(exportIndex), MessageText.clv())

                            Dim contentTypeRows As DataRow() = contentTypes.Select(MessageText.cmp() & ValueFormatter.Quotes(library.Name), MessageText.clv())

                            ' The content-type section appears only when the pair lists external
                            ' types. Its rows compare each external type against the library's
                            ' content types.
                            If externalRows.Length > 0 Then
                                Dim separator As String = MessageText.bef()
                                Dim contentTypeNames As New List(Of String)
                                writer.AppendRow(New Object() {MessageText.cpc(), MessageText.cpd()}, True)
                                writer.AppendRow(New Object() {String.Empty, MessageText.clv(), MessageText.cpe()}, True)
                                For Each contentType As LibrarySettings.ContentTypeRow In contentTypeRows

                                    ' Names are lowered with the invariant culture so the
                                    ' membership test ignores case. For example, Invoice and
                                    ' INVOICE both become invoice.
                                    contentTypeNames.Add(contentType.Name.ToLowerInvariant)

                                Next
                                For Each externalType As LibrarySettings.ExternalContentTypeRow In externalRows

                                    Try
                                        ' bkj when the library has a content type of that name,
                                        ' bkh otherwise.
                                        Dim existsText As String = CStr(IIf(contentTypeNames.Contains(externalType.Name.ToLowerInvariant), MessageText.bkj(), MessageText.bkh()))
                                        Dim typeText As String = ""
                                        ' Only the two SourceType values shown get a label; any
                                        ' other value leaves the type cell empty.
                                        Select Case externalType.Type
                                            Case SourceType.InternalContentType
                                                typeText = MessageText.cpf()
                                            Case SourceType.ExternalContentType
                                                typeText = MessageText.cpg()
                                        End Select
                                        ' A failure on one external type is logged and the loop
                                        ' moves to the next, so one bad row does not drop the
                                        ' rest.
                                        writer.AppendRow(New Object() {String.Empty, externalType.Name, existsText, typeText}, False)
                                    Catch ex As Exception
                                        LogHost.GetErrorLogWriter().WriteToLog(MessageText.coo(), MessageText.clt(), ex.Message)
                                    End Try

                                Next

                            End If

                            ' Associated fields for the pair are selected by the same export-index
                            ' filter and sorted by cph.
                            Dim fieldRows As DataRow() = associatedFields.Select(MessageText.cpb() & ValueFormatter.Quotes(exportIndex), MessageText.cph())
                            Dim hasFields As Boolean = False
                            If fieldRows.Length > 0 Then
                                writer.AppendRow(New Object() {MessageText.cpi(), MessageText.cpj()}, True)
                                writer.AppendRow(New Object() {String.Empty, MessageText.cpk(), MessageText.cpe()}, True)
                                hasFields = True

                                Dim isRequired As Boolean = False
                                Dim isChecked As Boolean = False
                                Dim fieldSource As SourceType = SourceType.InternalColumn
                                For Each field As LibrarySettings.AssociatedFieldRow In fieldRows
                                    Try
                                        isRequired = field.Required
                                        fieldSource = CType(field.SourceType, SourceType)
                                        Dim fieldName As String = field.Name
                                        ' A field with a Type is shown as name, cmv, type, bec.
                                        ' One without a Type is shown by its source column name
                                        ' and source column type, wrapped in cmv and cmx.
                                        If field.Type <> String.Empty Then
                                            fieldName = fieldName & MessageText.cmv() & field.Type & MessageText.bec()
                                            writer.AppendRow(New Object() {String.Empty, fieldName, field.Exists}, False)
                                        Else
                                            writer.AppendRow(New Object() {String.Empty, field.SourceColumnName & MessageText.cmv() & field.SourceColumnType & MessageText.cmx(), field.Exists}, False)
                                        End If
                                    Catch ex As Exception
                                        LogHost.GetErrorLogWriter().WriteToLog(MessageText.coo(), MessageText.clt(), ex.Message)
                                    End Try

                                Next
                            End If

                        End If
                    Next

                End If

            Else
                ' Unlike LoadStatistics, the missing-result message is written bold here.
                writer.AppendRow(New Object() {MessageText.cmy()}, True)
            End If

            ' A single OnEndPage sends every buffered row when the writer is a DetailsTableWriter.
            writer.OnEndPage()
            ProgressWindow.ShowStatusText(writer.ProcessText, 100)
        Catch ex As Exception
            LogHost.GetErrorLogWriter().WriteToLog(MessageText.coo(), MessageText.clt(), ex.Message)
        Finally
            taskData = Nothing
            ' Runs after failures too, so a grid load always ends with painting resumed.
            writer.OnEnd()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the activity log in two phases. The first opens an OLE DB connection to
    ''' ActivityLogPath &amp; cnb, counts the rows of each category for the toggle captions, and
    ''' opens a reader over the chosen categories. The second streams rows into the writer, either
    ''' in sheet-sized pages for PagedTableWriter or in one pass for any other writer.
    ''' </summary>
    Private Sub LoadActivityLog(ByVal writer As IRowWriter, Optional ByVal showErrors As Boolean = True, Optional ByVal showWarnings As Boolean = True, Optional ByVal showIgnored As Boolean = True, Optional ByVal showSuccess As Boolean = True)

        Dim connection As OleDb.OleDbConnection = Nothing
        Dim reader As OleDb.OleDbDataReader = Nothing
        Dim readCommand As OleDb.OleDbCommand = Nothing

        Dim totalCount As Int64 = 0

        Dim countCommand As OleDb.OleDbCommand = Nothing

        Dim isReady As Boolean = False

        Dim query As String = String.Empty
        Dim provider As String = MessageText.cnv()

        Try

            ' The connection string comes from SheetReader for the log file and the cnv provider;
            ' LoadSourceLog opens the same file with the cna provider.
            Dim connectionText As New System.Text.StringBuilder(SheetReader.GenerateConnectionString(ActivityLogPath & MessageText.cnb(), provider))
            connection = New OleDb.OleDbConnection(connectionText.ToString)
            connection.Open()

            totalCount = 0
            countCommand = New OleDb.OleDbCommand
            countCommand.Connection = connection

            ' The first scalar is the overall row count. It sets both the writer's TotalRowCount
            ' and the one-pass read limit.
            countCommand.CommandText = MessageText.cnw()
            totalCount = Convert.ToInt64(countCommand.ExecuteScalar())

            ' The four category counts are shown on the toggle buttons whether or not a category
            ' is selected.
            countCommand.CommandText = MessageText.cnx()
            Dim errorCount As Int64 = Convert.ToInt64(countCommand.ExecuteScalar())

            countCommand.CommandText = MessageText.cny()
            Dim warningCount As Int64 = Convert.ToInt64(countCommand.ExecuteScalar())

            countCommand.CommandText = MessageText.cnz()
            Dim ignoredCount As Int64 = Convert.ToInt64(countCommand.ExecuteScalar())

            countCommand.CommandText = MessageText.coa()
            Dim successCount As Int64 = Convert.ToInt64(countCommand.ExecuteScalar())

            ' The captions are the count followed by a category suffix, so they stay current after
            ' every reload.
            activityErrorButton.Text = errorCount & MessageText.cnn()
            activityWarningButton.Text = warningCount & MessageText.cno()
            activityIgnoredButton.Text = ignoredCount & MessageText.cob()
            activitySuccessButton.Text = successCount & MessageText.coc()
            Dim warningFilter As String = String.Empty
            Dim errorFilter As String = String.Empty
            Dim ignoredFilter As String = String.Empty
            Dim successFilter As String = String.Empty
            ' Each enabled category contributes one filter clause; a disabled one contributes
            ' nothing.
            If showWarnings Then
                warningFilter = MessageText.cod()
            Else
                warningFilter = ""
            End If
            If showErrors Then
                errorFilter = MessageText.coe()
            Else
                errorFilter = ""
            End If
            If showIgnored Then
                ignoredFilter = MessageText.cof()
            Else
                ignoredFilter = ""
            End If
            If showSuccess Then
                successFilter = MessageText.cog()
            Else
                successFilter = ""
            End If
            ' Clauses are appended to the base coh text in the fixed order warnings, errors,
            ' ignored, success, each preceded by coi. For example, with only errors enabled the
            ' query is coh & coi & coe, and with none enabled it is coh alone.
            query = MessageText.coh()
            If Not (String.IsNullOrEmpty(warningFilter)) Then
                query = query & MessageText.coi() & warningFilter
            End If
            If Not (String.IsNullOrEmpty(errorFilter)) Then
                query = query & MessageText.coi() & errorFilter
            End If
            If Not (String.IsNullOrEmpty(ignoredFilter)) Then
                query = query & MessageText.coi() & ignoredFilter
            End If
            If Not (String.IsNullOrEmpty(successFilter)) Then
                query = query & MessageText.coi() & successFilter
            End If

            ' The reader keeps the connection busy until the second phase has finished, so only
            ' the commands are released in this Finally.
            readCommand = New OleDb.OleDbCommand(query, connection)
            reader = readCommand.ExecuteReader()
            ' isReady is True only when the reader was opened. Any earlier failure leaves it
            ' False, and the second phase then writes the com row.
            isReady = True

        Catch ex As Exception
            ' Failures here are logged only. The second phase still runs and reports the empty
            ' result to the writer.
            LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.coj(), New Object() {MessageText.cnf(), ex.Message})
        Finally
            If Not (countCommand Is Nothing) Then
                countCommand.Dispose()
                countCommand = Nothing
            End If
            If Not (readCommand Is Nothing) Then
                readCommand.Dispose()
                readCommand = Nothing
            End If
        End Try

        ' batchSize starts as the overall count. That is the row limit for the one-pass branch,
        ' while the paged branch replaces it per page.
        Dim processed As Int64 = 0
        Dim batchSize As Int64 = totalCount
        Try

            ' The count is set before OnStart. PagedTableWriter uses it as its remaining-rows
            ' budget, and GridRowWriter stores it as its only count.
            writer.TotalRowCount = totalCount
            writer.OnStart()
            ProgressWindow.__nf0af8cc65dc0498c2851cd99(True)

            ' All three conditions are plain values, so the non-short-circuit And is harmless. A
            ' zero count skips reading even if the reader is open.
            If isReady And batchSize > 0 And Not (reader Is Nothing) Then
                Dim severity As Int32 = 0

                ' The paged branch is reserved for PagedTableWriter, the writer ExportToWorkbook
                ' uses for the activity log.
                If TypeOf writer Is PagedTableWriter Then

                    ' Each pass consumes one page. For example, 150000 rows give pages of 65535,
                    ' 65535 and 18930, leaving TotalRowCount at 84465, then 18930, then 0, where
                    ' the loop stops.
                    While writer.TotalRowCount > 0 And isReady
                        Try
                            ' OnBeginPage works out this page's size and creates the next sheet,
                            ' so PageRowCount must be read after it.
                            writer.OnBeginPage()
                            processed = 0
                            batchSize = writer.PageRowCount
                            ' Stops at the page size or when the reader runs out, whichever comes
                            ' first.
                            While processed < batchSize AndAlso reader.Read()
                                Dim firstValue As Double = 0.0
                                Dim secondValue As Double = 0.0
                                Dim thirdValue As Double = 0.0
                                ' Six values in the order bxo, cgs, cng, cjf, cjd, cjh, with
                                ' DBNull replaced by an empty string before it reaches the table.
                                writer.AppendRow(New Object() {IIf(reader(MessageText.bxo()) Is DBNull.Value, String.Empty, reader(MessageText.bxo())), IIf(reader(MessageText.cgs()) Is DBNull.Value, String.Empty, reader(MessageText.cgs())), IIf(reader(MessageText.cng()) Is DBNull.Value, String.Empty, reader(MessageText.cng())), IIf(reader(MessageText.cjf()) Is DBNull.Value, String.Empty, reader(MessageText.cjf())), IIf(reader(MessageText.cjd()) Is DBNull.Value, String.Empty, reader(MessageText.cjd())), IIf(reader(MessageText.cjh()) Is DBNull.Value, String.Empty, reader(MessageText.cjh()))}, False, False, False)
                                processed += 1
                                ' Progress is per page, so it restarts from 0 on each new sheet.
                                ProgressWindow.ShowStatusText(writer.ProcessText, CInt(processed / batchSize * 100))
                                If ProgressWindow.CancelRequested() Then Exit While
                            End While
                        Catch ex As Exception
                            ' Clearing isReady ends the outer loop after the Finally has committed
                            ' whatever the page buffered.
                            isReady = False
                            LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.coj(), New Object() {MessageText.cok(), ex.Message})
                            MessageBox.Show(CType(ProgressWindow.StatusWindow(), IWin32Window), ex.Message, writer.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally
                            ' The page is committed even after an error or a cancel, so rows read
                            ' so far are saved.
                            writer.OnEndPage()
                        End Try
                        ' Checking again after the commit stops the outer loop when the inner loop
                        ' left because of a cancel.
                        If ProgressWindow.CancelRequested() Then Exit While
                    End While

                Else
                    ' The one-pass branch, used for grid loading, reads up to the overall count in
                    ' a single loop without calling OnBeginPage or OnEndPage.
                    While processed < batchSize AndAlso reader.Read()
                        Dim firstValue As Double = 0.0
                        Dim secondValue As Double = 0.0
                        Dim thirdValue As Double = 0.0
                        ' The col field is parsed as an integer when present. Int32.TryParse sets
                        ' severity to 0 when the text is not a number.
                        If Not (reader(MessageText.col()) Is DBNull.Value) Then
                            Int32.TryParse(CStr(reader(MessageText.col())), severity)
                        End If
                        ' Seven values match the grid's seven columns, with cgs written twice so
                        ' the hidden and visible copies of that column hold the same text. A
                        ' severity of -5 sets the highlight flag, which AddGridRow renders in red.
                        writer.AppendRow(New Object() {IIf(reader(MessageText.cgs()) Is DBNull.Value, String.Empty, reader(MessageText.cgs())), IIf(reader(MessageText.bxo()) Is DBNull.Value, String.Empty, reader(MessageText.bxo())), IIf(reader(MessageText.cgs()) Is DBNull.Value, String.Empty, reader(MessageText.cgs())), IIf(reader(MessageText.cng()) Is DBNull.Value, String.Empty, reader(MessageText.cng())), IIf(reader(MessageText.cjf()) Is DBNull.Value, String.Empty, reader(MessageText.cjf())), IIf(reader(MessageText.cjd()) Is DBNull.Value, String.Empty, reader(MessageText.cjd())), IIf(reader(MessageText.cjh()) Is DBNull.Value, String.Empty, reader(MessageText.cjh()))}, False, False, (severity = -5))
                        processed += 1
                        ProgressWindow.ShowStatusText(writer.ProcessText, CInt(processed / batchSize * 100))
                        If ProgressWindow.CancelRequested() Then Exit While
                    End While
                End If

            Else
                ' Written when phase one failed or counted no rows. The first cell is empty so the
                ' message lands in the second column.
                writer.AppendRow(New Object() {String.Empty, MessageText.com()}, False)
            End If

            ProgressWindow.ShowStatusText(writer.ProcessText, 100)
            ' OnEnd is inside the Try here, so a failure skips it. The Finally below still resumes
            ' grid painting directly.
            writer.OnEnd()

        Catch ex As Exception
            LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.coj(), New Object() {MessageText.con(), MessageText.cnh(), ex.Message})
        Finally
            ' Reader and connection are closed only here, after every row has been read.
            WindowRedrawLock.LockWindowPainting(IntPtr.Zero)
            If Not (reader Is Nothing) Then
                If Not (reader.IsClosed) Then reader.Close()
                reader = Nothing
            End If
            If Not (connection Is Nothing) Then
                If Not (connection.State = ConnectionState.Closed) Then connection.Close()
                connection.Dispose()
                connection = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Loads the metadata log with the same two-phase structure as LoadActivityLog, against
    ''' ActivityLogPath &amp; cnk. Only error and warning counts are taken, and the query is picked
    ''' from four fixed texts, one per combination of the two flags.
    ''' </summary>
    Private Sub LoadMetadataLog(ByVal writer As IRowWriter, Optional ByVal showWarnings As Boolean = True, Optional ByVal showErrors As Boolean = True)

        Dim connection As OleDb.OleDbConnection = Nothing
        Dim reader As OleDb.OleDbDataReader = Nothing
        Dim readCommand As OleDb.OleDbCommand = Nothing

        Dim totalCount As Int64 = 0

        Dim countCommand As OleDb.OleDbCommand = Nothing

        Dim isReady As Boolean = False

        Dim query As String = String.Empty
        Dim provider As String = MessageText.cna()
        Try

            ' A different file from the activity log, opened with the cna provider.
            Dim connectionText As New System.Text.StringBuilder(SheetReader.GenerateConnectionString(ActivityLogPath & MessageText.cnk(), provider))
            connection = New OleDb.OleDbConnection(connectionText.ToString)
            connection.Open()

            totalCount = 0
            countCommand = New OleDb.OleDbCommand
            countCommand.Connection = connection

            ' Overall count first; it bounds the one-pass branch and seeds the writer's page
            ' budget.
            countCommand.CommandText = MessageText.cnl()
            totalCount = Convert.ToInt64(countCommand.ExecuteScalar())

            countCommand.CommandText = MessageText.cnm()
            Dim errorCount As Int64 = Convert.ToInt64(countCommand.ExecuteScalar())

            countCommand.CommandText = MessageText.ekn()
            Dim warningCount As Int64 = Convert.ToInt64(countCommand.ExecuteScalar())

            ' Only two buttons get counts; the ignored and success buttons were hidden in
            ' Initialize.
            metadataErrorButton.Text = errorCount & MessageText.cnn()
            metadataWarningButton.Text = warningCount & MessageText.cno()

            ' Exactly one branch matches any pair of flags. For example, warnings on and errors
            ' off selects cnq.
            If showWarnings And showErrors Then
                query = MessageText.cnp()
            ElseIf showWarnings And Not showErrors Then
                query = MessageText.cnq()
            ElseIf Not showWarnings And showErrors Then
                query = MessageText.cnr()
            ElseIf Not showWarnings And Not showErrors Then
                query = MessageText.cns()
            End If

            ' The reader outlives this block; only the commands are released in the Finally.
            readCommand = New OleDb.OleDbCommand(query, connection)
            reader = readCommand.ExecuteReader()
            isReady = True

        Catch ex As Exception
            LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.cnt(), New Object() {MessageText.cnf(), ex.Message})
        Finally
            If Not (countCommand Is Nothing) Then
                countCommand.Dispose()
                countCommand = Nothing
            End If
            If Not (readCommand Is Nothing) Then
                readCommand.Dispose()
                readCommand = Nothing
            End If
        End Try

        Dim processed As Int64 = 0
        Dim batchSize As Int64 = totalCount
        Try

            ' As in the activity loader, the count is set before OnStart so a paged writer can
            ' plan its sheets.
            writer.TotalRowCount = totalCount
            writer.OnStart()
            ProgressWindow.__nf0af8cc65dc0498c2851cd99(True)

            ' A zero count, an unopened reader or a failed first phase leads to the single cnu
            ' row.
            If isReady And batchSize > 0 And Not (reader Is Nothing) Then

                ' The paged branch is for ChunkedTableWriter, which ExportToWorkbook uses for both
                ' the metadata and the source logs.
                If TypeOf writer Is ChunkedTableWriter Then

                    ' Each pass creates one sheet of at most 65535 rows, then commits it in the
                    ' Finally.
                    While writer.TotalRowCount > 0 And isReady
                        Try
                            writer.OnBeginPage()
                            processed = 0
                            batchSize = writer.PageRowCount
                            While processed < batchSize AndAlso reader.Read()
                                Dim firstValue As Double = 0.0
                                Dim secondValue As Double = 0.0
                                ' Six values in sheet order, with DBNull turned into empty
                                ' strings.
                                writer.AppendRow(New Object() {IIf(reader(MessageText.bxo()) Is DBNull.Value, String.Empty, reader(MessageText.bxo())), IIf(reader(MessageText.cgs()) Is DBNull.Value, String.Empty, reader(MessageText.cgs())), IIf(reader(MessageText.cng()) Is DBNull.Value, String.Empty, reader(MessageText.cng())), IIf(reader(MessageText.cjf()) Is DBNull.Value, String.Empty, reader(MessageText.cjf())), IIf(reader(MessageText.cjd()) Is DBNull.Value, String.Empty, reader(MessageText.cjd())), IIf(reader(MessageText.cjh()) Is DBNull.Value, String.Empty, reader(MessageText.cjh()))}, False, False, False)
                                processed += 1
                                ProgressWindow.ShowStatusText(writer.ProcessText, CInt(processed / batchSize * 100))
                                If ProgressWindow.CancelRequested() Then Exit While
                            End While
                        Catch ex As Exception
                            isReady = False
                            LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.cnt(), New Object() {MessageText.cnh(), ex.Message})
                            MessageBox.Show(CType(ProgressWindow.StatusWindow(), IWin32Window), ex.Message, writer.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally
                            writer.OnEndPage()
                        End Try
                    End While

                Else
                    ' The one-pass branch for grid loading reads up to the overall count.
                    While processed < batchSize AndAlso reader.Read()
                        Dim firstValue As Double = 0.0
                        Dim secondValue As Double = 0.0
                        ' Seven values matching the metadata grid, with cgs repeated for the
                        ' hidden and visible copies of that column; no row is highlighted here.
                        writer.AppendRow(New Object() {IIf(reader(MessageText.cgs()) Is DBNull.Value, String.Empty, reader(MessageText.cgs())), IIf(reader(MessageText.bxo()) Is DBNull.Value, String.Empty, reader(MessageText.bxo())), IIf(reader(MessageText.cgs()) Is DBNull.Value, String.Empty, reader(MessageText.cgs())), IIf(reader(MessageText.cng()) Is DBNull.Value, String.Empty, reader(MessageText.cng())), IIf(reader(MessageText.cjf()) Is DBNull.Value, String.Empty, reader(MessageText.cjf())), IIf(reader(MessageText.cjd()) Is DBNull.Value, String.Empty, reader(MessageText.cjd())), IIf(reader(MessageText.cjh()) Is DBNull.Value, String.Empty, reader(MessageText.cjh()))}, False, False, False)
                        processed += 1
                        ProgressWindow.ShowStatusText(writer.ProcessText, CInt(processed / batchSize * 100))
                        If ProgressWindow.CancelRequested() Then Exit While
                    End While
                End If

            Else
                ' Shown when nothing could be read or the count was zero.
                writer.AppendRow(New Object() {MessageText.cnu()}, False)
            End If

            ProgressWindow.ShowStatusText(MessageText.clk(), 100)

        Catch ex As Exception
            LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.cnt(), New Object() {MessageText.cnh(), ex.Message})
        Finally
            ' OnEnd runs before the reader closes, so a grid load resumes painting even after a
            ' failure.
            writer.OnEnd()
            If Not (reader Is Nothing) Then
                If Not (reader.IsClosed) Then reader.Close()
                reader = Nothing
            End If
            If Not (connection Is Nothing) Then
                If Not (connection.State = ConnectionState.Closed) Then connection.Close()
                connection.Dispose()
                connection = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Loads the source log: it counts rows with cnc, opens a reader with cnd, then streams
    ''' six-value rows through the paged loop. There is no type check on the writer, so the same
    ''' loop serves both the grid and the ChunkedTableWriter used for export.
    ''' </summary>
    Private Sub LoadSourceLog(ByVal writer As IRowWriter)

        Dim connection As OleDb.OleDbConnection = Nothing
        Dim reader As OleDb.OleDbDataReader = Nothing
        Dim readCommand As OleDb.OleDbCommand = Nothing

        Dim totalCount As Int64 = 0

        Dim countCommand As OleDb.OleDbCommand = Nothing

        Dim isReady As Boolean = False

        Dim provider As String = MessageText.cna()

        Try

            ' Same file as the activity log (cnb) but opened with the cna provider.
            Dim connectionText As New System.Text.StringBuilder(SheetReader.GenerateConnectionString(ActivityLogPath & MessageText.cnb(), provider))
            connection = New OleDb.OleDbConnection(connectionText.ToString)
            connection.Open()

            totalCount = 0
            countCommand = New OleDb.OleDbCommand
            countCommand.Connection = connection

            countCommand.CommandText = MessageText.cnc()
            totalCount = Convert.ToInt64(countCommand.ExecuteScalar())

            ' No filter options exist for this log; the query is fixed.
            readCommand = New OleDb.OleDbCommand(MessageText.cnd(), connection)
            reader = readCommand.ExecuteReader()
            isReady = True

        Catch ex As Exception
            LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.cne(), New Object() {MessageText.cnf(), ex.Message})
        Finally
            If Not (countCommand Is Nothing) Then
                countCommand.Dispose()
                countCommand = Nothing
            End If
            If Not (readCommand Is Nothing) Then
                readCommand.Dispose()
                readCommand = Nothing
            End If
        End Try

        Dim processed As Int64 = 0

        ' With GridRowWriter the paged loop runs once. TotalRowCount and PageRowCount both return
        ' the stored count, and OnEndPage zeroes it. For example, 120 rows are read as one page of
        ' 120 and the loop then ends.
        Dim batchSize As Int64 = totalCount
        Try

            writer.TotalRowCount = totalCount
            writer.OnStart()
            ProgressWindow.__nf0af8cc65dc0498c2851cd99(True)

            ' A failed first phase or a zero count skips reading and writes the cni row.
            If isReady And batchSize > 0 And Not (reader Is Nothing) Then
                ' Each pass asks the writer for the next page. A ChunkedTableWriter splits large
                ' logs into sheets of at most 65535 rows.
                While writer.TotalRowCount > 0 And isReady
                    Try
                        writer.OnBeginPage()
                        processed = 0
                        ' Read after OnBeginPage, which sets the page size.
                        batchSize = writer.PageRowCount
                        While processed < batchSize AndAlso reader.Read()
                            Dim firstValue As Double = 0.0
                            ' Six values, matching both the source grid columns and the sheet's
                            ' insert parameters, with DBNull turned into empty strings.
                            writer.AppendRow(New Object() {IIf(reader(MessageText.bxo()) Is DBNull.Value, String.Empty, reader(MessageText.bxo())), IIf(reader(MessageText.cgs()) Is DBNull.Value, String.Empty, reader(MessageText.cgs())), IIf(reader(MessageText.cng()) Is DBNull.Value, String.Empty, reader(MessageText.cng())), IIf(reader(MessageText.cjf()) Is DBNull.Value, String.Empty, reader(MessageText.cjf())), IIf(reader(MessageText.cjd()) Is DBNull.Value, String.Empty, reader(MessageText.cjd())), IIf(reader(MessageText.cjh()) Is DBNull.Value, String.Empty, reader(MessageText.cjh()))}, False, False, False)
                            processed += 1
                            ProgressWindow.ShowStatusText(writer.ProcessText, CInt(processed / batchSize * 100))
                            If ProgressWindow.CancelRequested() Then Exit While
                        End While
                    Catch ex As Exception
                        isReady = False
                        LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.cne(), New Object() {MessageText.cnh(), ex.Message})
                        MessageBox.Show(CType(ProgressWindow.StatusWindow(), IWin32Window), ex.Message, writer.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Finally
                        ' Commits the page even after an error, so rows already read are kept.
                        writer.OnEndPage()
                    End Try
                End While
            Else
                ' Message row for an empty or unreadable log.
                writer.AppendRow(New Object() {MessageText.cni()}, False)
            End If
            ProgressWindow.ShowStatusText(MessageText.cnj(), 100)

        Catch ex As Exception
            LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.cne(), New Object() {MessageText.cnh(), ex.Message})
        Finally
            ' OnEnd runs before the reader and connection are closed.
            writer.OnEnd()
            If Not (reader Is Nothing) Then
                If Not (reader.IsClosed) Then reader.Close()
                reader = Nothing
            End If
            If Not (connection Is Nothing) Then
                If Not (connection.State = ConnectionState.Closed) Then connection.Close()
                connection.Dispose()
                connection = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes one block per library from the settings file: a bold numbered heading with the
    ''' library's status, yes/no option rows whose set depends on the library kind, then its content
    ''' types and its columns. Loading and error handling match LoadStatistics and
    ''' LoadExportDetails, so a missing result file suppresses the listing.
    ''' </summary>
    Private Sub LoadLibrarySettings(ByVal writer As IRowWriter)
        Dim hasResult As Boolean = False
        Dim taskData As ListUpdaterEngine.TaskRunnerCore = Nothing

        Try
            writer.OnStart()

            Try
                taskData = New ListUpdaterEngine.TaskRunnerCore(String.Empty, String.Empty, Nothing)
                Dim resultFile As String = ActivityLogPath & MessageText.clr()
                If IO.File.Exists(resultFile) Then
                    taskData.GetExportProcessResult().ReadXml(resultFile)
                    hasResult = True
                End If
                Dim settingsFile As String = ActivityLogPath & MessageText.cls()
                If IO.File.Exists(settingsFile) Then
                    taskData.GetTaskLibrarySettings().ReadXml(settingsFile)
                End If
            Catch ex As Exception
                LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.clt(), ex.Message)
                writer.AppendRow(New Object() {ex.Message}, True)
            End Try

            ' The listing needs the result file because each library's status comes from its
            ' statistics rows.
            If hasResult Then
                Dim statistics As ExportProcessResult.ListProcessStatisticsDataTable = taskData.GetExportProcessResult().ListProcessStatistics
                Dim details As ExportProcessResult.TaskProcessDetailsDataTable = taskData.GetExportProcessResult().TaskProcessDetails

                Dim detailsRow As ExportProcessResult.TaskProcessDetailsRow = Nothing

                ' The detail values read here do not affect the rows written below.
                If details.Rows.Count = 1 Then
                    detailsRow = CType(details.Rows(0), ExportProcessResult.TaskProcessDetailsRow)
                    If Not (detailsRow Is Nothing) Then

                        Dim hasExtractionError As Boolean = detailsRow.DoesContainExtractionError
                        Dim errorCount As Int32 = detailsRow.TotalTaskErrorCount

                    End If
                End If

                If Not (taskData.GetTaskLibrarySettings() Is Nothing) Then

                    Dim libraryIndex As Int32 = 0
                    Dim libraries As LibrarySettings.LibraryDataTable = taskData.GetTaskLibrarySettings().Library
                    Dim contentTypes As LibrarySettings.ContentTypeDataTable = taskData.GetTaskLibrarySettings().ContentType
                    Dim libraryColumns As LibrarySettings.LibraryColumnDataTable = taskData.GetTaskLibrarySettings().LibraryColumn
                    Dim associatedFields As LibrarySettings.AssociatedFieldDataTable = taskData.GetTaskLibrarySettings().AssociatedField
                    Dim externalTypes As LibrarySettings.ExternalContentTypeDataTable = taskData.GetTaskLibrarySettings().ExternalContentType

                    Dim libraryCount As Int32 = libraries.Rows.Count
                    Dim libraryNumber As Int32 = 1
                    ' The rows are read as untyped DataRows by column name, so every value is
                    ' reached through a MessageText key.
                    For Each library As DataRow In libraries.Rows

                        ' This library's statistics rows, sorted by clw, so the status chosen
                        ' below depends on that order.
                        Dim libraryRows As DataRow() = statistics.Select(MessageText.clu() & ValueFormatter.Quotes(library(MessageText.clv())), MessageText.clw())

                        ' Stays empty when the library has no statistics rows, leaving the
                        ' heading's status cell blank.
                        Dim libraryStatus As String = String.Empty
                        Dim libraryKind As Int32 = 0

                        For Each stat As DataRow In libraryRows
                            ' The first row always sets the status. Later rows replace it only
                            ' when their clx value is not 1. For example, rows with clx 1, 2, 1, 3
                            ' and statuses A, B, C, D end with D.
                            If libraryStatus = String.Empty Or stat(MessageText.clx()) <> 1 Then
                                libraryStatus = CStr(stat(MessageText.cjd()))
                            End If
                        Next

                        ' The kind chooses between two sets of option rows. A DBNull here fails
                        ' CInt and ends the whole listing through the outer Catch.
                        libraryKind = CInt(library(MessageText.cly()))

                        ' The heading joins the running library number, clz and the library's clv
                        ' value, with the status in the third column.
                        writer.AppendRow(New Object() {libraryNumber & MessageText.clz() & library(MessageText.clv()), String.Empty, libraryStatus}, True)
                        libraryNumber += 1

                        writer.AppendRow(New Object() {MessageText.cma(), MessageText.cmb(), MessageText.cjz()}, True)
                        ' Option values pass through CBool, so each must be a Boolean or
                        ' convertible text. YesNoText turns them into the bkj or bkh text.
                        writer.AppendRow(New Object() {String.Empty, MessageText.cmc(), YesNoText(CBool(library(MessageText.cmd())))}, False)

                        ' Kind 1 shows three options (cmf, cmh, cmj); any other kind shows two
                        ' (cmh, cmm). Both sets read cmh, under different labels.
                        If libraryKind = 1 Then
                            writer.AppendRow(New Object() {String.Empty, MessageText.cme(), YesNoText(CBool(library(MessageText.cmf())))}, False)
                            writer.AppendRow(New Object() {String.Empty, MessageText.cmg(), YesNoText(CBool(library(MessageText.cmh())))}, False)
                            writer.AppendRow(New Object() {String.Empty, MessageText.cmi(), YesNoText(CBool(library(MessageText.cmj())))}, False)
                        Else
                            writer.AppendRow(New Object() {String.Empty, MessageText.cmk(), YesNoText(CBool(library(MessageText.cmh())))}, False)
                            writer.AppendRow(New Object() {String.Empty, MessageText.cml(), YesNoText(CBool(library(MessageText.cmm())))}, False)

                        End If
                        ' This option row is written for every library kind.
                        writer.AppendRow(New Object() {String.Empty, MessageText.cmn(), YesNoText(CBool(library(MessageText.cmo())))}, False)

                        ' Content types are matched to the library by name through cmp, in the
                        ' order the table holds them.
                        Dim contentTypeRows As DataRow() = contentTypes.Select(MessageText.cmp() & ValueFormatter.Quotes(library(MessageText.clv())))

                        If contentTypeRows.Length > 0 Then
                            writer.AppendRow(New Object() {MessageText.cmq(), MessageText.bfz()}, True)
                            ' Only the first content type gets the bef suffix, because it is
                            ' cleared after the first row. For example, types X and Y are written
                            ' as X followed by bef, then Y alone.
                            Dim suffix As String = MessageText.bef()

                            For Each contentType As DataRow In contentTypeRows

                                ' Content type names go in the second column, under the bold cmq
                                ' and bfz heading row.
                                writer.AppendRow(New Object() {String.Empty, contentType(MessageText.clv()) & suffix}, False)
                                suffix = String.Empty

                            Next
                        End If

                        ' Library columns use the same name filter as content types.
                        Dim columnRows As DataRow() = libraryColumns.Select(MessageText.cmp() & ValueFormatter.Quotes(library(MessageText.clv())))

                        If columnRows.Length > 0 Then

                            writer.AppendRow(New Object() {MessageText.cmr(), MessageText.cms()}, True)
                            Dim isRequired As Boolean = False

                            For Each column As DataRow In columnRows
                                ' A missing Required value counts as not required instead of
                                ' failing the conversion.
                                If TypeOf column(MessageText.cmt()) IsNot System.DBNull Then
                                    isRequired = Convert.ToBoolean(column(MessageText.cmt()))
                                Else
                                    isRequired = False
                                End If

                                ' Each column is shown as its name, cmu or cmv depending on
                                ' whether it is required, its cmw value, then cmx.
                                writer.AppendRow(New Object() {String.Empty, column(MessageText.clv()) & IIf(isRequired, MessageText.cmu(), MessageText.cmv()) & column(MessageText.cmw()) & MessageText.cmx()}, False)
                            Next

                        End If

                        ' A one-cell blank row separates the libraries.
                        writer.AppendRow(New Object() {String.Empty}, False)
                    Next
                End If

            Else
                ' Bold message row when there is no result file.
                writer.AppendRow(New Object() {MessageText.cmy()}, True)
            End If

            writer.OnEndPage()
            ProgressWindow.ShowStatusText(writer.ProcessText, 100)
        Catch ex As Exception
            LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.cmz(), ex.Message)
        Finally
            taskData = Nothing
            writer.OnEnd()
        End Try
    End Sub

    ''' <summary>
    ''' Switches which copy of the duplicated column the activity grid shows, and re-sorts the grid.
    ''' Task types ekk and clm are left untouched.
    ''' </summary>
    Private Sub OnActivityFilterChanged(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim grid As DataGridView = CType(CType(activitySection, IActivityPageView).ContentView, DataGridView)
            ' The non-short-circuit And is harmless here because both sides are plain comparisons.
            If TaskType <> MessageText.ekk() And TaskType <> MessageText.clm() Then

                Dim showFirst As Boolean = activityFilter.SelectedIndex = 0
                ' Before Initialize has built the columns this does nothing, which keeps the
                ' constructor's SelectedIndex assignment from failing.
                If grid.Columns.Count > 0 Then
                    If showFirst Then
                        grid.Columns(MessageText.cln()).Visible = False
                        grid.Columns(MessageText.clo()).Visible = True
                        ' Index 0 shows clo and sorts ascending by bxo. Any other index shows cln
                        ' and sorts by that column instead.
                        grid.Sort(grid.Columns(MessageText.bxo()), ComponentModel.ListSortDirection.Ascending)
                    Else
                        grid.Columns(MessageText.cln()).Visible = True
                        grid.Columns(MessageText.clo()).Visible = False
                        grid.Sort(grid.Columns(MessageText.cln()), ComponentModel.ListSortDirection.Ascending)
                    End If
                End If

            End If
        Catch ex As Exception
            ' Errors, such as a missing column, are logged and leave the grid as it was.
            LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.clq(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same column switch and sort as OnActivityFilterChanged, applied to the metadata grid and
    ''' driven by metadataFilter.
    ''' </summary>
    Private Sub OnMetadataFilterChanged(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim grid As DataGridView = CType(CType(metadataSection, IActivityPageView).ContentView, DataGridView)
            If TaskType <> MessageText.ekk() And TaskType <> MessageText.clm() Then

                Dim showFirst As Boolean = metadataFilter.SelectedIndex = 0
                If grid.Columns.Count > 0 Then
                    If showFirst Then
                        grid.Columns(MessageText.cln()).Visible = False
                        grid.Columns(MessageText.clo()).Visible = True
                        grid.Sort(grid.Columns(MessageText.bxo()), ComponentModel.ListSortDirection.Ascending)
                    Else
                        grid.Columns(MessageText.cln()).Visible = True
                        grid.Columns(MessageText.clo()).Visible = False
                        grid.Sort(grid.Columns(MessageText.cln()), ComponentModel.ListSortDirection.Ascending)
                    End If
                End If

            End If
        Catch ex As Exception
            LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.clp(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the activity grid with the current state of all four toggles. The button captions
    ''' are refreshed with new counts as part of the load.
    ''' </summary>
    Private Sub OnActivityOptionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim writer As New GridRowWriter(Me, CType(CType(activitySection, IActivityPageView).ContentView, DataGridView), MessageText.cll())
        LoadActivityLog(writer, activityErrorButton.Checked, activityWarningButton.Checked, activityIgnoredButton.Checked, activitySuccessButton.Checked)
    End Sub

    ''' <summary>
    ''' Reloads the metadata grid with the current warning and error toggle states. The source
    ''' section's toggles also arrive here.
    ''' </summary>
    Private Sub OnMetadataOptionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim writer As New GridRowWriter(Me, CType(CType(metadataSection, IActivityPageView).ContentView, DataGridView), MessageText.clk())
        ' Warnings are passed before errors to match LoadMetadataLog's parameter order.
        LoadMetadataLog(writer, metadataWarningButton.Checked, metadataErrorButton.Checked)
    End Sub

#Region "Copied Metadata Code"

    ''' <summary>
    ''' This procedure adds new row in list view.
    ''' </summary>
    ''' <param name="grid">Contains grid view to add new row.</param>
    ''' <param name="values">Contains information to be displayed in rows.</param>
    ''' <param name="bold">Contains boolean variable to make row bold.</param>
    ''' <param name="highlight">Contains boolean variable to set formatting for row.</param>
    ''' <remarks></remarks>
    Private Sub AddGridRow(ByVal grid As DataGridView, ByVal values() As Object, Optional ByVal bold As Boolean = False, _
            Optional ByVal highlight As Boolean = False, _
            Optional ByVal rowAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal firstCellAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)

        ' The row is built off the grid first so that styling happens before it becomes visible.
        Dim row As New DataGridViewRow
        ' CreateCells uses the grid's column templates and fills the cells with values in order.
        ' Fewer values than columns leave the trailing cells empty.
        row.CreateCells(grid, values)
        ' The bold font is derived from the grid's default font so size and family stay the same.
        If bold Then row.DefaultCellStyle.Font = New Font(grid.DefaultCellStyle.Font, FontStyle.Bold)
        row.DefaultCellStyle.Alignment = rowAlignment
        ' Cell 0 can be aligned apart from the rest of the row. This needs the grid to have at
        ' least one column.
        row.Cells.Item(0).Style.Alignment = firstCellAlignment
        If highlight Then row.DefaultCellStyle.ForeColor = Color.Red
        ' grid.Invoke runs Rows.Add on the thread that owns the grid, so loaders may call this
        ' from another thread.
        grid.Invoke(New AddRowDelegate(AddressOf grid.Rows.Add), New Object() {row})

    End Sub

    ''' <summary>
    ''' This procedure adds new row in list view.
    ''' </summary>
    ''' <param name="grid">Contains grid view to add new row.</param>
    ''' <param name="values">Contains information to be displayed in grid view.</param>
    ''' <param name="index">Contains index.</param>
    ''' <remarks></remarks>
    Private Sub AddLinkRow(ByVal grid As DataGridView, ByVal values() As Object, ByVal underline As Boolean, ByVal index As Integer)
        ' Builds a row whose one cell holds a file path, for OpenLinkedFile to open later.
        Dim row As New DataGridViewRow
        row.CreateCells(grid, values)
        row.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
        ' The Tag records which cell holds the path; OpenLinkedFile reads the cell at this index.
        ' GridRowWriter passes 2, the third cell.
        row.Tag = index
        If underline Then
            ' Only the link cell is styled, underlined and blue, so it stands out from the label
            ' cells.
            row.Cells(index).Style.Font = New Font(grid.DefaultCellStyle.Font, FontStyle.Underline)
            row.Cells(index).Style.ForeColor = Color.Blue
        End If
        grid.Invoke(New AddRowDelegate(AddressOf grid.Rows.Add), New Object() {row})

    End Sub

    ''' <summary>
    ''' This procedure adds new row in list view at specified index.
    ''' </summary>
    ''' <param name="grid">Contains grid view to insert new row.</param>
    ''' <param name="values">Contains infomation to be displayed in grid view.</param>
    ''' <param name="index">Contains index.</param>
    ''' <param name="bold">Contains boolean variable to make row bold.</param>
    ''' <param name="alignment">Contains content alignment format.</param>
    ''' <remarks></remarks>
    Private Sub InsertGridRow(ByVal grid As DataGridView, ByVal values() As Object, Optional ByVal index As Integer = 0, _
       Optional ByVal bold As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)

        Dim row As New DataGridViewRow
        row.CreateCells(grid, values)
        If bold Then row.DefaultCellStyle.Font = New Font(grid.DefaultCellStyle.Font, FontStyle.Bold)
        row.DefaultCellStyle.Alignment = alignment

        ' An index inside the current rows inserts there; any larger index appends. For example,
        ' with 5 rows index 7 appends, while index 0 inserts at the top.
        If index < grid.Rows.Count Then
            grid.Invoke(New InsertRowDelegate(AddressOf grid.Rows.Insert), New Object() {index, row})

        Else
            grid.Invoke(New AddRowDelegate(AddressOf grid.Rows.Add), New Object() {row})
        End If

    End Sub

    ''' <summary>
    ''' This procedure clears data from grid view.
    ''' </summary>
    ''' <param name="grid">Contains grid view to clear data.</param>
    ''' <remarks></remarks>
    Private Sub ClearGridRows(ByVal grid As DataGridView)
        ' Marshalled through grid.Invoke like the other row helpers.
        grid.Invoke(New ClearRowsDelegate(AddressOf grid.Rows.Clear))
    End Sub

    ''' <summary>
    ''' This procedure auto sizes column in grid view.
    ''' </summary>
    ''' <param name="grid">Contains grid view column to be resized.</param>
    ''' <remarks></remarks>
    Private Sub FitColumns(ByVal grid As DataGridView)

        ' Fill spreads the columns across the grid once, None freezes those widths, then
        ' FitGridColumns adjusts them. Initialize repeats the same three steps inline.
        grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        WindowRedrawLock.FitGridColumns(grid)
    End Sub

    ''' <summary>
    ''' This procedure adds new column in the grid view.
    ''' </summary>
    ''' <param name="grid">Contains grid view to be added with new column.</param>
    ''' <param name="columnName">Contains column name.</param>
    ''' <param name="caption">Contains column caption.</param>
    ''' <param name="valueType">Contains column data type.</param>
    ''' <remarks></remarks>
    Private Sub AddColumn(ByVal grid As DataGridView, ByVal columnName As String, ByVal caption As String, ByVal valueType As Type)

        ' Columns.Add runs on the grid's thread through Invoke, and the index it returns is
        ' unboxed with CInt.
        Dim columnIndex As Integer = CInt(grid.Invoke(New AddColumnDelegate(AddressOf grid.Columns.Add), New Object() {columnName, caption}))
        ' ValueType is set on the calling thread, after the column exists.
        grid.Columns.Item(columnIndex).ValueType = valueType

    End Sub

#End Region

#Region "Migration Code"

    ''' <summary>
    ''' Opens the lookup dialog for the link clicked in the report.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnReportNavigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs)
        ' Recognises four pairs of report link paths. Each pair cancels the navigation and opens a
        ' LookupDialog over a different file reader, so the report itself stays on screen. Any
        ' other path navigates normally.
        Dim settings As TaskSettings = Nothing
        Try
            ' Links are matched on the URL's AbsolutePath only, so query strings and host do not
            ' affect which dialog opens.
            If e.Url.AbsolutePath = MessageText.cks() OrElse e.Url.AbsolutePath = MessageText.ckt() Then

                ' Cancelling first keeps the browser on the report even if the dialog fails to
                ' open.
                e.Cancel = True
                Dim dialog As New PageDialogs.LookupDialog
                ' Settings are rebuilt from TaskName, TaskType and the cku file on every click, so
                ' each dialog sees the current file.
                settings = TaskSettings.__n7c6805c69d6f2747d1d935f8(TaskName, TaskType, ActivityLogPath & MessageText.cku())

                ' SetPaginate(True) is applied before the reader is configured, in all four cases.
                settings.SetPaginate(True)
                ' The first two cases differ in their filter text (ckv or cla) and in
                ' InUpdateMode; both show the ckw field list.
                settings.GetUpdateItems().FilterString = MessageText.ckv()
                settings.GetUpdateItems().Fields = MessageText.ckw()
                dialog.FilePageReader = settings.GetUpdateItems()
                dialog.CountsRowsItself = True
                dialog.UpdatesItems = True
                dialog.InUpdateMode = True
                ' The dialog's owner is read late-bound from the view's property named by ckx and
                ' cast to IWin32Window, which makes the dialog modal to that window.
                dialog.ShowDialog(CType(CallByName(CType(reportSection, IActivityPageView).View, MessageText.ckx(), CallType.Get), IWin32Window))

            ElseIf e.Url.AbsolutePath = MessageText.cky() OrElse e.Url.AbsolutePath = MessageText.ckz() Then
                e.Cancel = True
                Dim dialog As New PageDialogs.LookupDialog
                settings = TaskSettings.__n7c6805c69d6f2747d1d935f8(TaskName, TaskType, ActivityLogPath & MessageText.cku())

                settings.SetPaginate(True)
                settings.GetUpdateItems().FilterString = MessageText.cla()
                settings.GetUpdateItems().Fields = MessageText.ckw()
                dialog.FilePageReader = settings.GetUpdateItems()
                dialog.CountsRowsItself = True
                dialog.UpdatesItems = True
                ' Same items as the first case but with the cla filter and InUpdateMode False.
                dialog.InUpdateMode = False
                dialog.ShowDialog(CType(CallByName(CType(reportSection, IActivityPageView).View, MessageText.ckx(), CallType.Get), IWin32Window))

            ElseIf e.Url.AbsolutePath = MessageText.clb() OrElse e.Url.AbsolutePath = MessageText.clc() Then
                ' The metadata-file case opens only when that file exists; otherwise a warning
                ' names the missing path.
                e.Cancel = True
                Dim dialog As New PageDialogs.LookupDialog
                settings = TaskSettings.__n7c6805c69d6f2747d1d935f8(TaskName, TaskType, ActivityLogPath & MessageText.cku())

                settings.SetPaginate(True)
                ' Lookup is pointed at the metadata file and its sheet before being handed to the
                ' dialog as its reader.
                If IO.File.Exists(settings.Lookup.MetadataFile) Then
                    settings.Lookup.FileName = settings.Lookup.MetadataFile
                    settings.Lookup.SheetName = settings.Lookup.MetadataSheet
                    dialog.FilePageReader = settings.Lookup
                    dialog.CountsRowsItself = True
                    dialog.UpdatesItems = False
                    dialog.InUpdateMode = True
                    dialog.ShowDialog(CType(CallByName(CType(reportSection, IActivityPageView).View, MessageText.ckx(), CallType.Get), IWin32Window))
                Else
                    ' cld is a format string whose placeholder takes the missing file's path.
                    MessageBox.Show(String.Format(MessageText.cld(), settings.Lookup.MetadataFile), MessageText.cle(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            ElseIf e.Url.AbsolutePath = MessageText.clf() OrElse e.Url.AbsolutePath = MessageText.clg() Then
                e.Cancel = True
                Dim dialog As New PageDialogs.LookupDialog
                ' The batch case reuses settings.Lookup as the reader but points it at the batch
                ' file and sheet.
                settings = TaskSettings.__n7c6805c69d6f2747d1d935f8(TaskName, TaskType, ActivityLogPath & MessageText.cku())
                settings.SetPaginate(True)
                ' A missing batch file gives the same warning format, with the clh caption.
                If IO.File.Exists(settings.BatchOptions.BatchFileName) Then
                    settings.Lookup.FileName = settings.BatchOptions.BatchFileName
                    settings.Lookup.SheetName = settings.BatchOptions.BatchSheetName
                    dialog.FilePageReader = settings.Lookup
                    dialog.CountsRowsItself = True
                    dialog.UpdatesItems = False
                    dialog.InUpdateMode = True
                    dialog.ShowDialog(CType(CallByName(CType(reportSection, IActivityPageView).View, MessageText.ckx(), CallType.Get), IWin32Window))
                Else
                    MessageBox.Show(String.Format(MessageText.cld(), settings.BatchOptions.BatchFileName), MessageText.clh(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        Catch ex As Exception
            LogHost.GetErrorLogWriter().WriteToLog(MessageText.cli(), MessageText.clj(), ex.Message)
        Finally
            ' Settings are not disposed, only released, since TaskSettings is not shown to need
            ' disposal.
            settings = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Saves task activity as metatdata in excel file.
    ''' </summary>
    ''' <param name="fileName">Excel file where data will be stored.</param>
    ''' <remarks></remarks>
    Private Sub ExportToWorkbook(ByVal fileName As String)
        Dim command As OleDb.OleDbCommand = Nothing
        Dim connection As OleDb.OleDbConnection = Nothing
        Try
            ' Progress is shown at 0 before the file is deleted and at 100 after the last writer
            ' has finished.
            ProgressWindow.ShowStatusText(MessageText.ckh(), 0)

            ' The target file is deleted first so that every table is created fresh in a new file.
            If IO.File.Exists(fileName) Then
                IO.File.Delete(fileName)
            End If
            ' The connection string is cki, the file name and ckj. Each table writer gets the same
            ' text and opens its own connections with it.
            Dim connectionText As New System.Text.StringBuilder(MessageText.cki())

            connectionText.Append(fileName)
            connectionText.Append(MessageText.ckj())

            connection = New OleDb.OleDbConnection(connectionText.ToString)
            connection.Open()

            command = New OleDb.OleDbCommand
            command.Connection = connection
            ' ckk runs on the fresh file before any writer opens. ckl and ckn are run the same way
            ' just before the details and settings writers.
            command.CommandText = MessageText.ckk()
            command.ExecuteNonQuery()

            ' Each writer is disposed right after its load, so its connection is closed before the
            ' next writer opens one on the same file.
            Dim statisticsWriter As New StatisticsTableWriter(Me, connectionText.ToString)

            LoadStatistics(statisticsWriter)
            ' Dispose is called directly rather than in a Finally, because each loader catches its
            ' own errors.
            statisticsWriter.Dispose()

            ' The details table is written only for the blj task type, matching the pages
            ' registered in the constructor.
            If TaskType = MessageText.blj() Then
                command.CommandText = MessageText.ckl()
                command.ExecuteNonQuery()
                Dim detailsWriter As New DetailsTableWriter(Me, connectionText.ToString)
                LoadExportDetails(detailsWriter)
                detailsWriter.Dispose()
            End If

            ' The metadata log is exported with both categories enabled, using
            ' ChunkedTableWriter's default base sheet name.
            Dim metadataWriter As New ChunkedTableWriter(Me, connectionText.ToString)
            LoadMetadataLog(metadataWriter, True, True)
            metadataWriter.Dispose()

            ' The source log uses a second ChunkedTableWriter with the ckm base name, so its
            ' sheets do not clash with the metadata sheets.
            Dim sourceWriter As New ChunkedTableWriter(Me, connectionText.ToString, MessageText.ckm())
            LoadSourceLog(sourceWriter)
            sourceWriter.Dispose()

            ' The activity log is exported with every category enabled, through PagedTableWriter,
            ' so LoadActivityLog takes its paged branch.
            Dim activityWriter As New PagedTableWriter(Me, connectionText.ToString)
            LoadActivityLog(activityWriter, True, True, True, True)
            activityWriter.Dispose()

            ' ckn runs just before library settings are written, through a DetailsTableWriter
            ' aimed at the cko sheet.
            command.CommandText = MessageText.ckn()
            command.ExecuteNonQuery()

            ' Library settings reuse the three-column DetailsTableWriter layout.
            Dim settingsWriter As New DetailsTableWriter(Me, connectionText.ToString, MessageText.cko())
            LoadLibrarySettings(settingsWriter)
            settingsWriter.Dispose()

            ProgressWindow.ShowStatusText(MessageText.ckh(), 100)


        Catch ex As Exception
            ' Any failure stops the remaining exports. It is logged and shown in a message box
            ' owned by the progress window.
            LogHost.GetErrorLogWriter().WriteToLog(MessageText.cio(), MessageText.ckp(), New Object() {MessageText.ckq(), ex.Message})
            MessageBox.Show(CType(ProgressWindow.StatusWindow(), IWin32Window), ex.Message, MessageText.ckr(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The main connection stays open while all writers run and is released only here.
            If Not (command Is Nothing) Then
                command.Dispose()
                command = Nothing
            End If
            If Not (connection Is Nothing) Then
                If Not (connection.State = ConnectionState.Closed) Then connection.Close()
                connection.Dispose()
                connection = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Executes the SQL query and will return true if the command is successful.
    ''' </summary>
    ''' <param name="connectionString">Provides the string used to open the connection.</param>
    ''' <param name="sqlCommand">The specified SQL query</param>
    ''' <returns>
    ''' Returns True if the command is successful, False otherwise .
    ''' </returns>
    ''' <remarks></remarks>
    Private Function ExecuteCommand(ByVal connectionString As String, ByVal sqlCommand As String) As Boolean

        Dim command As OleDb.OleDbCommand = Nothing
        Dim connection As OleDb.OleDbConnection = Nothing
        ' Opens a fresh connection for one non-query command and reports success. CreateSheet in
        ' both paged writers relies on the result to know whether a sheet was created.
        Dim succeeded As Boolean = True

        Try

            ProgressWindow.ShowStatusText(MessageText.cke(), 0)

            ' A separate connection per command means a created sheet is committed before the
            ' writer opens its own connection to fill it.
            connection = New OleDb.OleDbConnection(connectionString)
            connection.Open()

            command = New OleDb.OleDbCommand
            command.Connection = connection

            If TaskType = MessageText.ekk() Then
                command.CommandText = sqlCommand
                command.ExecuteNonQuery()
            Else
                command.CommandText = sqlCommand
                command.ExecuteNonQuery()
            End If

            succeeded = True

        Catch ex As Exception
            ' The failing SQL text is logged along with the message, and the user sees the error
            ' in a message box owned by the progress window.
            LogHost.GetErrorLogWriter().WriteToLog(MessageText.cio(), MessageText.ckf(), New Object() {sqlCommand, ex.Message})
            MessageBox.Show(CType(ProgressWindow.StatusWindow(), IWin32Window), ex.Message, MessageText.ckg(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            succeeded = False
        Finally
            If Not (command Is Nothing) Then
                command.Dispose()
                command = Nothing
            End If
            If Not (connection Is Nothing) Then
                If Not (connection.State = ConnectionState.Closed) Then connection.Close()
                connection.Dispose()
                connection = Nothing
            End If
        End Try
        ' False only when the command or the connection threw.
        Return succeeded
    End Function


    ''' <summary>
    ''' Adds the row to the data table with the specified values.
    ''' </summary>
    ''' <param name="table">Contains data table to add values.</param>
    ''' <param name="values">Contains row items.</param>
    ''' <remarks></remarks>
    Private Sub AddTableRow(ByVal table As DataTable, ByVal values() As Object)
        ' Used by every table writer to buffer a row, which is later sent by adapter.Update.
        Dim row As DataRow = table.NewRow
        ' Values map to the table's columns by position. A shorter array leaves the remaining
        ' columns at their defaults, and a longer one throws.
        row.ItemArray = values
        table.Rows.Add(row)
    End Sub

#End Region

#End Region

#Region " Grid Controls "

    ''' <summary>
    ''' Records whether the last mouse-up on the details grid was the left button. A double-click
    ''' with another button then does nothing.
    ''' </summary>
    Private leftButtonPressed As Boolean = False
    ''' <summary>
    ''' Opens the linked file only after a left-button double-click.
    ''' </summary>
    Private Sub OnGridDoubleClick(ByVal sender As Object, ByVal e As EventArgs)

        ' In case of double click.
        If leftButtonPressed Then
            OpenLinkedFile(CType(sender, DataGridView))
        End If

    End Sub

    ''' <summary>
    ''' A bare Enter opens the current row's linked file; Enter with Alt, Ctrl or Shift passes
    ''' through unchanged.
    ''' </summary>
    Private Sub OnGridKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)

        ' Get controls that contains data grid view.
        If e.KeyCode = Keys.Enter And Not e.Alt And Not e.Control And Not e.Shift Then
            OpenLinkedFile(CType(sender, DataGridView))
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Updated on every mouse-up, so the flag reflects the button of the most recent click.
    ''' </summary>
    Private Sub OnGridMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)

        ' Set flag.
        leftButtonPressed = e.Button = Windows.Forms.MouseButtons.Left

    End Sub

    ''' <summary>
    ''' Opens the file named in a link row of the grid's current row. Rows without a Tag are
    ''' ignored, and a path that no longer exists produces an information message instead.
    ''' </summary>
    Private Sub OpenLinkedFile(ByVal grid As DataGridView)

        ' Open attachment if the grid control doesnt have data then return.
        Dim row As DataGridViewRow = Nothing
        Try
            ' CurrentRow can be Nothing when the grid is empty or nothing is selected.
            row = grid.CurrentRow
            If Not (row Is Nothing) Then
                ' Only rows created by AddLinkRow carry a Tag; it holds the index of the cell with
                ' the path.
                If Not (row.Tag Is Nothing) Then

                    ' The Tag is boxed as an Integer, so CInt recovers the cell index. For
                    ' example, 2 reads the third cell.
                    Dim filePath As String = CStr(row.Cells(CInt(row.Tag)).Value)
                    If (IO.File.Exists(filePath)) Then
                        ' Process.Start opens the file with the program the shell associates with
                        ' it.
                        Process.Start(filePath)
                    Else
                        ' The message wraps the path between cka and bfe.
                        MessageBox.Show(MessageText.cka() & filePath & MessageText.bfe(), MessageText.ckb(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            LogHost.GetErrorLogWriter().WriteToLog(MessageText.ckc(), MessageText.ckd(), ex.Message)
        End Try

    End Sub

#End Region

#Region " Row Writers "

    Partial Private Class GridRowWriter
        Implements IRowWriter

        ''' <summary>
        ''' The page that owns the helper methods used to add rows.
        ''' </summary>
        Private owner As ExportTaskPage
        Private grid As DataGridView = Nothing
        Private title As String
        ''' <summary>
        ''' The single count behind both TotalRowCount and PageRowCount. It is set by the loader and
        ''' cleared by OnEndPage.
        ''' </summary>
        Private rowCount As Long

        Public Sub New(ByVal page As ExportTaskPage, ByVal view As DataGridView, ByVal text As String)
            owner = page
            grid = view
            title = text
        End Sub

        ''' <summary>
        ''' Link rows go through AddLinkRow with the path fixed in the third cell; the bold and
        ''' highlight flags are ignored for them. All other rows go through AddGridRow.
        ''' </summary>
        Public Sub AddRow(ByVal values() As Object, Optional ByVal bold As Boolean = False, Optional ByVal link As Boolean = False, Optional ByVal highlight As Boolean = False) Implements IRowWriter.AppendRow
            ' Only LoadExportDetails passes link as True.
            If link Then
                owner.AddLinkRow(grid, values, True, 2)
            Else
                owner.AddGridRow(grid, values, bold, highlight, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
            End If
        End Sub

        ''' <summary>
        ''' Grid loading needs no per-page setup.
        ''' </summary>
        Public Sub BeginBatch() Implements IRowWriter.OnBeginPage
        End Sub

        ''' <summary>
        ''' Calls LockWindowPainting with IntPtr.Zero, the same call that ends each rebuild in Initialize.
        ''' </summary>
        Public Sub EndLoad() Implements IRowWriter.OnEnd
            WindowRedrawLock.LockWindowPainting(IntPtr.Zero)
        End Sub

        ''' <summary>
        ''' Zeroing the count makes a paged loop stop after one page. For example, LoadSourceLog
        ''' sets 120, reads a page of 120, then sees 0 and exits.
        ''' </summary>
        Public Sub CommitBatch() Implements IRowWriter.OnEndPage
            rowCount = 0
        End Sub

        Public ReadOnly Property Caption As String Implements IRowWriter.ProcessText
            Get
                Return title
            End Get
        End Property

        ''' <summary>
        ''' Loaders set this before OnStart; grid pages read it as the total number of rows.
        ''' </summary>
        Public Property ProcessedCount As Long Implements IRowWriter.TotalRowCount
            Get
                Return rowCount
            End Get
            Set(ByVal value As Long)
                rowCount = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the same count as TotalRowCount, so a paged loop treats the whole log as one
        ''' page.
        ''' </summary>
        Public ReadOnly Property TotalCount As Long Implements IRowWriter.PageRowCount
            Get
                Return rowCount
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Buffers the statistics rows in a DataTable filled from the cjv query. It then inserts them
    ''' with one adapter.Update when OnEndPage runs. LoadStatistics calls OnStart and OnEndPage but
    ''' not OnBeginPage.
    ''' </summary>
    Private Class StatisticsTableWriter
        Implements IRowWriter, IDisposable

        ''' <summary>
        ''' Guards Dispose so resources are released once.
        ''' </summary>
        Private disposedValue As Boolean = False
        Private owner As ExportTaskPage
        Private connectionString As String
        Private connection As OleDb.OleDbConnection
        Private adapter As OleDb.OleDbDataAdapter
        Private data As DataSet
        Private table As DataTable

        Public Sub New(ByVal page As ExportTaskPage, ByVal connectionText As String)
            owner = page
            connectionString = connectionText
        End Sub

        ''' <summary>
        ''' Rows added before Open, or after a failed Open, are dropped because the table is still
        ''' Nothing.
        ''' </summary>
        Public Sub AddRow(ByVal values() As Object, Optional ByVal bold As Boolean = False, Optional ByVal link As Boolean = False, Optional ByVal highlight As Boolean = False) Implements IRowWriter.AppendRow
            If table IsNot Nothing Then
                owner.AddTableRow(table, values)
            End If
        End Sub

        ''' <summary>
        ''' Not called by LoadStatistics.
        ''' </summary>
        Public Sub BeginBatch() Implements IRowWriter.OnBeginPage
            owner.ProgressWindow.SetMarqueeStyle(False)
        End Sub

        Public Sub EndLoad() Implements IRowWriter.OnEnd
        End Sub

        ''' <summary>
        ''' Called once at the end of LoadStatistics, so every buffered row goes out in this single
        ''' Update.
        ''' </summary>
        Public Sub CommitBatch() Implements IRowWriter.OnEndPage
            owner.ProgressWindow.ShowStatusText(MessageText.cir(), 100)
            owner.ProgressWindow.SetMarqueeStyle(True)
            ' Update runs the InsertCommand for each row added since the Fill. Rows loaded by the
            ' Fill itself are left unsent.
            adapter.Update(data, MessageText.cjw())
        End Sub

        ''' <summary>
        ''' Opens the writer's own connection and loads the target table's shape through the cjv
        ''' query, so AddTableRow gets matching columns.
        ''' </summary>
        Public Sub Open() Implements IRowWriter.OnStart
            connection = New OleDb.OleDbConnection(connectionString)
            connection.Open()
            ' The adapter keeps using this connection for the later Update.
            adapter = New OleDb.OleDbDataAdapter(MessageText.cjv(), connection)
            data = New DataSet
            adapter.Fill(data, MessageText.cjw())
            ' The first table of the DataSet is the one named cjw by the Fill.
            table = data.Tables(0)
            ' The insert command has two VarChar(1024) parameters, fed from the cjq and cjz
            ' columns, the same names the statistics grid uses.
            adapter.InsertCommand = New OleDb.OleDbCommand(MessageText.cjx(), connection)
            ' IsNullable lets one-value heading rows insert with the second column empty.
            adapter.InsertCommand.Parameters.Add(MessageText.cjp(), OleDb.OleDbType.VarChar, 1024, MessageText.cjq()).IsNullable = True
            adapter.InsertCommand.Parameters.Add(MessageText.cjy(), OleDb.OleDbType.VarChar, 1024, MessageText.cjz()).IsNullable = True
        End Sub

        Public ReadOnly Property Caption As String Implements IRowWriter.ProcessText
            Get
                Return MessageText.cju()
            End Get
        End Property

        ''' <summary>
        ''' Releases the adapter, connection, table and DataSet once. Later calls only set the flag
        ''' again.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not disposedValue Then
                If disposing Then
                    If adapter IsNot Nothing Then
                        adapter.Dispose()
                        adapter = Nothing
                    End If
                    If connection IsNot Nothing Then
                        If connection.State <> ConnectionState.Closed Then connection.Close()
                        connection.Dispose()
                        connection = Nothing
                    End If
                    If table IsNot Nothing Then
                        table.Dispose()
                        table = Nothing
                    End If
                    If data IsNot Nothing Then
                        data.Dispose()
                        data = Nothing
                    End If
                End If
            End If
            ' Set outside the checks, so the flag is True after any call.
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Statistics are not paged, so both counts report 0 and the setter ignores the value.
        ''' </summary>
        Public Property ProcessedCount As Long Implements IRowWriter.TotalRowCount
            Get
                Return 0
            End Get
            Set(ByVal value As Long)
            End Set
        End Property

        Public ReadOnly Property TotalCount As Long Implements IRowWriter.PageRowCount
            Get
                Return 0
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same buffered approach as StatisticsTableWriter, but with three columns and a sheet name
    ''' chosen by the constructor. It serves both the export details and the library settings.
    ''' </summary>
    Private Class DetailsTableWriter
        Implements IRowWriter, IDisposable

        Private disposedValue As Boolean = False
        Private owner As ExportTaskPage
        Private connectionString As String
        Private sheetName As String
        Private connection As OleDb.OleDbConnection
        Private adapter As OleDb.OleDbDataAdapter
        Private data As DataSet
        Private table As DataTable

        ''' <summary>
        ''' Without a name the writer targets the cjt sheet.
        ''' </summary>
        Public Sub New(ByVal page As ExportTaskPage, ByVal connectionText As String)
            owner = page
            connectionString = connectionText
            sheetName = MessageText.cjt()
        End Sub

        ''' <summary>
        ''' ExportToWorkbook uses this overload with cko for the library settings.
        ''' </summary>
        Public Sub New(ByVal page As ExportTaskPage, ByVal connectionText As String, ByVal name As String)
            owner = page
            connectionString = connectionText
            sheetName = name
        End Sub

        Public Sub AddRow(ByVal values() As Object, Optional ByVal bold As Boolean = False, Optional ByVal link As Boolean = False, Optional ByVal highlight As Boolean = False) Implements IRowWriter.AppendRow
            If table IsNot Nothing Then
                owner.AddTableRow(table, values)
            End If
        End Sub

        Public Sub BeginBatch() Implements IRowWriter.OnBeginPage
            owner.ProgressWindow.SetMarqueeStyle(False)
        End Sub

        Public Sub EndLoad() Implements IRowWriter.OnEnd
        End Sub

        Public Sub CommitBatch() Implements IRowWriter.OnEndPage
            owner.ProgressWindow.ShowStatusText(MessageText.cjs(), 100)
            owner.ProgressWindow.SetMarqueeStyle(True)
            ' One Update sends every row buffered since OnStart through the three-parameter
            ' insert.
            adapter.Update(data, MessageText.cjn())
        End Sub

        ''' <summary>
        ''' The select and insert texts are built around the sheet name, so the same class can fill
        ''' different sheets.
        ''' </summary>
        Public Sub Open() Implements IRowWriter.OnStart
            connection = New OleDb.OleDbConnection(connectionString)
            connection.Open()
            ' The Fill loads only the sheet's shape and existing rows into the table named cjn.
            adapter = New OleDb.OleDbDataAdapter(MessageText.cit() & sheetName & MessageText.ciu(), connection)
            data = New DataSet
            adapter.Fill(data, MessageText.cjn())
            table = data.Tables(0)
            ' Three nullable VarChar(1024) parameters map to cjq, bxq and cjd, the details grid's
            ' column names.
            adapter.InsertCommand = New OleDb.OleDbCommand(MessageText.civ() & sheetName & MessageText.cjo(), connection)
            adapter.InsertCommand.Parameters.Add(MessageText.cjp(), OleDb.OleDbType.VarChar, 1024, MessageText.cjq()).IsNullable = True
            adapter.InsertCommand.Parameters.Add(MessageText.cjr(), OleDb.OleDbType.VarChar, 1024, MessageText.bxq()).IsNullable = True
            adapter.InsertCommand.Parameters.Add(MessageText.cjc(), OleDb.OleDbType.VarChar, 1024, MessageText.cjd()).IsNullable = True
        End Sub

        Public ReadOnly Property Caption As String Implements IRowWriter.ProcessText
            Get
                Return MessageText.cjm()
            End Get
        End Property

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not disposedValue Then
                If disposing Then
                    If adapter IsNot Nothing Then
                        adapter.Dispose()
                        adapter = Nothing
                    End If
                    If connection IsNot Nothing Then
                        If connection.State <> ConnectionState.Closed Then connection.Close()
                        connection.Dispose()
                        connection = Nothing
                    End If
                    If table IsNot Nothing Then
                        table.Dispose()
                        table = Nothing
                    End If
                    If data IsNot Nothing Then
                        data.Dispose()
                        data = Nothing
                    End If
                End If
            End If
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Not paged; the counts stay 0 and assignments are ignored.
        ''' </summary>
        Public Property ProcessedCount As Long Implements IRowWriter.TotalRowCount
            Get
                Return 0
            End Get
            Set(ByVal value As Long)
            End Set
        End Property

        Public ReadOnly Property TotalCount As Long Implements IRowWriter.PageRowCount
            Get
                Return 0
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Splits the activity log into sheets of at most 65535 rows. Each OnBeginPage creates a new
    ''' sheet through ExecuteCommand and opens a fresh connection and adapter for it. Each OnEndPage
    ''' inserts that page's rows and closes the connection, and TotalRowCount counts down as pages
    ''' are taken.
    ''' </summary>
    Private Class PagedTableWriter
        Implements IRowWriter, IDisposable

        Private disposedValue As Boolean = False
        Private sheetIndex As Integer = 0
        ''' <summary>
        ''' Rows not yet assigned to a page. It is set through TotalRowCount and reduced in
        ''' BeginBatch.
        ''' </summary>
        Private remaining As Long
        ''' <summary>
        ''' The initializer runs at construction, when remaining is still 0, so batchSize stays 0
        ''' until the first BeginBatch.
        ''' </summary>
        Private batchSize As Integer = CInt(remaining)
        Private owner As ExportTaskPage
        Private connectionString As String
        Private sheetName As String
        Private connection As OleDb.OleDbConnection
        Private spareConnection As OleDb.OleDbConnection
        Private adapter As OleDb.OleDbDataAdapter
        Private data As DataSet
        Private table As DataTable

        ''' <summary>
        ''' No file work happens here; sheets are created per page.
        ''' </summary>
        Public Sub New(ByVal page As ExportTaskPage, ByVal connectionText As String)
            owner = page
            connectionString = connectionText
        End Sub

        Public Sub AddRow(ByVal values() As Object, Optional ByVal bold As Boolean = False, Optional ByVal link As Boolean = False, Optional ByVal highlight As Boolean = False) Implements IRowWriter.AppendRow
            If table IsNot Nothing Then
                owner.AddTableRow(table, values)
            End If
        End Sub

        ''' <summary>
        ''' Takes the next page from the remaining budget. For example, 70000 rows give a first page
        ''' of 65535, leaving 4465, then a page of 4465, leaving 0.
        ''' </summary>
        Public Sub BeginBatch() Implements IRowWriter.OnBeginPage
            ' 65535 is the row cap for one sheet.
            If remaining >= 65535 Then
                batchSize = 65535
                remaining = remaining - 65535
            Else
                batchSize = CInt(remaining)
                remaining = 0
            End If
            owner.ProgressWindow.SetMarqueeStyle(True)
            ' Sheet names come from CreateSheet by page number, and the index moves on even if
            ' creation failed.
            sheetName = CreateSheet(connectionString, sheetIndex)
            sheetIndex += 1
            ' A new connection per page. CommitBatch closes it, so only one page's connection is
            ' open at a time.
            connection = New OleDb.OleDbConnection(connectionString)
            connection.Open()
            ' Loads the new sheet's shape into the table named cjl, so AddTableRow produces rows
            ' with matching columns.
            adapter = New OleDb.OleDbDataAdapter(MessageText.cit() & sheetName & MessageText.ciu(), connection)
            data = New DataSet
            adapter.Fill(data, MessageText.cjl())
            table = data.Tables(0)
            ' Six parameters in sheet order: four VarChar(1024) text fields, one more mapped to
            ' cjf, and a Date parameter fed from cjh.
            adapter.InsertCommand = New OleDb.OleDbCommand(MessageText.civ() & sheetName & MessageText.ciw(), connection)
            ' The first parameter gets its source column through the Add overload; the rest set
            ' SourceColumn afterwards.
            adapter.InsertCommand.Parameters.Add(MessageText.cix(), OleDb.OleDbType.VarChar, 1024, MessageText.bxo())
            adapter.InsertCommand.Parameters.Add(MessageText.ciy(), OleDb.OleDbType.VarChar, 1024).SourceColumn = MessageText.ciz()
            adapter.InsertCommand.Parameters.Add(MessageText.cja(), OleDb.OleDbType.VarChar, 1024).SourceColumn = MessageText.cjb()
            adapter.InsertCommand.Parameters.Add(MessageText.cjc(), OleDb.OleDbType.VarChar, 1024).SourceColumn = MessageText.cjd()
            adapter.InsertCommand.Parameters.Add(MessageText.cje(), OleDb.OleDbType.VarChar, 1024).SourceColumn = MessageText.cjf()
            adapter.InsertCommand.Parameters.Add(MessageText.cjg(), OleDb.OleDbType.Date).SourceColumn = MessageText.cjh()
            owner.ProgressWindow.SetMarqueeStyle(False)
        End Sub

        Public Sub EndLoad() Implements IRowWriter.OnEnd
        End Sub

        ''' <summary>
        ''' Inserts this page's rows and closes the page connection. The outer loop in
        ''' LoadActivityLog then decides whether another page follows.
        ''' </summary>
        Public Sub CommitBatch() Implements IRowWriter.OnEndPage
            owner.ProgressWindow.ShowStatusText(MessageText.cir(), 100)
            owner.ProgressWindow.SetMarqueeStyle(True)
            ' Only rows added since this page's Fill are sent.
            adapter.Update(data, MessageText.cjl())
            ' Closing here lets the next BeginBatch open a fresh connection to a new sheet.
            If connection IsNot Nothing Then
                If connection.State <> ConnectionState.Closed Then connection.Close()
                connection.Dispose()
                connection = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Nothing to open up front; each page opens its own connection.
        ''' </summary>
        Public Sub Open() Implements IRowWriter.OnStart
        End Sub

        Public ReadOnly Property Caption As String Implements IRowWriter.ProcessText
            Get
                ' Returns Nothing, so the progress text shown while exporting the activity log is
                ' empty.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' CommitBatch normally closes the batch connection. This releases one still open,
        ''' spareConnection and the buffered adapter, table and data, and a second call does nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not disposedValue Then
                If disposing Then
                    If spareConnection IsNot Nothing Then
                        If spareConnection.State <> ConnectionState.Closed Then spareConnection.Close()
                        spareConnection.Dispose()
                        spareConnection = Nothing
                    End If
                    If connection IsNot Nothing Then
                        If connection.State <> ConnectionState.Closed Then connection.Close()
                        connection.Dispose()
                        connection = Nothing
                    End If
                    If adapter IsNot Nothing Then
                        adapter.Dispose()
                        adapter = Nothing
                    End If
                    If table IsNot Nothing Then
                        table.Dispose()
                        table = Nothing
                    End If
                    If data IsNot Nothing Then
                        data.Dispose()
                        data = Nothing
                    End If
                End If
            End If
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Creates one sheet through ExecuteCommand and returns its name, or an empty name when the
        ''' command failed.
        ''' </summary>
        Private Function CreateSheet(ByVal connectionText As String, ByVal index As Integer) As String
            Dim command As String
            Dim name As String = Nothing
            Try
                ' Page 0 uses cjj alone and later pages append the index. For example, index 2
                ' gives cjj followed by 2.
                name = CStr(MessageText.cjj() & IIf(index = 0, "", index))
                command = MessageText.cim() & name & MessageText.cjk()
                ' ExecuteCommand opens and closes its own connection, so the sheet exists before
                ' BeginBatch connects to fill it.
                If Not owner.ExecuteCommand(connectionText, command) Then
                    name = ""
                End If
            Catch ex As Exception
                LogHost.GetErrorLogWriter().WriteToLog(MessageText.cio(), MessageText.cip(), ex.Message)
            End Try
            Return name
        End Function

        ''' <summary>
        ''' Loaders set this to the total row count, and it then reports the rows not yet paged.
        ''' LoadActivityLog's outer loop runs while it is above 0.
        ''' </summary>
        Public Property ProcessedCount As Long Implements IRowWriter.TotalRowCount
            Get
                Return remaining
            End Get
            Set(ByVal value As Long)
                remaining = value
            End Set
        End Property

        ''' <summary>
        ''' The size of the current page, set by the latest BeginBatch.
        ''' </summary>
        Public ReadOnly Property TotalCount As Long Implements IRowWriter.PageRowCount
            Get
                Return batchSize
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same paging scheme as PagedTableWriter, but with a configurable base sheet name and its own
    ''' create-table text (cin). ExportToWorkbook uses one instance for the metadata log and one for
    ''' the source log.
    ''' </summary>
    Private Class ChunkedTableWriter
        Implements IRowWriter, IDisposable

        Private disposedValue As Boolean = False
        ''' <summary>
        ''' The default base name equals the metadata section's title text.
        ''' </summary>
        Private baseName As String = MessageText.cji()
        Private sheetIndex As Integer = 0
        Private remaining As Long
        ''' <summary>
        ''' Evaluated at construction while remaining is 0, so the page size is 0 until BeginBatch
        ''' runs.
        ''' </summary>
        Private batchSize As Integer = CInt(remaining)
        Private owner As ExportTaskPage
        Private connectionString As String
        Private sheetName As String
        Private connection As OleDb.OleDbConnection
        Private adapter As OleDb.OleDbDataAdapter
        Private data As DataSet
        Private table As DataTable

        Public Sub New(ByVal page As ExportTaskPage, ByVal connectionText As String)
            owner = page
            connectionString = connectionText
        End Sub

        ''' <summary>
        ''' The named overload lets the source log write to sheets based on ckm instead of the
        ''' default.
        ''' </summary>
        Public Sub New(ByVal page As ExportTaskPage, ByVal connectionText As String, ByVal name As String)
            owner = page
            connectionString = connectionText
            baseName = name
        End Sub

        Public Sub AddRow(ByVal values() As Object, Optional ByVal bold As Boolean = False, Optional ByVal link As Boolean = False, Optional ByVal highlight As Boolean = False) Implements IRowWriter.AppendRow
            If table IsNot Nothing Then
                owner.AddTableRow(table, values)
            End If
        End Sub

        ''' <summary>
        ''' Takes up to 65535 rows from remaining, creates the next sheet and opens a connection for
        ''' it. LoadSourceLog and LoadMetadataLog then read PageRowCount for the page size.
        ''' </summary>
        Public Sub BeginBatch() Implements IRowWriter.OnBeginPage
            If remaining >= 65535 Then
                batchSize = 65535
                remaining = remaining - 65535
            Else
                batchSize = CInt(remaining)
                remaining = 0
            End If
            owner.ProgressWindow.SetMarqueeStyle(True)
            ' The first sheet carries the base name alone; later sheets append their index.
            sheetName = CreateSheet(connectionString, sheetIndex)
            sheetIndex += 1
            connection = New OleDb.OleDbConnection(connectionString)
            connection.Open()
            adapter = New OleDb.OleDbDataAdapter(MessageText.cit() & sheetName & MessageText.ciu(), connection)
            data = New DataSet
            ' The DataSet table is named cis, the same name the Update in CommitBatch targets.
            adapter.Fill(data, MessageText.cis())
            table = data.Tables(0)
            adapter.InsertCommand = New OleDb.OleDbCommand(MessageText.civ() & sheetName & MessageText.ciw(), connection)
            adapter.InsertCommand.Parameters.Add(MessageText.cix(), OleDb.OleDbType.VarChar, 1024, MessageText.bxo())
            adapter.InsertCommand.Parameters.Add(MessageText.ciy(), OleDb.OleDbType.VarChar, 1024).SourceColumn = MessageText.ciz()
            adapter.InsertCommand.Parameters.Add(MessageText.cja(), OleDb.OleDbType.VarChar, 1024).SourceColumn = MessageText.cjb()
            adapter.InsertCommand.Parameters.Add(MessageText.cjc(), OleDb.OleDbType.VarChar, 1024).SourceColumn = MessageText.cjd()
            adapter.InsertCommand.Parameters.Add(MessageText.cje(), OleDb.OleDbType.VarChar, 1024).SourceColumn = MessageText.cjf()
            adapter.InsertCommand.Parameters.Add(MessageText.cjg(), OleDb.OleDbType.Date).SourceColumn = MessageText.cjh()
            owner.ProgressWindow.SetMarqueeStyle(False)
        End Sub

        Public Sub EndLoad() Implements IRowWriter.OnEnd
        End Sub

        ''' <summary>
        ''' Sends this page's rows and closes its connection before the loader asks for another
        ''' page.
        ''' </summary>
        Public Sub CommitBatch() Implements IRowWriter.OnEndPage
            owner.ProgressWindow.ShowStatusText(MessageText.cir(), 100)
            owner.ProgressWindow.SetMarqueeStyle(True)
            adapter.Update(data, MessageText.cis())
            If connection IsNot Nothing Then
                If connection.State <> ConnectionState.Closed Then connection.Close()
                connection.Dispose()
                connection = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Nothing to open up front; sheets and connections are created per page.
        ''' </summary>
        Public Sub Open() Implements IRowWriter.OnStart
        End Sub

        Public ReadOnly Property TotalCount As Long Implements IRowWriter.PageRowCount
            Get
                Return batchSize
            End Get
        End Property

        Public ReadOnly Property Caption As String Implements IRowWriter.ProcessText
            Get
                ' This caption is the progress text shown while the metadata and source logs are
                ' exported.
                Return MessageText.ciq()
            End Get
        End Property

        Public Property ProcessedCount As Long Implements IRowWriter.TotalRowCount
            Get
                Return remaining
            End Get
            Set(ByVal value As Long)
                remaining = value
            End Set
        End Property

        ''' <summary>
        ''' Releases whatever the last page left behind. Disposing more than once has no further
        ''' effect.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not disposedValue Then
                If disposing Then
                    If adapter IsNot Nothing Then
                        adapter.Dispose()
                        adapter = Nothing
                    End If
                    If table IsNot Nothing Then
                        table.Dispose()
                        table = Nothing
                    End If
                    If data IsNot Nothing Then
                        data.Dispose()
                        data = Nothing
                    End If
                    If connection IsNot Nothing Then
                        If connection.State <> ConnectionState.Closed Then connection.Close()
                        connection.Dispose()
                        connection = Nothing
                    End If
                End If
            End If
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Same as PagedTableWriter.CreateSheet, but built on baseName and the cin create text.
        ''' </summary>
        Private Function CreateSheet(ByVal connectionText As String, ByVal index As Integer) As String
            Dim command As String
            Dim name As String = Nothing
            Try
                ' For example, with base name ckm, index 0 gives ckm and index 1 gives ckm
                ' followed by 1.
                name = CStr(baseName & IIf(index = 0, "", index))
                ' The create command is cim, the sheet name, then cin. A failed command makes the
                ' returned name empty.
                command = MessageText.cim() & name & MessageText.cin()
                If Not owner.ExecuteCommand(connectionText, command) Then
                    name = ""
                End If
            Catch ex As Exception
                LogHost.GetErrorLogWriter().WriteToLog(MessageText.cio(), MessageText.cip(), ex.Message)
            End Try
            Return name
        End Function
    End Class

#End Region

End Class
End Namespace
