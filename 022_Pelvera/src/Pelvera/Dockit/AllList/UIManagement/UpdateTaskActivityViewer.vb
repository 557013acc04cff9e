' Shows the results of a document-library update task in a tabbed viewer and writes the same
' results to a workbook. The constructor builds the page views and wires their filter controls.
' The host then calls Initialize to rebuild a page's columns and Load to fill it, and both choose
' their work by the page caption. Each grid load goes through an IActivityHandler: the loader
' methods read XML count and settings files with DataSet.ReadXml, or step through OLE DB readers,
' and pass every row to a handler that either posts it to a grid through Control.Invoke or
' collects it for a sheet. Serialize calls SaveExcelResult, whose Save methods build DataTables
' and pass them to OpenXmlManager.Write, splitting long logs into sheets of at most 65535 rows.
' Handlers for the settings browser, mouse-up, double-click and Enter open dialogs, or the file
' named in a link row.
Imports System.IO
Imports Pelvera.Common.IO
Imports System.Data.OleDb
Imports System.Threading.Thread
Imports Pelvera.Windows.Application.Data
Imports System.ComponentModel
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports Pelvera.Windows.Application.Forms
Imports Pelvera.Dockit.AllList.Updating
Imports Pelvera.Dockit.AllList.Updating.ProcessManagement
Imports Pelvera.Dockit.AllList.UIManagement.Dialogs
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Dockit.AllList.Updating.Schema.ExportProcessResult
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports System.Text
Imports Pelvera.Dockit.AllList.Controls
Imports Pelvera.DMS.Controls
Imports Pelvera.Windows.Application

Namespace Pelvera.Dockit.AllList.UIManagement
    ''' <summary>
    ''' Result viewer for document-library update tasks, with one activity page per tab. Statistics
    ''' and library settings are read with DataSet.ReadXml from files in ActivityLogPath. The
    ''' detailed, error and ignored logs are read through OLE DB. Everything can be saved to one
    ''' workbook.
    ''' </summary>
    Public Class UpdateTaskActivityViewer
        Inherits TaskActivityViewerBase

        ''' <summary>
        ''' Set by the mouse-up handler. The double-click handler opens a link only while this is
        ''' True.
        ''' </summary>
        Private IsLeftButtonUsed As Boolean = False
        ''' <summary>
        ''' One view per tab. The constructor creates statistics and summary as plain advanced
        ''' views, the detailed, ignored and error pages as filterable views, and settings and
        ''' resolution as browser views. Code that needs the filter controls or the browser casts
        ''' these fields to IFilterableActivityPageView or casts ContentView to WebBrowser. A wrong
        ''' cast throws InvalidCastException, so the kind chosen in the constructor must match how
        ''' each field is used later.
        ''' </summary>
        Private _taskStatisticsView As IAdvancedActivityPageView
        Private _summaryActivityView As IAdvancedActivityPageView
        Private _detailedActivityView As IAdvancedActivityPageView
        Private _listSettingsActivityView As IAdvancedActivityPageView
        Private _errorActivityView As IAdvancedActivityPageView
        Private _ignoredActivityView As IAdvancedActivityPageView
        Private _settingsActivityView As IAdvancedActivityPageView
        Private _resolutionActivityView As IAdvancedActivityPageView
        ''' <summary>
        ''' Combos taken from the filterable views' FilterControl. The detailed and error combos
        ''' choose which of the two list-name columns, ListID or ListDetails, is visible, and the
        ''' grid is sorted to match. Initialize reads SelectedIndex directly when it rebuilds
        ''' columns, so the combo state survives a rebuild without the change handler having to run
        ''' again.
        ''' </summary>
        Private _detailedActivityFilterCombo As ToolStripComboBox
        Private _ignoredActivityFilterCombo As ToolStripComboBox
        Private _overwrittenActivityFilterCombo As ToolStripComboBox
        Private _errorActivityFilterCombo As ToolStripComboBox

        ''' <summary>
        ''' Kind filters on the detailed page. Their Checked states decide which fragments
        ''' LoadDetailedActivityLog appends to its query. Their Text is rewritten with per-kind
        ''' counts each time the detailed log is read or saved, so a caption shows the count in the
        ''' file, not the number of rows shown under the current filter.
        ''' </summary>
        Private _detailedErrorActivityFilterCheckbox As ToolStripButton
        Private _detailedWarningActivityFilterCheckbox As ToolStripButton
        Private _detailedIgnoredActivityFilterCheckbox As ToolStripButton
        Private _detailedSuccessActivityFilterCheckbox As ToolStripButton

        ''' <summary>
        ''' Kind filters on the error page. Only the error and warning boxes are passed to the error
        ''' query. Initialize hides the ignored and success boxes, but they stay wired to the same
        ''' handler as the visible ones.
        ''' </summary>
        Private _erroredActivityFilterCheckbox As ToolStripButton
        Private _erroredWarningActivityFilterCheckbox As ToolStripButton
        Private _erroredIgnoredActivityFilterCheckbox As ToolStripButton
        Private _erroredSuccessActivityFilterCheckbox As ToolStripButton

        ''' <summary>
        ''' Filter boxes of the ignored page. They share ViewErroredFilter_CheckedChanged, which
        ''' reads the error page's boxes and reloads the error grid, not the ignored one. Initialize
        ''' hides them, and the ignored query itself takes no filter.
        ''' </summary>
        Private _ignoredErrorActivityFilterCheckbox As ToolStripButton
        Private _ignoredWarningActivityFilterCheckbox As ToolStripButton
        Private _ignoredActivityFilterCheckbox As ToolStripButton
        Private _ignoredSuccessActivityFilterCheckbox As ToolStripButton

        ''' <summary>
        ''' Grid references kept so the CellFormatting tooltip handler can be attached in the
        ''' constructor, before any columns exist. The error and detailed grids receive that
        ''' handler. The ignored grid has no flag column, so it needs no handler.
        ''' </summary>
        Private _summaryActivityGridView As DataGridView
        Private _errorActivityGridView As DataGridView
        Private _detailedActivityGridView As DataGridView
        ''' <summary>
        ''' Shared icon placed in the flag cell of error and detailed grid rows whose InfoIcon field
        ''' is not DBNull. The ignored loader puts SystemIcons.Information in that position instead,
        ''' and the save tables hold the flag text rather than an icon.
        ''' </summary>
        Private _infoIcon As Icon

        ''' <summary>
        ''' Builds every page view and wires its filter controls. Pages are registered in the order
        ''' they are added to _taskActivityPages below.
        ''' </summary>
        Public Sub New(ByVal taskName As String, ByVal taskType As String)
            ' Task name and type go to the base class before any view is built.
            ' LoadTaskStatistics, the filter handlers and the settings link handler all read
            ' TaskType and TaskName later, so these must be set first.
            MyBase.TaskName = taskName
            MyBase.TaskType = taskType

            ' A new list for every viewer. It is filled at the end of the constructor, and every
            ' view created here is added there unless the task type excludes it.
            _taskActivityPages = New List(Of IActivityPageView)

            '******************TaskStatistics******************
            _taskStatisticsView = New AdvancedActivityPageView(TabCaptions.UpdateTaskStatistics)
            _taskStatisticsView.Description = FrameworkResourceManager.iUpdateTaskStatistics
            _taskStatisticsView.BannerText = FrameworkResourceManager.iNoStatistics
            ' A single small information icon is created here and reused for every flagged row in
            ' the grids and saved tables.
            _infoIcon = ResizeIcon()

            '******************Summary******************
            _summaryActivityView = New AdvancedActivityPageView(TabCaptions.UpdateTaskSummary)

            '******************Detailed Activity Log******************
            _detailedActivityView = New FilterableActivityPageView(TabCaptions.UpdateTaskRecordLevelActivity)
            _detailedActivityView.Description = FrameworkResourceManager.iRecordLevelActivity
            _detailedActivityView.BannerText = FrameworkResourceManager.iNoDetailedActivity

            ' The grid is taken from the view now so the CellFormatting handler can be attached
            ' once. Initialize only clears and re-adds columns and rows on this same grid object,
            ' so the handler stays attached across every rebuild.
            _detailedActivityGridView = _detailedActivityView.ContentView
            ' CellFormatting turns the Tag on icon cells into a tooltip; see
            ' GridView_Icon_ToolTip.
            AddHandler _detailedActivityGridView.CellFormatting, AddressOf GridView_Icon_ToolTip

            ' The filter combo exists only on filterable views, so the view is cast to
            ' IFilterableActivityPageView to reach it. The same cast is repeated for each check
            ' box below. If the view were created as a plain AdvancedActivityPageView, these casts
            ' would throw InvalidCastException in the constructor.
            _detailedActivityFilterCombo = DirectCast(_detailedActivityView, IFilterableActivityPageView).FilterControl
            AddHandler _detailedActivityFilterCombo.SelectedIndexChanged, AddressOf DetailedFilter_SelectionCommitChanged
            ' Setting the index after AddHandler raises SelectedIndexChanged once. The handler
            ' changes nothing yet because the grid has no columns until Initialize.
            _detailedActivityFilterCombo.SelectedIndex = 0

            ' The four kind controls are ToolStripButtons used as toggles. Load and the handlers
            ' read their Checked values, and the loaders overwrite their Text with counts taken
            ' from the log file.
            _detailedErrorActivityFilterCheckbox = DirectCast(_detailedActivityView, IFilterableActivityPageView).ErrorControl
            ' All four boxes reload the detailed log using the current state of every box, so the
            ' order they are wired in does not matter.
            AddHandler _detailedErrorActivityFilterCheckbox.CheckedChanged, AddressOf ViewDetailedFilter_CheckedChanged

            _detailedWarningActivityFilterCheckbox = DirectCast(_detailedActivityView, IFilterableActivityPageView).WarningControl
            AddHandler _detailedWarningActivityFilterCheckbox.CheckedChanged, AddressOf ViewDetailedFilter_CheckedChanged

            _detailedSuccessActivityFilterCheckbox = DirectCast(_detailedActivityView, IFilterableActivityPageView).SuccessControl
            AddHandler _detailedSuccessActivityFilterCheckbox.CheckedChanged, AddressOf ViewDetailedFilter_CheckedChanged

            _detailedIgnoredActivityFilterCheckbox = DirectCast(_detailedActivityView, IFilterableActivityPageView).IgnoredControl
            AddHandler _detailedIgnoredActivityFilterCheckbox.CheckedChanged, AddressOf ViewDetailedFilter_CheckedChanged


            '******************Ignored Items Log------------------------------------------
            _ignoredActivityView = New FilterableActivityPageView(TabCaptions.UpdateTaskIgnoredActivity)
            _ignoredActivityView.Description = FrameworkResourceManager.iIgnoredActivityPageViewDescription
            _ignoredActivityView.BannerText = FrameworkResourceManager.iNoIgnoredItemsActivity


            ' The ignored page's combo is hidden in Initialize, so the only time its selection
            ' reaches the shared handler is the assignment below.
            _ignoredActivityFilterCombo = DirectCast(_ignoredActivityView, IFilterableActivityPageView).FilterControl
            ' This combo shares the detailed-log handler, which changes only the detailed grid's
            ' columns.
            AddHandler _ignoredActivityFilterCombo.SelectedIndexChanged, AddressOf DetailedFilter_SelectionCommitChanged
            ' As with the detailed combo, this raises the change event once. The handler looks at
            ' the detailed grid, which has no columns yet, and returns without changes.
            _ignoredActivityFilterCombo.SelectedIndex = 0

            _ignoredErrorActivityFilterCheckbox = DirectCast(_ignoredActivityView, IFilterableActivityPageView).ErrorControl
            ' These boxes use the error-log handler, which reloads the error grid from the error
            ' page's boxes. Initialize hides all of them.
            AddHandler _ignoredErrorActivityFilterCheckbox.CheckedChanged, AddressOf ViewErroredFilter_CheckedChanged

            _ignoredWarningActivityFilterCheckbox = DirectCast(_ignoredActivityView, IFilterableActivityPageView).WarningControl
            AddHandler _ignoredWarningActivityFilterCheckbox.CheckedChanged, AddressOf ViewErroredFilter_CheckedChanged

            _ignoredActivityFilterCheckbox = DirectCast(_ignoredActivityView, IFilterableActivityPageView).IgnoredControl
            AddHandler _ignoredActivityFilterCheckbox.CheckedChanged, AddressOf ViewErroredFilter_CheckedChanged

            _ignoredSuccessActivityFilterCheckbox = DirectCast(_ignoredActivityView, IFilterableActivityPageView).SuccessControl
            AddHandler _ignoredSuccessActivityFilterCheckbox.CheckedChanged, AddressOf ViewErroredFilter_CheckedChanged


            '******************Errored Items Log------------------------------------------
            _errorActivityView = New FilterableActivityPageView(TabCaptions.UpdateTaskErrorActivityDetails)
            _errorActivityView.Description = FrameworkResourceManager.iErrorPageViewDescription
            _errorActivityView.BannerText = FrameworkResourceManager.iNoErrorActivity

            ' Same tooltip wiring as the detailed grid. Flagged error rows show their stored
            ' message when the pointer rests on the icon.
            _errorActivityGridView = _errorActivityView.ContentView
            AddHandler _errorActivityGridView.CellFormatting, AddressOf GridView_Icon_ToolTip
            _errorActivityFilterCombo = DirectCast(_errorActivityView, IFilterableActivityPageView).FilterControl
            ' Index 0 shows the ListID column and sorts by item name. Any other index shows
            ' ListDetails and sorts by it.
            AddHandler _errorActivityFilterCombo.SelectedIndexChanged, AddressOf ErrorFilter_SelectionCommitChanged
            ' Raises ErrorFilter_SelectionCommitChanged once. The error grid has no columns yet,
            ' so nothing changes, and Initialize later applies index 0 directly by showing ListID
            ' and hiding ListDetails.
            _errorActivityFilterCombo.SelectedIndex = 0

            ' Only the Error and Warning boxes of this page are passed to LoadErrorsActivityLog.
            ' The Ignored and Success boxes share the handler, but Initialize hides them and no
            ' code reads their state.
            _erroredActivityFilterCheckbox = DirectCast(_errorActivityView, IFilterableActivityPageView).ErrorControl
            AddHandler _erroredActivityFilterCheckbox.CheckedChanged, AddressOf ViewErroredFilter_CheckedChanged

            _erroredWarningActivityFilterCheckbox = DirectCast(_errorActivityView, IFilterableActivityPageView).WarningControl
            AddHandler _erroredWarningActivityFilterCheckbox.CheckedChanged, AddressOf ViewErroredFilter_CheckedChanged

            _erroredIgnoredActivityFilterCheckbox = DirectCast(_errorActivityView, IFilterableActivityPageView).IgnoredControl
            AddHandler _erroredIgnoredActivityFilterCheckbox.CheckedChanged, AddressOf ViewErroredFilter_CheckedChanged

            _erroredSuccessActivityFilterCheckbox = DirectCast(_errorActivityView, IFilterableActivityPageView).SuccessControl
            AddHandler _erroredSuccessActivityFilterCheckbox.CheckedChanged, AddressOf ViewErroredFilter_CheckedChanged


            '******************Settings Browser------------------------------------------
            _settingsActivityView = New ActivityPageBrowserView(TabCaptions.UpdateTaskSettings)
            _settingsActivityView.Description = FrameworkResourceManager.iTaskSettingsPageViewDescription
            _settingsActivityView.BannerText = FrameworkResourceManager.iTaskSettings
            ' Lets links on the settings page open dialogs instead of navigating; see
            ' TaskDetailsBrowser_Navigating.
            AddHandler DirectCast(_settingsActivityView.ContentView, WebBrowser).Navigating, AddressOf TaskDetailsBrowser_Navigating

            '******************Resolution Browser------------------------------------------
            _resolutionActivityView = New ActivityPageBrowserView(TabCaptions.UpdateTaskResolutionToCommonErrors)
            _resolutionActivityView.Description = FrameworkResourceManager.iResolutionPageViewDescription
            _resolutionActivityView.BannerText = FrameworkResourceManager.iResolutionCommonErrors

            ' Statistics is registered first and settings and resolution last. The summary view is
            ' built for every task type but registered only for CopyFileUpdate, so for other types
            ' Initialize and Load can still name its caption even though no page shows it.
            _taskActivityPages.Add(_taskStatisticsView)
            If taskType = TaskTypes.CopyFileUpdate Then
                _taskActivityPages.Add(_summaryActivityView)
            End If
            _taskActivityPages.Add(_ignoredActivityView)
            _taskActivityPages.Add(_errorActivityView)
            _taskActivityPages.Add(_detailedActivityView)
            _taskActivityPages.Add(_settingsActivityView)
            _taskActivityPages.Add(_resolutionActivityView)

            ' Lets the host call Serialize, which writes the workbook through SaveExcelResult.
            Me.CanSerialize = True
            CanOpenLogFolder = True
        End Sub

#Region " View workers are implemented here "

        ''' <summary>
        ''' Rebuilds the named page's grid columns before Load fills them. Column names must match
        ''' the names the loaders and filter handlers look up, such as ListDetails, ListID and
        ''' ItemName.
        ''' </summary>
        Public Overrides Sub Initialize(ByVal pageViewName As String)
            ' The base work runs first. After that only the captions handled below rebuild
            ' anything. Other captions, such as the resolution page, fall through without action,
            ' and their content is replaced when Load runs.
            MyBase.Initialize(pageViewName)
            Dim contentGridView As DataGridView

            Select Case pageViewName
                Case TabCaptions.UpdateTaskStatistics
                    contentGridView = _taskStatisticsView.ContentView
                    ' Grid painting is locked while the columns are rebuilt. The loader's OnEnd
                    ' releases the lock for this page.
                    GridView.LockWindowUpdate(contentGridView.Handle)
                    contentGridView.Rows.Clear()
                    contentGridView.Columns.Clear()
                    ' Each Columns.Add uses the caption as both name and header. Later lookups
                    ' such as Columns(DataCaptions.CountName) then find the column by that same
                    ' string, so the name and the lookup key must stay identical.
                    contentGridView.Columns.Add(DataCaptions.CountName, DataCaptions.CountName)
                    contentGridView.Columns.Add(DataCaptions.CountValue, DataCaptions.CountValue)
                    ' Sorting is turned off because the rows form a report whose order matters: a
                    ' bold heading is followed by its counts. A click on a header would otherwise
                    ' move the counts away from their headings.
                    contentGridView.Columns(DataCaptions.CountName).SortMode = DataGridViewColumnSortMode.NotSortable
                    contentGridView.Columns(DataCaptions.CountValue).SortMode = DataGridViewColumnSortMode.NotSortable
                    ' Fill followed by None sizes the columns to the available space, then fixes
                    ' those widths so the user can resize them.
                    contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    GridView.ResizeGridView(contentGridView)
                    contentGridView.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
                ' The summary page adds a Library column between the name and the value. Unlike
                ' the statistics case, it releases the paint lock itself at the end of the case,
                ' because no loader is built for this page in Load.
                Case TabCaptions.UpdateTaskSummary
                    contentGridView = _summaryActivityView.ContentView
                    GridView.LockWindowUpdate(contentGridView.Handle)
                    contentGridView.Rows.Clear()
                    contentGridView.Columns.Clear()
                    contentGridView.Columns.Add(DataCaptions.CountName, DataCaptions.CountName)
                    contentGridView.Columns.Add(DataCaptions.Library, DataCaptions.Library)
                    contentGridView.Columns.Add(DataCaptions.Value, DataCaptions.Value)
                    contentGridView.Columns(DataCaptions.CountName).SortMode = DataGridViewColumnSortMode.NotSortable
                    contentGridView.Columns(DataCaptions.Library).SortMode = DataGridViewColumnSortMode.NotSortable
                    contentGridView.Columns(DataCaptions.Value).SortMode = DataGridViewColumnSortMode.NotSortable
                    contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    GridView.ResizeGridView(contentGridView)
                    contentGridView.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
                    GridView.LockWindowUpdate(IntPtr.Zero)
                ' Error columns are rebuilt through AddColumn, which adds each column through
                ' Invoke and sets ValueType on text columns. The Icon column is an image column
                ' with ValuesAreIcons, so it accepts Icon values and Nothing.
                Case TabCaptions.UpdateTaskErrorActivityDetails
                    contentGridView = _errorActivityView.ContentView
                    GridView.LockWindowUpdate(contentGridView.Handle)
                    contentGridView.Rows.Clear()
                    contentGridView.Columns.Clear()

                    ' ListDetails and ListID both carry the ListName caption and both receive the
                    ' list value. The filter combo decides which of the two is visible.
                    AddColumn(contentGridView, DataCaptions.ListDetails, DataCaptions.ListName, GetType(String), False)
                    ' Column order here matches the eight values LoadErrorsActivityLog sends for
                    ' grid loaders: list, item, list again, path, name, value, icon, date.
                    ' Reordering these columns without changing that array would put values under
                    ' the wrong headers, because CreateCells fills cells by position.
                    AddColumn(contentGridView, DataCaptions.ItemName, DataCaptions.ItemName, GetType(String), False)
                    AddColumn(contentGridView, DataCaptions.ListID, DataCaptions.ListName, GetType(String), False)
                    AddColumn(contentGridView, DataCaptions.FullPath, DataCaptions.LinkColumn, GetType(String), False)
                    AddColumn(contentGridView, DataCaptions.Name, DataCaptions.Name, GetType(String), False)
                    AddColumn(contentGridView, DataCaptions.Value, DataCaptions.Value, GetType(String), False)
                    ' The flag column holds icons. Rows without a flag get Nothing and show blank.
                    AddColumn(contentGridView, DataCaptions.InfoIcon, DataCaptions.Flag, GetType(Icon), True)
                    AddColumn(contentGridView, DataCaptions.Date, DataCaptions.DateTime, GetType(DateTime), False)

                    ' On every initialization the combo is made visible and the ignored and
                    ' success boxes hidden, because the error query can filter only errors and
                    ' warnings.
                    _errorActivityFilterCombo.Visible = True
                    _erroredIgnoredActivityFilterCheckbox.Visible = False
                    _erroredSuccessActivityFilterCheckbox.Visible = False

                    ' Keeps column visibility in step with the combo, because the combo handler
                    ' runs only when the selection changes.
                    If _errorActivityFilterCombo.SelectedIndex = 0 Then
                        contentGridView.Columns(DataCaptions.ListDetails).Visible = False
                        contentGridView.Columns(DataCaptions.ListID).Visible = True
                    Else
                        contentGridView.Columns(DataCaptions.ListDetails).Visible = True
                        contentGridView.Columns(DataCaptions.ListID).Visible = False
                    End If

                    GridView.LockWindowUpdate(IntPtr.Zero)
                Case TabCaptions.UpdateTaskRecordLevelActivity
                    contentGridView = _detailedActivityView.ContentView
                    GridView.LockWindowUpdate(contentGridView.Handle)
                    contentGridView.Rows.Clear()
                    contentGridView.Columns.Clear()

                    ' Same eight columns in the same order as the error grid. The non-paged branch
                    ' of LoadDetailedActivityLog sends its values in this order, with the list
                    ' value at positions one and three.
                    AddColumn(contentGridView, DataCaptions.ListDetails, DataCaptions.ListName, GetType(String), False)
                    AddColumn(contentGridView, DataCaptions.ItemName, DataCaptions.ItemName, GetType(String), False)
                    AddColumn(contentGridView, DataCaptions.ListID, DataCaptions.ListName, GetType(String), False)
                    AddColumn(contentGridView, DataCaptions.FullPath, DataCaptions.LinkColumn, GetType(String), False)
                    AddColumn(contentGridView, DataCaptions.Name, DataCaptions.Name, GetType(String), False)
                    AddColumn(contentGridView, DataCaptions.Value, DataCaptions.Value, GetType(String), False)
                    AddColumn(contentGridView, DataCaptions.InfoIcon, DataCaptions.Flag, GetType(Icon), True)
                    AddColumn(contentGridView, DataCaptions.Date, DataCaptions.DateTime, GetType(DateTime), False)

                    ' Only the combo's visibility is set. All four kind boxes stay as the view
                    ' created them, because the detailed query can filter every kind.
                    _detailedActivityFilterCombo.Visible = True

                    If _detailedActivityFilterCombo.SelectedIndex = 0 Then
                        contentGridView.Columns(DataCaptions.ListDetails).Visible = False
                        contentGridView.Columns(DataCaptions.ListID).Visible = True
                    Else
                        contentGridView.Columns(DataCaptions.ListDetails).Visible = True
                        contentGridView.Columns(DataCaptions.ListID).Visible = False
                    End If

                    ' Unlike the other pages, the detailed grid stays in Fill mode, so its columns
                    ' keep resizing with the view.
                    contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    GridView.LockWindowUpdate(IntPtr.Zero)
                Case TabCaptions.UpdateTaskIgnoredActivity
                    contentGridView = _ignoredActivityView.ContentView
                    GridView.LockWindowUpdate(contentGridView.Handle)
                    contentGridView.Rows.Clear()
                    contentGridView.Columns.Clear()

                    ' The ignored grid has neither the ListDetails/ListID pair nor an InfoIcon
                    ' column. AddRow therefore never stores a tooltip Tag for its rows, and the
                    ' combo handler never applies to it.
                    AddColumn(contentGridView, DataCaptions.ItemName, DataCaptions.ItemName, GetType(String), False)
                    AddColumn(contentGridView, DataCaptions.ListItem, DataCaptions.ListName, GetType(String), False)
                    AddColumn(contentGridView, DataCaptions.FullPath, DataCaptions.LinkColumn, GetType(String), False)
                    AddColumn(contentGridView, DataCaptions.Name, DataCaptions.Name, GetType(String), False)
                    AddColumn(contentGridView, DataCaptions.Value, DataCaptions.Value, GetType(String), False)
                    AddColumn(contentGridView, DataCaptions.Date, DataCaptions.DateTime, GetType(DateTime), False)

                    ' The ignored page shows no filters and always lists every ignored record.
                    _ignoredActivityFilterCombo.Visible = False
                    _ignoredActivityFilterCheckbox.Visible = False
                    _ignoredErrorActivityFilterCheckbox.Visible = False
                    _ignoredWarningActivityFilterCheckbox.Visible = False
                    _ignoredSuccessActivityFilterCheckbox.Visible = False


                    GridView.LockWindowUpdate(IntPtr.Zero)

                Case TabCaptions.UpdateTaskSettings
                    Dim browser As WebBrowser = DirectCast(_settingsActivityView.ContentView, WebBrowser)
                    ' Clears the previous settings page before Load writes it again.
                    browser.DocumentText = ""

            End Select
        End Sub

        ''' <summary>
        ''' Builds a grid loader for the named page and fills it. The current states of the check
        ''' boxes decide which records are read.
        ''' </summary>
        Public Overrides Sub Load(ByVal pageViewName As String)
            ' _cancelLoad, a base-class field, is cleared at the start of each load so that a
            ' cancel left over from an earlier load does not carry into this one.
            _cancelLoad = False
            Dim loader As GridViewLoadHandler
            Select Case pageViewName
                Case TabCaptions.UpdateTaskStatistics
                    ' Each call builds a new GridViewLoadHandler tied to this page's grid and
                    ' progress text. OnPrepare clears that grid before any rows arrive, so a
                    ' reload never appends to old rows.
                    loader = New GridViewLoadHandler(Me, _taskStatisticsView.ContentView, FrameworkResourceManager.iLoadingTaskStatistics)
                    LoadTaskStatistics(loader)

                Case TabCaptions.UpdateTaskRecordLevelActivity
                    loader = New GridViewLoadHandler(Me, _detailedActivityView.ContentView, FrameworkResourceManager.iUpdateTaskDetailedActivity)
                    ' The four boxes are passed in the order error, warning, ignored, success,
                    ' matching the optional parameters of LoadDetailedActivityLog. A box left out
                    ' here would take its default of True.
                    LoadDetailedActivityLog(loader, _detailedErrorActivityFilterCheckbox.Checked, _detailedWarningActivityFilterCheckbox.Checked, _detailedIgnoredActivityFilterCheckbox.Checked, _detailedSuccessActivityFilterCheckbox.Checked)
                Case TabCaptions.UpdateTaskErrorActivityDetails
                    loader = New GridViewLoadHandler(Me, _errorActivityView.ContentView, FrameworkResourceManager.iUpdateTaskErrorActivity)
                    ' This method takes warnings before errors, the reverse of the check box order
                    ' in the detailed call above.
                    LoadErrorsActivityLog(loader, _erroredWarningActivityFilterCheckbox.Checked, _erroredActivityFilterCheckbox.Checked)
                Case TabCaptions.UpdateTaskIgnoredActivity
                    loader = New GridViewLoadHandler(Me, _ignoredActivityView.ContentView, FrameworkResourceManager.iUpdateTaskIgnoredActivity)
                    ' The ignored page takes no filter arguments. Its query is fixed and lists
                    ' every ignored record.
                    LoadIgnoredFilesActivityLog(loader)

                Case TabCaptions.UpdateTaskSettings
                    ' Browser pages use no grid loader. The settings page reports progress itself,
                    ' while the resolution page reports none.
                    LoadTaskSettings()

                Case TabCaptions.UpdateTaskResolutionToCommonErrors
                    LoadResolutionTips()
            End Select
        End Sub

        ''' <summary>
        ''' The base work runs first, then the whole workbook is rebuilt. pageViewName does not
        ''' limit which sheets are written.
        ''' </summary>
        Public Overrides Sub Serialize(ByVal pageViewName As String, ByVal fileName As String)
            ' fileName is the destination workbook. SaveExcelResult deletes any file already at
            ' that path before writing its sheets.
            MyBase.Serialize(pageViewName, fileName)
            SaveExcelResult(fileName)
        End Sub

        ''' <summary>
        ''' Values passed from DataRow fields must not be DBNull, because the implicit conversion to
        ''' Boolean throws InvalidCastException.
        ''' </summary>
        Private Function SayYesOrNo(ByVal value As Boolean) As String
            If value Then
                Return DataCaptions.Yes
            Else
                Return DataCaptions.No
            End If
        End Function

        ''' <summary>
        ''' TaskSummaryViewer renders the task options file into the settings browser, with progress
        ''' reported at 0 before and 100 after.
        ''' </summary>
        Private Sub LoadTaskSettings()
            processStatusUpdater.OnProcessStatusUpdate(FrameworkResourceManager.iLoadingTaskSettings, 0)
            Dim taskSummary As TaskSummaryViewer
            ' The summary viewer receives the settings browser and the options file path built
            ' from ActivityLogPath and FileNames.TaskOptionsFileName. Its Load fills the browser
            ' from that file between the 0 and 100 progress updates.
            taskSummary = New TaskSummaryViewer(TaskName, TaskType, DirectCast(_settingsActivityView.ContentView, WebBrowser), ActivityLogPath & FileNames.TaskOptionsFileName)
            taskSummary.Load()
            processStatusUpdater.OnProcessStatusUpdate(FrameworkResourceManager.iLoadingTaskSettings, 100)
        End Sub

        Private Sub LoadResolutionTips()
            Dim browser As WebBrowser = Nothing
            ' xmlStream starts as Nothing so the Finally block closes it only when the resource
            ' stream was actually obtained.
            Dim xmlStream As Stream = Nothing

            Try
                browser = DirectCast(_resolutionActivityView.ContentView, WebBrowser)

                ' The tips are an embedded resource of this assembly. A Nothing stream means the
                ' resource name was not found, and a blank page is shown instead.
                xmlStream = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(GuideResourceFiles.ResolutionCommonErrorsXMLFile)

                If xmlStream IsNot Nothing Then
                    ' Assigning DocumentStream makes the browser read the stream while it loads.
                    ' For that reason the Finally block waits on IsBusy before closing the stream.
                    browser.DocumentStream = xmlStream
                Else
                    browser.DocumentText = TaskSettingsBlankPageText
                End If
            Catch ex As Exception
                ' The error page is built by joining the FailToLoadRes prefix, the exception
                ' message and the closing markup from FrameWorkRes, then logged with the
                ' resolution-page caption.
                browser.DocumentText = FailToLoadRes & ex.Message & FrameWorkRes.DefaultErrorHTMLTagEnd
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, TextResources.ErrorWhileLoadingResolutionPageview, ex)
            Finally
                ' DoEvents pumps window messages so the browser can finish loading. The loop ends
                ' once IsBusy turns False, and only then is the stream closed.
                Do While browser.IsBusy
                    Global.System.Windows.Forms.Application.DoEvents()
                Loop
                If xmlStream IsNot Nothing Then
                    xmlStream.Close()
                    xmlStream.Dispose()
                    xmlStream = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Shows task totals and per-library counts from the process count file. No statistics
        ''' appear unless that file exists. The library settings file is optional, and with no
        ''' libraries only the no-activity row is shown.
        ''' </summary>
        Private Sub LoadTaskStatistics(ByVal loader As IActivityHandler)
            ' updateRunner serves here only as a holder for two typed data sets loaded from XML.
            ' No task is run through it.
            Dim updateRunner As TaskRunnerCore = Nothing
            Dim isTaskCompleted As Boolean = False
            Try
                ' OnPrepare runs before any file is read. For the grid handler this clears the
                ' rows and takes the paint lock even when reading fails, so a failed read still
                ' leaves an empty grid with the error row.
                loader.OnPrepare()
                Try
                    ' Built with empty arguments. Only its ListItemProcessCountSet and
                    ' LibrarySettingsSet are used here.
                    updateRunner = New TaskRunnerCore("", "", Nothing, SPAuthenticationMode.Claims, Nothing)
                    ' Both files sit in ActivityLogPath. A missing count file leaves
                    ' isTaskCompleted False, and the method then shows only the no-activity row,
                    ' even if a settings file exists.
                    Dim fileName As String = ActivityLogPath & FileNames.ListItemProcessCountFile
                    If File.Exists(fileName) Then
                        updateRunner.ListItemProcessCountSet.ReadXml(fileName)
                        ' Set as soon as the count file has been read. A failure while reading the
                        ' settings file still leaves the statistics branch active, with whatever
                        ' settings rows were loaded.
                        isTaskCompleted = True

                    End If
                    Dim librarySettingsFileName As String = ActivityLogPath & FileNames.ListSettingsFile
                    If File.Exists(librarySettingsFileName) Then
                        ' ReadXml loads rows into the typed LibrarySettings set, so the schema's
                        ' column types govern how values such as Name are parsed.
                        updateRunner.LibrarySettingsSet.ReadXml(librarySettingsFileName)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccuredWhileLoadingFile, ex.Message)
                    ' The exception text is added to the output as a bold row.
                    loader.AddRow(New Object() {ex.Message}, True)
                End Try

                If (isTaskCompleted) Then
                    ' Per-library statistics rows and the task-level details row both come from
                    ' the count file. The library list that drives both passes comes from the
                    ' settings file.
                    Dim taskListItemStatisticsDT As ListProcessStatisticsDataTable = updateRunner.ListItemProcessCountSet.ListProcessStatistics
                    Dim taskProcessDetailsDT As TaskProcessDetailsDataTable = updateRunner.ListItemProcessCountSet.TaskProcessDetails
                    Dim taskProcessDetailsRow As TaskProcessDetailsRow = Nothing

                    ' Task-wide totals filled by the first pass over the libraries. Only the
                    ' counts added inside that pass reach the summary rows printed later.
                    Dim totalListMetadataFolderProcessedCount As Integer = 0
                    Dim totalListMetadataFileProcessedCount As Integer = 0
                    Dim totalListMetadataFileVersionProcessedCount As Integer = 0
                    Dim totalListMetadataTimeProcessed As Double = 0

                    Dim totalLibraryCount As Integer = 0
                    Dim totalLibraryProcessedCount As Integer = 0
                    Dim totalLibraryNotProcessedCount As Integer = 0
                    Dim totalListFolderCreated As Integer = 0
                    Dim totalListFolderDeleted As Integer = 0
                    Dim totalListFileExtractedCount As Integer = 0
                    Dim totalListFileDeleted As Integer = 0
                    Dim totalListFileVersionExtractedCount As Integer = 0
                    Dim totalListFileIngoredCount As Integer = 0
                    Dim totalErroredItems As Integer = 0

                    Dim taskLevelErrors As Integer = 0

                    Dim totalSourceListMetadataTimeProcessed As Double = 0

                    ' Task-level details are read only when exactly one row exists. Zero or
                    ' several rows leave taskLevelErrors at 0.
                    If taskProcessDetailsDT.Rows.Count = 1 Then
                        taskProcessDetailsRow = DirectCast(taskProcessDetailsDT.Rows(0), TaskProcessDetailsRow)
                        If taskProcessDetailsRow IsNot Nothing Then
                            taskLevelErrors = taskProcessDetailsRow.TotalTaskErrorCount

                        End If
                    End If
                    ' Even if the settings file was absent, the typed set exists with an empty
                    ' Library table. That case takes the else branch below and prints the
                    ' no-activity row.
                    If updateRunner.LibrarySettingsSet IsNot Nothing Then
                        Dim libraryDT As Schema.LibrarySettings.LibraryDataTable
                        libraryDT = updateRunner.LibrarySettingsSet.Library
                        Dim rowIndex As Integer = 0
                        ' totalLibrariesCount both drives the per-library progress division and
                        ' guards it against a zero divisor. totalLibraryCount holds the same value
                        ' for the not-processed difference.
                        Dim totalLibrariesCount As Integer
                        totalLibrariesCount = libraryDT.Rows.Count
                        totalLibraryCount = totalLibrariesCount
                        If totalLibrariesCount > 0 Then
                            Dim row As Schema.LibrarySettings.LibraryRow

                            ' The first pass over the libraries sums the per-library counts into
                            ' the task totals shown in the summary block. The second pass below
                            ' repeats the sums to print per-library rows.
                            For Each row In libraryDT.Rows
                                ' Selects the statistics rows whose library name equals this
                                ' library's name. A library may have several rows, and they are
                                ' summed.
                                Dim libraryStatistics() As DataRow = taskListItemStatisticsDT.Select(LibraryNameFilterPhrase & StringFormat.Quotes(row.Name))

                                ' Per-library sums are declared inside the loop, so they restart
                                ' at 0 for each library and nothing carries over from the previous
                                ' one.
                                Dim modificationMetadataFolderProcessedCount As Integer = 0

                                Dim modificationMetadataFileProcessedCount As Integer = 0
                                Dim modificationMetadataFileVersionProcessedCount As Integer = 0

                                Dim modificationMetadataTimeProcessed As Double = 0

                                Dim libraryFolderCreated As Integer = 0
                                Dim libraryFolderDeleted As Integer = 0
                                Dim libraryFileExported As Integer = 0
                                Dim libraryFileVersionExported As Integer = 0
                                Dim libraryFileIgnored As Integer = 0
                                Dim libraryFileCreated As Integer = 0
                                Dim libraryFileDeleted As Integer = 0
                                Dim errorsInLibrary As Integer = 0

                                For Each modificationStatistic As ListProcessStatisticsRow In libraryStatistics
                                    ' Typed row properties throw when a column holds DBNull, so a
                                    ' bad row is logged and skipped. Fields summed before the
                                    ' failing one stay counted.
                                    Try
                                        modificationMetadataFolderProcessedCount += modificationStatistic.TotalFolders
                                        modificationMetadataFileProcessedCount += modificationStatistic.TotalFiles
                                        modificationMetadataFileVersionProcessedCount += modificationStatistic.TotalFileVersions
                                        errorsInLibrary += modificationStatistic.TotalErrors
                                        libraryFolderCreated += modificationStatistic.FoldersCreated
                                        libraryFolderDeleted += modificationStatistic.FoldersDeleted
                                        libraryFileExported += modificationStatistic.FilesExported
                                        libraryFileVersionExported += modificationStatistic.FileVersionsExported
                                        libraryFileIgnored += modificationStatistic.FilesIgnored
                                        libraryFileCreated += modificationStatistic.FilesCreated
                                        libraryFileDeleted += modificationStatistic.FilesDeleted

                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccuredWhileLoadingFile, DataCaptions.ListStatistics, ex.Message)
                                    End Try
                                Next

                                ' Only libraries with at least one statistics row count as
                                ' processed. With 10 libraries of which 7 have rows, 7 is shown as
                                ' the library total.
                                If libraryStatistics.Length > 0 Then
                                    totalLibraryProcessedCount += 1
                                    totalListMetadataFolderProcessedCount += modificationMetadataFolderProcessedCount
                                    totalListMetadataFileProcessedCount += modificationMetadataFileProcessedCount
                                    totalListMetadataFileVersionProcessedCount += modificationMetadataFileVersionProcessedCount
                                    totalListMetadataTimeProcessed += modificationMetadataTimeProcessed
                                    totalListFolderCreated += libraryFolderCreated
                                    totalListFolderDeleted += libraryFolderDeleted
                                    ' Created and exported files are reported as one figure: 3
                                    ' exported and 2 created show as 5.
                                    totalListFileExtractedCount += libraryFileExported + libraryFileCreated
                                    totalListFileDeleted += libraryFileDeleted
                                    totalListFileVersionExtractedCount += libraryFileVersionExported
                                    totalListFileIngoredCount += libraryFileIgnored
                                    totalErroredItems += errorsInLibrary
                                End If
                            Next

                            Dim totalListMetadataTimeProcessedString As String = totalListMetadataTimeProcessed & TimeStringFormatter
                            Dim totalSourceListMetadataTimeProcessedString As String = totalSourceListMetadataTimeProcessed & TimeStringFormatter
                            ' Libraries without statistics rows: 10 libraries with 7 processed
                            ' give 3.
                            totalLibraryNotProcessedCount = totalLibraryCount - totalLibraryProcessedCount

                            ' The title row is bold and has a single value. CreateCells leaves its
                            ' second cell empty.
                            loader.AddRow(New Object() {DataCaptions.TaskStatistics}, True)
                            ' The summary block appears only for CopyFileUpdate tasks. Other types
                            ' go straight to the per-library rows.
                            If TaskType = TaskTypes.CopyFileUpdate Then
                                ' TotalLibraries shows the number of processed libraries, those
                                ' with statistics rows, not the row count of the library table.
                                ' With 10 libraries and 7 processed, it reads 7.
                                loader.AddRow(New Object() {DataCaptions.TotalLibraries, totalLibraryProcessedCount})
                                ' TotalFolders reports the folders created, summed from
                                ' FoldersCreated, not the folders scanned, which appear per
                                ' library as CountFolder.
                                loader.AddRow(New Object() {DataCaptions.TotalFolders, totalListFolderCreated})
                                loader.AddRow(New Object() {DataCaptions.TotalFoldersDeleted, totalListFolderDeleted})
                                ' TotalFiles is the combined figure from the first pass: exported
                                ' plus created files over all processed libraries. Two libraries
                                ' with 3+1 and 2+0 give 6.
                                loader.AddRow(New Object() {DataCaptions.TotalFiles, totalListFileExtractedCount})
                                loader.AddRow(New Object() {DataCaptions.TotalFilesDeleted, totalListFileDeleted})
                                loader.AddRow(New Object() {DataCaptions.TotalFilesIgnored, totalListFileIngoredCount})
                                loader.AddRow(New Object() {DataCaptions.TotalErrors, totalErroredItems})

                                ' A row of two empty strings leaves a blank line before the
                                ' per-library section.
                                loader.AddRow(New Object() {"", ""})

                                ' This branch is reached only with totalLibrariesCount above 0, so
                                ' within it the heading is added for every CopyFileUpdate task
                                ' that has libraries.
                                If totalLibrariesCount > 0 Then
                                    loader.AddRow(New Object() {DataCaptions.CategoryWiseTaskStatistics}, True)
                                End If
                            End If
                            ' The second pass selects the same statistics rows again and
                            ' recomputes the per-library sums for display. It does not reuse the
                            ' first pass's values, so both passes must sum the same fields for the
                            ' figures to agree.
                            For Each row In libraryDT.Rows

                                Dim modificationStatistics() As DataRow = taskListItemStatisticsDT.Select(LibraryNameFilterPhrase & StringFormat.Quotes(row.Name))
                                Dim processedStatisticsCount As Integer = 0
                                Dim modificationMetadataFolderProcessedCount As Integer = 0

                                Dim modificationMetadataFileProcessedCount As Integer = 0
                                Dim modificationMetadataFileVersionProcessedCount As Integer = 0

                                Dim libraryFolderCreated As Integer = 0
                                Dim libraryFolderDeleted As Integer = 0
                                Dim libraryFileExported As Integer = 0
                                Dim libraryFileIgnored As Integer = 0
                                Dim libraryFileCreated As Integer = 0
                                Dim libraryFileDeleted As Integer = 0
                                Dim errorsInLibrary As Integer = 0

                                ' Same summing and the same handling of a failing row as the first
                                ' pass, but logged under the statistics-loading message.
                                For Each modificationStatistic As ListProcessStatisticsRow In modificationStatistics
                                    Try
                                        modificationMetadataFolderProcessedCount += modificationStatistic.TotalFolders
                                        modificationMetadataFileProcessedCount += modificationStatistic.TotalFiles
                                        modificationMetadataFileVersionProcessedCount += modificationStatistic.TotalFileVersions
                                        errorsInLibrary += modificationStatistic.TotalErrors
                                        libraryFolderCreated += modificationStatistic.FoldersCreated
                                        libraryFileExported += modificationStatistic.FilesExported
                                        libraryFileIgnored += modificationStatistic.FilesIgnored
                                        libraryFileCreated += modificationStatistic.FilesCreated
                                        libraryFileDeleted += modificationStatistic.FilesDeleted
                                        libraryFolderDeleted += modificationStatistic.FoldersDeleted
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccuredWhileLoadingStatistics, DataCaptions.ListStatistics, ex.Message)
                                    End Try
                                Next
                                ' CopyFileFolderUpdate groups each library's counts under Files
                                ' and Folders headings. Every other type gets one flat list in a
                                ' different order.
                                If TaskType = TaskTypes.CopyFileFolderUpdate Then
                                    If modificationStatistics.Length > 0 Then

                                        Dim taskListSetting As DataRow = modificationStatistics(0)

                                        processedStatisticsCount += 1
                                        ' Each library block starts with the LCFLibrary caption
                                        ' and the Name of the library settings row, not of the
                                        ' statistics row.
                                        loader.AddRow(New Object() {DataCaptions.LCFLibrary, row(NameColumn)}, False)
                                        ' CountFolder and CountFile show the scanned totals,
                                        ' TotalFolders and TotalFiles, summed over the library's
                                        ' statistics rows.
                                        loader.AddRow(New Object() {DataCaptions.CountFolder, modificationMetadataFolderProcessedCount}, False)
                                        loader.AddRow(New Object() {DataCaptions.CountFile, modificationMetadataFileProcessedCount}, False)

                                        ' Headings such as Files and Folders are bold one-cell
                                        ' rows that group the counts below them.
                                        loader.AddRow(New Object() {DataCaptions.Files}, True)


                                        ' As in the task totals, exported and created files appear
                                        ' as one figure, so a library with 4 exported and 1
                                        ' created shows 5.
                                        loader.AddRow(New Object() {DataCaptions.FilesExported, libraryFileExported + libraryFileCreated}, False)
                                        loader.AddRow(New Object() {DataCaptions.FilesDeleted, libraryFileDeleted}, False)
                                        loader.AddRow(New Object() {DataCaptions.Folders}, True)
                                        loader.AddRow(New Object() {DataCaptions.FoldersCreated, libraryFolderCreated}, False)
                                        loader.AddRow(New Object() {DataCaptions.FoldersDeleted, libraryFolderDeleted}, False)
                                        loader.AddRow(New Object() {"", ""})
                                        loader.AddRow(New Object() {DataCaptions.Errors, errorsInLibrary}, False)
                                        loader.AddRow(New Object() {DataCaptions.TotalFilesIgnored, libraryFileIgnored}, False)
                                        loader.AddRow(New Object() {"", ""})


                                    End If
                                    rowIndex += 1
                                    ' totalLibrariesCount is above 0 in this branch, so the
                                    ' division is always defined. With 4 libraries, progress reads
                                    ' 25, 50, 75 and 100 whether or not a library printed rows.
                                    processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, rowIndex / totalLibrariesCount * 100)
                                Else

                                    ' Libraries without statistics rows print nothing in either
                                    ' layout, but they still advance the progress counter below.
                                    If modificationStatistics.Length > 0 Then
                                        Dim taskListSetting As DataRow = modificationStatistics(0)
                                        processedStatisticsCount += 1
                                        loader.AddRow(New Object() {DataCaptions.LCFLibrary, row(NameColumn)}, False)
                                        loader.AddRow(New Object() {DataCaptions.CountFolder, modificationMetadataFolderProcessedCount}, False)
                                        loader.AddRow(New Object() {DataCaptions.CountFile, modificationMetadataFileProcessedCount}, False)

                                        ' The flat list puts folder counts before file counts and
                                        ' separates the ignored and error counts from them with an
                                        ' empty row.
                                        loader.AddRow(New Object() {DataCaptions.FoldersCreated, libraryFolderCreated}, False)
                                        loader.AddRow(New Object() {DataCaptions.FoldersDeleted, libraryFolderDeleted}, False)
                                        loader.AddRow(New Object() {DataCaptions.FilesExported, libraryFileExported + libraryFileCreated}, False)
                                        loader.AddRow(New Object() {DataCaptions.FilesDeleted, libraryFileDeleted}, False)
                                        loader.AddRow(New Object() {"", ""})
                                        loader.AddRow(New Object() {DataCaptions.FilesIgnored, libraryFileIgnored}, False)

                                        loader.AddRow(New Object() {DataCaptions.LibraryErrors, errorsInLibrary}, False)
                                        loader.AddRow(New Object() {"", ""})

                                    End If
                                    rowIndex += 1
                                    processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, rowIndex / totalLibrariesCount * 100)
                                End If

                            Next
                        Else
                            ' Reached when the count file was read but the library table is empty,
                            ' for example when the settings file was missing.
                            loader.AddRow(New Object() {FrameworkStringResources.NoActivityPerformed})
                        End If
                    End If
                Else
                    ' Reached when the count file was missing, or when reading it threw before
                    ' isTaskCompleted was set.
                    loader.AddRow(New Object() {FrameworkStringResources.NoActivityPerformed})
                End If
                ' Called once, after all rows, so a handler that writes on OnEndPage gets every
                ' row in one update.
                loader.OnEndPage()
                processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, 100)
            Catch ex As Exception
                ' Errors raised while building rows are logged only. Nothing is shown to the user,
                ' OnEndPage may not have run, and the Finally still calls OnEnd.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccuredWhileLoadingFile, ex.Message)
            Finally
                updateRunner = Nothing
                ' OnEnd runs even after an exception; for the grid handler this releases the paint
                ' lock.
                loader.OnEnd()
            End Try


        End Sub

        ''' <summary>
        ''' Lists task-level results, then the content type and column import results of each
        ''' destination library.
        ''' </summary>
        Private Sub LoadTaskResults(ByVal loader As IActivityHandler)
            Dim isTaskCompleted As Boolean = False
            Dim updateRunner As TaskRunnerCore = Nothing
            Try
                loader.OnPrepare()
                Try
                    ' Built with empty strings, as in LoadTaskStatistics. Only its two data sets
                    ' are used.
                    updateRunner = New TaskRunnerCore(String.Empty, String.Empty, Nothing, SPAuthenticationMode.Claims, Nothing)
                    Dim fileName As String = ActivityLogPath & FileNames.ListItemProcessCountFile
                    If File.Exists(fileName) Then
                        updateRunner.ListItemProcessCountSet.ReadXml(fileName)
                        isTaskCompleted = True
                    End If
                    Dim settingsFileName As String = ActivityLogPath & FileNames.ListSettingsFile
                    If File.Exists(settingsFileName) Then
                        updateRunner.LibrarySettingsSet.ReadXml(settingsFileName)
                    End If
                Catch ex As Exception
                    ' Logged under myAssemblyName rather than under the application title used by
                    ' the statistics loader.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(myAssemblyName, FrameworkStringResources.ErrorOccuredWhileLoadingTaskFile, ex.Message)
                    loader.AddRow(New Object() {ex.Message}, True)
                End Try
                If isTaskCompleted Then
                    Dim taskProcessStatisticsDT As Schema.ExportProcessResult.ListProcessStatisticsDataTable = updateRunner.ListItemProcessCountSet.ListProcessStatistics
                    Dim taskProcessDetailsDT As Schema.ExportProcessResult.TaskProcessDetailsDataTable = updateRunner.ListItemProcessCountSet.TaskProcessDetails
                    Dim taskProcessDetailsRow As Schema.ExportProcessResult.TaskProcessDetailsRow = Nothing

                    ' Task-level rows appear only when the details table has exactly one row. With
                    ' zero or several rows this section is skipped and the library section follows
                    ' directly.
                    If taskProcessDetailsDT.Rows.Count = 1 Then
                        taskProcessDetailsRow = DirectCast(taskProcessDetailsDT.Rows(0), Schema.ExportProcessResult.TaskProcessDetailsRow)
                        If taskProcessDetailsRow IsNot Nothing Then
                            ' These two typed properties are read without an Is...Null check. A
                            ' DBNull in either throws, and the outer Catch logs it and stops the
                            ' rest of the page.
                            Dim doesContainExtractionError As Boolean = taskProcessDetailsRow.DoesContainExtractionError

                            Dim totalTaskErrors As Integer = taskProcessDetailsRow.TotalTaskErrorCount

                            ' The Is...Null checks guard the optional fields, so a missing value
                            ' gives an empty string or a default instead of an exception.
                            Dim doesMetadataFileExist As String = String.Empty
                            If Not taskProcessDetailsRow.IsDoesMetadataFileExistNull Then
                                doesMetadataFileExist = taskProcessDetailsRow.DoesMetadataFileExist
                            End If
                            ' Only the exact DataCaptions.Yes text counts as present. An empty or
                            ' null field is treated as absent.
                            Dim doesFileExist As Boolean = IIf(doesMetadataFileExist = DataCaptions.Yes, True, False)


                            loader.AddRow(New Object() {DataCaptions.Task}, True)
                            ' Bold header row. The first cell stays empty to indent the setting
                            ' name and value captions under the Task heading.
                            loader.AddRow(New Object() {String.Empty, DataCaptions.SettingName, DataCaptions.CountValue}, True)

                            ' DefaultUserName is shown when the row has no source user name.
                            Dim sourceDomainUserName As String = DataCaptions.DefaultUserName
                            If Not taskProcessDetailsRow.IsSourceDomainUserNameNull Then
                                sourceDomainUserName = taskProcessDetailsRow.SourceDomainUserName
                            End If
                            loader.AddRow(New Object() {String.Empty, DataCaptions.UserName, sourceDomainUserName}, False)


                            If TaskType = TaskTypes.CopyFileUpdate Then
                                Dim doesBatchFileExist As String = String.Empty
                                If Not taskProcessDetailsRow.IsDoesBatchFileExistNull Then
                                    doesBatchFileExist = taskProcessDetailsRow.DoesBatchFileExist
                                End If

                            End If
                            ' The raw field text is shown, so a null field shows as an empty cell
                            ' and any value other than Yes still prints as stored.
                            loader.AddRow(New Object() {String.Empty, DataCaptions.MetaDataFilePresent, doesMetadataFileExist}, False)

                            ' Extraction error rows appear only when the metadata file was
                            ' present.
                            If doesFileExist Then
                                ' IIf evaluates both captions before choosing one. Both are plain
                                ' resource strings, so evaluating both has no side effect.
                                loader.AddRow(New Object() {String.Empty, DataCaptions.ExtractionError, IIf(doesContainExtractionError, DataCaptions.ExtractionErrorFound, DataCaptions.ExtractionErrorNotFound)}, False)
                                If doesContainExtractionError Then

                                    ' Shown as a link row so the user can open the error log from
                                    ' the grid.
                                    loader.AddRow(New Object() {String.Empty, DataCaptions.ErrorsLogPath, ActivityLogPath & FileNames.UpdateActivityErrorsLogFile}, True, True)
                                Else
                                    ' Without extraction errors the row shows the resolution guide
                                    ' resource instead of the log path, as an ordinary row that is
                                    ' not a link.
                                    loader.AddRow(New Object() {String.Empty, DataCaptions.ErrorsLogPath, GuideResourceFiles.TaskErrorResolution}, False)
                                End If

                            End If
                            ' A one-cell empty row separates the task results from the library
                            ' results.
                            loader.AddRow(New Object() {String.Empty})


                        End If

                    End If
                    ' Library results are listed whenever the count file was read, even when the
                    ' task details row was absent or duplicated.
                    If updateRunner.LibrarySettingsSet IsNot Nothing Then
                        Dim exportLibraryPairDT As Schema.LibrarySettings.ExportLibraryPairDataTable = updateRunner.LibrarySettingsSet.ExportLibraryPair
                        Dim exportLibraryPairDTCount As Integer = exportLibraryPairDT.Rows.Count
                        Dim libraryDT As Schema.LibrarySettings.LibraryDataTable = updateRunner.LibrarySettingsSet.Library
                        Dim contentTypeDT As Schema.LibrarySettings.ContentTypeDataTable = updateRunner.LibrarySettingsSet.ContentType
                        Dim libraryColumnDT As Schema.LibrarySettings.LibraryColumnDataTable = updateRunner.LibrarySettingsSet.LibraryColumn
                        Dim associatedFieldDT As Schema.LibrarySettings.AssociatedFieldDataTable = updateRunner.LibrarySettingsSet.AssociatedField
                        Dim externalContentTypeDT As Schema.LibrarySettings.ExternalContentTypeDataTable = updateRunner.LibrarySettingsSet.ExternalContentType
                        Dim destinationLevelIndex As Integer = 1

                        If exportLibraryPairDTCount > 0 Then
                            ' The section heading appears only when at least one export pair
                            ' exists.
                            loader.AddRow(New Object() {DataCaptions.LibraryResultLibrarySettings, String.Empty, String.Empty}, True)
                        End If
                        ' Pairs are listed in table order. Each pair's number comes from its own
                        ' ExportIndex, so gaps or a different order in ExportIndex show directly
                        ' in the numbering.
                        For Each exportLibrary As Schema.LibrarySettings.ExportLibraryPairRow In exportLibraryPairDT.Rows

                            Dim exportLibraryIndex As Integer = exportLibrary.ExportIndex
                            Dim destinationLibraryName As String = exportLibrary.DestinationName
                            ' Rows.Find looks up libraryDT by its primary key, so the table must
                            ' define one. It returns Nothing for an unknown name, and pairs whose
                            ' destination is not in the library table are skipped.
                            Dim destinationLibrary As Schema.LibrarySettings.LibraryRow = DirectCast(libraryDT.Rows.Find(destinationLibraryName), Schema.LibrarySettings.LibraryRow)
                            If destinationLibrary IsNot Nothing Then
                                ' ExportIndex is zero-based; adding 1 numbers the first
                                ' destination 1.
                                destinationLevelIndex = (exportLibraryIndex + 1)

                                loader.AddRow(New Object() {destinationLevelIndex & DataCaptions.CategoryNumberSuffix, destinationLibraryName, exportLibrary.Remarks}, True)

                                ' External content types are selected by the pair's ExportIndex,
                                ' while referenced content types are selected by the destination
                                ' library's name. Both are sorted by name.
                                Dim exportExternalContentTypeRows() As DataRow = externalContentTypeDT.Select(ExportIndexFilterPhrase & StringFormat.Quotes(exportLibraryIndex), NameColumn)
                                Dim referencedContentTypeRows() As DataRow = contentTypeDT.Select(LibraryFilterPhrase & StringFormat.Quotes(destinationLibrary.Name), NameColumn)
                                ' Without external content types for this pair, the content type
                                ' section is skipped, even when the library references some.
                                If exportExternalContentTypeRows.Length > 0 Then

                                    Dim referencedContentTypeList As New List(Of String)
                                    loader.AddRow(New Object() {DataCaptions.LibraryContentType, DataCaptions.ContentTypeResults}, True)
                                    ' Column captions for the content type rows: the type name and
                                    ' whether it was imported.
                                    loader.AddRow(New Object() {String.Empty, NameColumn, DataCaptions.ImportStatus}, True)

                                    ' Names are lowered with the invariant culture so the match
                                    ' below ignores case: Document in the export list matches
                                    ' document here.
                                    For Each referencedContentTypeRow As Schema.LibrarySettings.ContentTypeRow In referencedContentTypeRows
                                        referencedContentTypeList.Add(referencedContentTypeRow.Name.ToLowerInvariant)
                                    Next

                                    For Each ExportExternalContentTypeRow As Schema.LibrarySettings.ExternalContentTypeRow In exportExternalContentTypeRows

                                        Try

                                            ' Yes when the destination library lists a content
                                            ' type of the same name, No otherwise.
                                            Dim importStatus As String = IIf(referencedContentTypeList.Contains(ExportExternalContentTypeRow.Name.ToLowerInvariant), DataCaptions.Yes, DataCaptions.No)
                                            Dim type As String = String.Empty

                                            ' Types 0 and 2 get a label; any other value leaves
                                            ' the column empty.
                                            Select Case ExportExternalContentTypeRow.Type
                                                Case 0
                                                    type = FrameWorkRes.ReusedText
                                                Case 2
                                                    type = FrameWorkRes.PartialReuseText
                                            End Select

                                            loader.AddRow(New Object() {String.Empty, ExportExternalContentTypeRow.Name, importStatus, type}, False)

                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(myAssemblyName, FrameworkStringResources.ErrorOccuredWhileLoadingTaskFile, ex.Message)
                                        End Try
                                    Next
                                End If
                                ' Associated fields are selected by the pair's ExportIndex and
                                ' sorted by the order column, so they print in the stored order
                                ' rather than by name.
                                Dim exportAssociatedFiledRows() As DataRow = associatedFieldDT.Select(ExportIndexFilterPhrase & StringFormat.Quotes(exportLibraryIndex), OrderColumnSuffix)
                                If exportAssociatedFiledRows.LongLength > 0 Then
                                    loader.AddRow(New Object() {DataCaptions.LCFLibraryColumns, DataCaptions.LibraryColumnResults}, True)
                                    loader.AddRow(New Object() {String.Empty, DataCaptions.ColumnName, DataCaptions.ImportStatus}, True)
                                    Dim isRequired As Boolean
                                    Dim associatedFieldName As String
                                    Dim sourceType As String

                                    ' Each field is handled in its own Try, so one bad row is
                                    ' logged and the rest still print.
                                    For Each exportAssociatedFieldRow As Schema.LibrarySettings.AssociatedFieldRow In exportAssociatedFiledRows
                                        Try
                                            isRequired = exportAssociatedFieldRow.Required
                                            sourceType = exportAssociatedFieldRow.SourceType
                                            associatedFieldName = exportAssociatedFieldRow.Name

                                            ' A field with an expected type shows its name and
                                            ' that type. Without one, the source column name and
                                            ' its actual type are shown instead.
                                            If exportAssociatedFieldRow.Type <> String.Empty Then
                                                associatedFieldName = associatedFieldName & FrameWorkRes.TabSeparator & exportAssociatedFieldRow.Type & FrameWorkRes.ExpectedTypeSeparator
                                                ' The third cell is the Exists field as stored, not
                                                ' a Yes or No caption.
                                                loader.AddRow(New Object() {String.Empty, associatedFieldName, exportAssociatedFieldRow.Exists}, False)

                                            Else
                                                loader.AddRow(New Object() {String.Empty, exportAssociatedFieldRow.SourceColumnName & FrameWorkRes.TabSeparator & exportAssociatedFieldRow.SourceColumnType & FrameWorkRes.ActualTypeSeparator, exportAssociatedFieldRow.Exists}, False)
                                            End If
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(myAssemblyName, FrameworkStringResources.ErrorOccuredWhileLoadingTaskFile, ex.Message)
                                        End Try
                                    Next

                                End If



                            End If

                        Next
                    End If
                Else
                    ' Here the no-activity row is bold, unlike the one in LoadTaskStatistics.
                    loader.AddRow(New Object() {FrameworkStringResources.NoActivityPerformed}, True)
                End If

                loader.OnEndPage()
                processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, 100)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(myAssemblyName, FrameworkStringResources.ErrorOccuredWhileLoadingTaskFile, ex.Message)
            Finally
                updateRunner = Nothing
                loader.OnEnd()
            End Try
        End Sub

        ''' <summary>
        ''' Streams the detailed activity log into the loader in two phases. The first Try opens the
        ''' file, counts rows of each kind and starts the reader. The second Try feeds rows to the
        ''' loader. If the first phase fails, processStarted stays False and only a no-activity row
        ''' is added.
        ''' </summary>
        Private Sub LoadDetailedActivityLog(ByVal loader As IActivityHandler, Optional ByVal showErrorItems As Boolean = True, Optional ByVal showWarningItems As Boolean = True, Optional ByVal showIgnoredItems As Boolean = True, Optional ByVal showSuccessItems As Boolean = True)
            Dim activityFileConnection As OleDbConnection = Nothing
            Dim selectRowCountCommand As OleDbCommand = Nothing
            Dim totalRowCount As Long
            Dim sqlCommand As OleDbCommand = Nothing
            Dim dataReader As OleDbDataReader = Nothing
            Dim processStarted As Boolean = False
            Dim actualRowCount As Long
            Dim connectionStringBuilder As StringBuilder
            Dim selectQuery As String = ""
            Dim totalNumberOfErrorMessages As Long
            Dim totalNumberOfWarningMessages As Long
            Dim totalNumberOfIgnoredMessages As Long
            Dim totalNumberOfSuccessMessages As Long

            Try
                ' The connection string comes from FileInfoFetcher for the detailed activity file
                ' and its password constant. Its format is not built in this class.
                connectionStringBuilder = New StringBuilder(FileInfoFetcher.GenerateConnectionString(ActivityLogPath & FileNames.ListActivityDetailsFile, UpdateTaskDetailsPassword))

                activityFileConnection = New OleDbConnection(connectionStringBuilder.ToString)
                ' Opening inside the first Try means a missing or locked file is logged,
                ' processStarted stays False and the second phase adds only the no-activity row.
                activityFileConnection.Open()

                'find out number of errors:
                totalRowCount = 0
                selectRowCountCommand = New OleDbCommand
                selectRowCountCommand.Connection = activityFileConnection
                selectRowCountCommand.CommandText = TaskActivityDetailsSelectRowCountCommand
                ' The total count drives both the progress bar and the row limits below. The
                ' per-kind counts only label the check boxes.
                totalRowCount = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)

                ' The same command object is reused for every count by replacing CommandText. Each
                ' ExecuteScalar result is converted to a 64-bit count.
                selectRowCountCommand.CommandText = UpdateActivityDetailsErrorSelectRowCountCommand
                totalNumberOfErrorMessages = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)

                selectRowCountCommand.CommandText = UpdateActivityDetailsWarningSelectRowCountCommand
                totalNumberOfWarningMessages = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)

                selectRowCountCommand.CommandText = UpdateActivityDetailsIgnoredSelectRowCountCommand
                totalNumberOfIgnoredMessages = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)

                selectRowCountCommand.CommandText = UpdateActivityDetailsSuccessSelectRowCountCommand
                totalNumberOfSuccessMessages = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)
                ' Each box caption is the count followed by the caption text, so 12 errors show as
                ' 12 followed by CaptionErrors.
                _detailedErrorActivityFilterCheckbox.Text = totalNumberOfErrorMessages & CaptionErrors
                _detailedWarningActivityFilterCheckbox.Text = totalNumberOfWarningMessages & CaptionWarnings
                _detailedIgnoredActivityFilterCheckbox.Text = totalNumberOfIgnoredMessages & CaptionIgnored
                _detailedSuccessActivityFilterCheckbox.Text = totalNumberOfSuccessMessages & CaptionSuccess

                Dim errorTypeFilterString As String = String.Empty
                Dim warningTypeFilterString As String = String.Empty
                Dim ignoredTypeFilterString As String = String.Empty
                Dim successTypeFilterString As String = String.Empty

                ' Each flag maps to a fixed filter fragment or to an empty string, and empty
                ' strings are skipped when the query is built.
                If showWarningItems Then
                    warningTypeFilterString = UpdateActivityDetailsWarningFilterString
                Else
                    warningTypeFilterString = String.Empty
                End If
                If showErrorItems Then
                    errorTypeFilterString = UpdateActivityDetailsErrorFilterString
                Else
                    errorTypeFilterString = String.Empty
                End If
                If showIgnoredItems Then
                    ignoredTypeFilterString = UpdateActivityDetailsIgnoredFilterString
                Else
                    ignoredTypeFilterString = String.Empty
                End If
                If showSuccessItems Then
                    successTypeFilterString = UpdateActivityDetailsSuccessFilterString
                Else
                    successTypeFilterString = String.Empty
                End If
                ' Each checked kind appends AndCriteria plus its fragment, in the order warning,
                ' error, ignored, success. Unchecked kinds add nothing. With only errors and
                ' successes checked, the query is the base select, then the error fragment, then
                ' the success fragment.
                selectQuery = UpdateActivityDetailsLogFileSelect

                If Not String.IsNullOrEmpty(warningTypeFilterString) Then
                    selectQuery += AndCriteria & warningTypeFilterString
                End If
                If Not String.IsNullOrEmpty(errorTypeFilterString) Then
                    selectQuery += AndCriteria & errorTypeFilterString
                End If
                If Not String.IsNullOrEmpty(ignoredTypeFilterString) Then
                    selectQuery += AndCriteria & ignoredTypeFilterString
                End If
                If Not String.IsNullOrEmpty(successTypeFilterString) Then
                    selectQuery += AndCriteria & successTypeFilterString
                End If

                ' The query is put together from constant fragments only. No parameters are bound,
                ' and the check boxes only choose which fragments appear.
                sqlCommand = New OleDbCommand(selectQuery, activityFileConnection)

                dataReader = sqlCommand.ExecuteReader
                ' processStarted marks that the reader is open. The second phase reads from it
                ' only when this is True.
                processStarted = True


            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccurredWhileDisplaying, DataCaptions.ControlName, ex.Message)
            Finally
                ' Only the commands are disposed here. The reader and connection stay open for the
                ' second phase and are closed in its Finally.
                If selectRowCountCommand IsNot Nothing Then
                    selectRowCountCommand.Dispose()
                    selectRowCountCommand = Nothing
                End If
                If sqlCommand IsNot Nothing Then
                    sqlCommand.Dispose()
                    sqlCommand = Nothing
                End If
            End Try

            actualRowCount = 0
            Try
                ' TotalRowCount is set before OnPrepare so that a paged save handler knows how
                ' many rows it must split. The grid handler uses the same value as its single page
                ' size.
                loader.TotalRowCount = totalRowCount
                loader.OnPrepare()

                ' CanCancel lets the progress UI offer a cancel, which the loops check after every
                ' row.
                processStatusUpdater.CanCancel = True

                ' All three conditions are needed. A failed open leaves processStarted False or
                ' the reader Nothing, and an empty log has a count of 0.
                If processStarted And totalRowCount > 0 And dataReader IsNot Nothing Then
                    Dim fileId As Integer = 0
                    ' Save handlers split their output into sheets of at most 65535 rows, so they
                    ' are fed page by page. The grid takes every row in one pass.
                    If TypeOf loader Is TaskDetailsSaveHandler Then
                        ' Each OnBeginPage lowers TotalRowCount by the page size. The loop ends
                        ' when the count reaches 0, when a page fails, or when a cancel is
                        ' requested.
                        Do While loader.TotalRowCount > 0 And processStarted
                            Try
                                ' OnBeginPage sets PageRowCount for this page and, in the save
                                ' handlers, creates the page's sheet and opens its connection.
                                loader.OnBeginPage()
                                ' The row counter restarts for every page, so the page bound and
                                ' the progress both count from 0.
                                actualRowCount = 0
                                Dim maxRowIndex As Long = loader.PageRowCount
                                ' Read returning False ends the page early when the query returns
                                ' fewer rows than were counted, for example when some kinds are
                                ' unchecked.
                                Do While actualRowCount < maxRowIndex AndAlso dataReader.Read
                                    If dataReader.Item(FileIDColumnName) IsNot DBNull.Value Then
                                        Integer.TryParse(dataReader.Item(FileIDColumnName), fileId)
                                    End If
                                    Dim actualValue As String = IIf(dataReader.Item(DataCaptions.Name) Is DBNull.Value, "", dataReader.Item(DataCaptions.Name))
                                    Dim expectedValue As String = IIf(dataReader.Item(DataCaptions.Value) Is DBNull.Value, "", dataReader.Item(DataCaptions.Value))
                                    ' The seven values match the sheet table: item, list, path,
                                    ' name, value, flag icon and date. The flag text itself is
                                    ' passed as the message argument.
                                    loader.AddRow(New Object() {IIf(dataReader.Item(DataCaptions.ItemName) Is DBNull.Value, "", dataReader.Item(DataCaptions.ItemName)), IIf(dataReader.Item(DataCaptions.ListItem) Is DBNull.Value, "", dataReader.Item(DataCaptions.ListItem)), IIf(dataReader.Item(DataCaptions.FullPath) Is DBNull.Value, "", dataReader.Item(DataCaptions.FullPath)), IIf(dataReader.Item(DataCaptions.Name) Is DBNull.Value, "", dataReader.Item(DataCaptions.Name)), IIf(dataReader.Item(DataCaptions.Value) Is DBNull.Value, "", dataReader.Item(DataCaptions.Value)), IIf(dataReader.Item(DataCaptions.InfoIcon) Is DBNull.Value, Nothing, _infoIcon), IIf(dataReader.Item(DataCaptions.Date) Is DBNull.Value, "", dataReader.Item(DataCaptions.Date))}, , , , IIf(dataReader.Item(DataCaptions.InfoIcon) Is DBNull.Value, "", dataReader.Item(DataCaptions.InfoIcon)))

                                    actualRowCount += 1
                                    ' Progress is measured per page, so row 16384 of a 65535-row
                                    ' page reads as 25.
                                    processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, (actualRowCount / maxRowIndex) * 100)
                                    ' Exit Do leaves only the row loop. The check after OnEndPage
                                    ' then leaves the page loop, so a cancelled page is still
                                    ' flushed to its sheet.
                                    If processStatusUpdater.IsCancelRequested Then
                                        Exit Do
                                    End If
                                Loop
                            Catch ex As Exception
                                ' Setting processStarted to False stops further pages once the
                                ' error has been shown.
                                processStarted = False
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccurredWhileDisplaying, DataCaptions.ExportItemsInTaskFileName, ex.Message)
                                ' The message box is parented to the updater's UI so it appears
                                ' over the progress window.
                                MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, loader.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Finally
                                loader.OnEndPage()
                            End Try
                            If processStatusUpdater.IsCancelRequested Then
                                Exit Do
                            End If
                        Loop
                    Else
                        ' The count covers all records while the select may be filtered, so Read
                        ' can end this loop before the count is reached.
                        Do While actualRowCount < totalRowCount AndAlso dataReader.Read
                            If dataReader.Item(FileIDColumnName) IsNot DBNull.Value Then
                                Integer.TryParse(dataReader.Item(FileIDColumnName), fileId)
                            End If
                            If dataReader.Item(FileIDColumnName) IsNot DBNull.Value Then
                                Integer.TryParse(dataReader.Item(FileIDColumnName), fileId)
                            End If
                            Dim actualValue As String = IIf(dataReader.Item(DataCaptions.Name) Is DBNull.Value, "", dataReader.Item(DataCaptions.Name))
                            Dim expectedValue As String = IIf(dataReader.Item(DataCaptions.Value) Is DBNull.Value, "", dataReader.Item(DataCaptions.Value))
                            ' Eight values for the eight grid columns. The list value is given
                            ' twice, once for ListDetails and once for ListID, because only one of
                            ' those two columns is visible at a time.
                            loader.AddRow(New Object() {IIf(dataReader.Item(DataCaptions.ListItem) Is DBNull.Value, "", dataReader.Item(DataCaptions.ListItem)), IIf(dataReader.Item(DataCaptions.ItemName) Is DBNull.Value, "", dataReader.Item(DataCaptions.ItemName)), IIf(dataReader.Item(DataCaptions.ListItem) Is DBNull.Value, "", dataReader.Item(DataCaptions.ListItem)), IIf(dataReader.Item(DataCaptions.FullPath) Is DBNull.Value, "", dataReader.Item(DataCaptions.FullPath)), IIf(dataReader.Item(DataCaptions.Name) Is DBNull.Value, "", dataReader.Item(DataCaptions.Name)), IIf(dataReader.Item(DataCaptions.Value) Is DBNull.Value, "", dataReader.Item(DataCaptions.Value)), IIf(dataReader.Item(DataCaptions.InfoIcon) Is DBNull.Value, Nothing, _infoIcon), IIf(dataReader.Item(DataCaptions.Date) Is DBNull.Value, "", dataReader.Item(DataCaptions.Date))}, , , , IIf(dataReader.Item(DataCaptions.InfoIcon) Is DBNull.Value, "", dataReader.Item(DataCaptions.InfoIcon)))
                            actualRowCount += 1
                            ' Progress divides by the unfiltered total. With a total of 200 and
                            ' only 50 rows matching the checked kinds, progress stops at 25 until
                            ' the final update after the loop.
                            processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, (actualRowCount / totalRowCount) * 100)
                            If processStatusUpdater.IsCancelRequested Then
                                Exit Do
                            End If
                        Loop
                    End If

                Else
                    ' The message lands in the third cell, the ListID column, which is the visible
                    ' list column while the combo is at index 0.
                    loader.AddRow(New Object() {Nothing, "", FrameworkStringResources.NoActivityPerformed})
                End If
                ' A final 100 is reported however far the loops got.
                processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, 100)
                ' OnEnd runs here only on the success path. The Finally below releases the paint
                ' lock for the failure path.
                loader.OnEnd()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccurredWhileDisplaying, ErrorsInTaskFileExport, UpdateControlName, ex.Message)
            Finally
                ' The paint lock is released here as well as in loader.OnEnd, because OnEnd is
                ' skipped when the second Try fails before reaching it.
                GridView.LockWindowUpdate(IntPtr.Zero)
                If dataReader IsNot Nothing Then
                    If Not dataReader.IsClosed Then
                        ' The reader is closed first, then the connection is closed and disposed.
                        ' Each is set to Nothing after use.
                        dataReader.Close()
                    End If
                    dataReader = Nothing
                End If

                If activityFileConnection IsNot Nothing Then
                    If activityFileConnection.State <> ConnectionState.Closed Then
                        activityFileConnection.Close()
                    End If
                    activityFileConnection.Dispose()
                    activityFileConnection = Nothing
                End If

            End Try
        End Sub

        ''' <summary>
        ''' Follows the same two-phase pattern as LoadDetailedActivityLog, but reads the error file.
        ''' Only warnings and errors can be filtered.
        ''' </summary>
        Private Sub LoadErrorsActivityLog(ByVal loader As IActivityHandler, Optional ByVal showWarningItems As Boolean = True, Optional ByVal showErrorItems As Boolean = True)
            Dim activityFileConnection As OleDbConnection = Nothing
            Dim selectRowCountCommand As OleDbCommand = Nothing
            Dim totalRowCount As Long
            Dim sqlCommand As OleDbCommand = Nothing
            Dim dataReader As OleDbDataReader = Nothing
            Dim processStarted As Boolean = False
            Dim actualRowCount As Long
            Dim selectQuery As String = ""
            Dim totalNumberOfErrorMessages As Long
            Dim totalNumberOfWarningMessages As Long

            Dim connectionStringBuilder As StringBuilder
            Try
                ' Same connection setup as the detailed log, but for the errors file and its own
                ' password constant.
                connectionStringBuilder = New StringBuilder(FileInfoFetcher.GenerateConnectionString(ActivityLogPath & FileNames.UpdateActivityErrorsFile, UpdateTaskErrorsPassword))

                activityFileConnection = New OleDbConnection(connectionStringBuilder.ToString)
                activityFileConnection.Open()

                'find out number of errors:
                totalRowCount = 0
                selectRowCountCommand = New OleDbCommand
                selectRowCountCommand.Connection = activityFileConnection
                selectRowCountCommand.CommandText = TaskActivityErrorsSelectRowCountCommand
                ' The total decides whether any rows are read. The error and warning counts only
                ' set the two visible box captions.
                totalRowCount = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)

                selectRowCountCommand.CommandText = UpdateActivityErrorsErrorSelectRowCountCommand
                totalNumberOfErrorMessages = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)

                selectRowCountCommand.CommandText = UpdateActivityErrorsWarningSelectRowCountCommand
                totalNumberOfWarningMessages = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)

                _erroredActivityFilterCheckbox.Text = totalNumberOfErrorMessages & CaptionErrors
                _erroredWarningActivityFilterCheckbox.Text = totalNumberOfWarningMessages & CaptionWarnings

                ' Each of the four check box combinations maps to its own complete query; nothing
                ' is appended.
                If showWarningItems And showErrorItems Then
                    selectQuery = ErrorsTaskActivityDetailsFileSelect
                ElseIf showWarningItems And Not showErrorItems Then
                    selectQuery = WarningTaskActivityDetailsFileSelect
                ElseIf Not showWarningItems And showErrorItems Then
                    selectQuery = ErrorOnlyTaskActivityDetailsFileSelect
                ElseIf Not showWarningItems And Not showErrorItems Then
                    ' With both boxes cleared, a separate query for an empty selection is used
                    ' rather than skipping the read.
                    selectQuery = EmptyTaskActivityDetailsFileSelect
                End If


                sqlCommand = New OleDbCommand(selectQuery, activityFileConnection)

                dataReader = sqlCommand.ExecuteReader
                processStarted = True


            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccurredWhileDisplayingErrors, DataCaptions.ControlName, ex.Message)
            Finally
                If selectRowCountCommand IsNot Nothing Then
                    selectRowCountCommand.Dispose()
                    selectRowCountCommand = Nothing
                End If
                If sqlCommand IsNot Nothing Then
                    sqlCommand.Dispose()
                    sqlCommand = Nothing
                End If
            End Try

            actualRowCount = 0
            Try
                loader.TotalRowCount = totalRowCount
                loader.OnPrepare()

                processStatusUpdater.CanCancel = True

                If processStarted And totalRowCount > 0 And dataReader IsNot Nothing Then
                    ' Only TaskErrorSaveHandler is fed page by page here. Any other loader takes
                    ' all rows in one pass.
                    If TypeOf loader Is TaskErrorSaveHandler Then
                        ' For save handlers each pass of this loop is one sheet.
                        ' TaskErrorSaveHandler lowers TotalRowCount in OnBeginPage until it
                        ' reaches 0.
                        Do While loader.TotalRowCount > 0 And processStarted
                            Try
                                loader.OnBeginPage()
                                actualRowCount = 0
                                Dim maxRowIndex As Long = loader.PageRowCount
                                Do While actualRowCount < maxRowIndex AndAlso dataReader.Read
                                    ' Same seven-value layout as the paged branch of
                                    ' LoadDetailedActivityLog, with the flag text passed as the
                                    ' message argument.
                                    loader.AddRow(New Object() {IIf(dataReader.Item(DataCaptions.ItemName) Is DBNull.Value, "", dataReader.Item(DataCaptions.ItemName)), IIf(dataReader.Item(DataCaptions.ListItem) Is DBNull.Value, "", dataReader.Item(DataCaptions.ListItem)), IIf(dataReader.Item(DataCaptions.FullPath) Is DBNull.Value, "", dataReader.Item(DataCaptions.FullPath)), IIf(dataReader.Item(DataCaptions.Name) Is DBNull.Value, "", dataReader.Item(DataCaptions.Name)), IIf(dataReader.Item(DataCaptions.Value) Is DBNull.Value, "", dataReader.Item(DataCaptions.Value)), IIf(dataReader.Item(DataCaptions.InfoIcon) Is DBNull.Value, Nothing, _infoIcon), IIf(dataReader.Item(DataCaptions.Date) Is DBNull.Value, "", dataReader.Item(DataCaptions.Date))}, , , , IIf(dataReader.Item(DataCaptions.InfoIcon) Is DBNull.Value, "", dataReader.Item(DataCaptions.InfoIcon)))
                                    actualRowCount += 1
                                    processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, (actualRowCount / maxRowIndex) * 100)
                                    If processStatusUpdater.IsCancelRequested Then
                                        Exit Do
                                    End If
                                Loop
                            Catch ex As Exception
                                processStarted = False
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccurredWhileDisplayingErrors, UpdateControlName, ex.Message)
                                MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, loader.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Finally
                                loader.OnEndPage()
                            End Try
                            If processStatusUpdater.IsCancelRequested Then
                                Exit Do
                            End If
                        Loop
                    Else
                        ' The grid branch stops at the counted total or when Read returns False,
                        ' whichever comes first.
                        Do While actualRowCount < totalRowCount AndAlso dataReader.Read
                            ' Same eight-value grid layout as the detailed loader, with the list
                            ' value in both list-name columns.
                            loader.AddRow(New Object() {IIf(dataReader.Item(DataCaptions.ListItem) Is DBNull.Value, "", dataReader.Item(DataCaptions.ListItem)), IIf(dataReader.Item(DataCaptions.ItemName) Is DBNull.Value, "", dataReader.Item(DataCaptions.ItemName)), IIf(dataReader.Item(DataCaptions.ListItem) Is DBNull.Value, "", dataReader.Item(DataCaptions.ListItem)), IIf(dataReader.Item(DataCaptions.FullPath) Is DBNull.Value, "", dataReader.Item(DataCaptions.FullPath)), IIf(dataReader.Item(DataCaptions.Name) Is DBNull.Value, "", dataReader.Item(DataCaptions.Name)), IIf(dataReader.Item(DataCaptions.Value) Is DBNull.Value, "", dataReader.Item(DataCaptions.Value)), IIf(dataReader.Item(DataCaptions.InfoIcon) Is DBNull.Value, Nothing, _infoIcon), IIf(dataReader.Item(DataCaptions.Date) Is DBNull.Value, "", dataReader.Item(DataCaptions.Date))}, , , , IIf(dataReader.Item(DataCaptions.InfoIcon) Is DBNull.Value, "", dataReader.Item(DataCaptions.InfoIcon)))
                            actualRowCount += 1
                            processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, (actualRowCount / totalRowCount) * 100)
                            If processStatusUpdater.IsCancelRequested Then
                                Exit Do
                            End If
                        Loop
                    End If

                Else
                    ' Shown when the file failed to open or the log has no rows.
                    loader.AddRow(New Object() {FrameworkStringResources.NoErrors, FrameworkStringResources.NoErrorActivityPerformed})
                End If
                ' The progress text here is the fixed error-activity caption rather than
                ' loader.ProcessText.
                processStatusUpdater.OnProcessStatusUpdate(FrameworkResourceManager.iUpdateTaskErrorActivity, 100)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccurredWhileDisplayingErrors, UpdateControlName, ex.Message)
            Finally
                ' OnEnd runs before the reader and connection are closed. For the grid handler it
                ' releases the paint lock.
                loader.OnEnd()
                If dataReader IsNot Nothing Then
                    If Not dataReader.IsClosed Then
                        dataReader.Close()
                    End If
                    dataReader = Nothing
                End If

                If activityFileConnection IsNot Nothing Then
                    If activityFileConnection.State <> ConnectionState.Closed Then
                        activityFileConnection.Close()
                    End If
                    activityFileConnection.Dispose()
                    activityFileConnection = Nothing
                End If

            End Try
        End Sub

        ''' <summary>
        ''' Lists ignored records from the detailed activity file, always through the paged loop.
        ''' The grid handler ends that loop after one page, and TaskErrorSaveHandler splits the
        ''' records into 65535-row sheets.
        ''' </summary>
        Private Sub LoadIgnoredFilesActivityLog(ByVal loader As IActivityHandler)
            Dim activityFileConnection As OleDbConnection = Nothing
            Dim selectRowCountCommand As OleDbCommand = Nothing
            Dim totalRowCount As Long
            Dim sqlCommand As OleDbCommand = Nothing
            Dim dataReader As OleDbDataReader = Nothing
            Dim processStarted As Boolean = False
            Dim actualRowCount As Long

            Dim connectionStringBuilder As StringBuilder
            Try
                ' Ignored rows are read from the detailed activity file, not from a separate file.
                connectionStringBuilder = New StringBuilder(FileInfoFetcher.GenerateConnectionString(ActivityLogPath & FileNames.ListActivityDetailsFile, UpdateTaskErrorsPassword))

                activityFileConnection = New OleDbConnection(connectionStringBuilder.ToString)
                activityFileConnection.Open()

                'find out number of errors:
                totalRowCount = 0
                selectRowCountCommand = New OleDbCommand
                selectRowCountCommand.Connection = activityFileConnection
                selectRowCountCommand.CommandText = TaskActivityDetailsIgnoredSelectRowCountCommand
                ' Only one count is taken. The ignored page has no kind captions to update.
                totalRowCount = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)

                ' The ignored select takes no filter fragments.
                sqlCommand = New OleDbCommand(TaskActivityDetailsIgnoredFileSelect, activityFileConnection)

                dataReader = sqlCommand.ExecuteReader
                processStarted = True


            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccurredWhileDisplayingIgnored, DataCaptions.ControlName, ex.Message)
            Finally
                If selectRowCountCommand IsNot Nothing Then
                    selectRowCountCommand.Dispose()
                    selectRowCountCommand = Nothing
                End If
                If sqlCommand IsNot Nothing Then
                    sqlCommand.Dispose()
                    sqlCommand = Nothing
                End If
            End Try

            actualRowCount = 0
            Try
                loader.TotalRowCount = totalRowCount
                loader.OnPrepare()

                processStatusUpdater.CanCancel = True

                If processStarted And totalRowCount > 0 And dataReader IsNot Nothing Then
                    Do While loader.TotalRowCount > 0 And processStarted
                        Try
                            ' For the grid handler OnBeginPage does nothing and PageRowCount
                            ' equals the total set above, so the first page reads every row.
                            loader.OnBeginPage()
                            actualRowCount = 0
                            Dim maxRowIndex As Long = loader.PageRowCount
                            Do While actualRowCount < maxRowIndex AndAlso dataReader.Read
                                ' Passes False for header, link and error and no message, so
                                ' ignored rows get no tooltip.
                                loader.AddRow(New Object() {IIf(dataReader.Item(DataCaptions.ItemName) Is DBNull.Value, "", dataReader.Item(DataCaptions.ItemName)), IIf(dataReader.Item(DataCaptions.ListItem) Is DBNull.Value, "", dataReader.Item(DataCaptions.ListItem)), IIf(dataReader.Item(DataCaptions.FullPath) Is DBNull.Value, "", dataReader.Item(DataCaptions.FullPath)), IIf(dataReader.Item(DataCaptions.Name) Is DBNull.Value, "", dataReader.Item(DataCaptions.Name)), IIf(dataReader.Item(DataCaptions.Value) Is DBNull.Value, "", dataReader.Item(DataCaptions.Value)), IIf(dataReader.Item(DataCaptions.Date) Is DBNull.Value, "", dataReader.Item(DataCaptions.Date)), IIf(dataReader.Item(DataCaptions.InfoIcon) Is DBNull.Value, Nothing, SystemIcons.Information)}, False, False, False)
                                actualRowCount += 1
                                processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, (actualRowCount / maxRowIndex) * 100)
                                If processStatusUpdater.IsCancelRequested Then
                                    Exit Do
                                End If
                            Loop
                        Catch ex As Exception
                            processStarted = False
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccurredWhileDisplayingIgnored, UpdateControlName, ex.Message)
                            MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, loader.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally
                            loader.OnEndPage()
                        End Try
                        If processStatusUpdater.IsCancelRequested Then
                            Exit Do
                        End If
                    Loop
                Else
                    ' Shown when the file failed to open or nothing was ignored.
                    loader.AddRow(New Object() {FrameworkStringResources.NoIgnoredActivityPerformed})
                End If
                ' Progress finishes under the IgnoredFiles caption.
                processStatusUpdater.OnProcessStatusUpdate(FrameworkStringResources.IgnoredFiles, 100)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccurredWhileDisplayingIgnored, UpdateControlName, ex.Message)
            Finally
                loader.OnEnd()
                If dataReader IsNot Nothing Then
                    If Not dataReader.IsClosed Then
                        dataReader.Close()
                    End If
                    dataReader = Nothing
                End If

                If activityFileConnection IsNot Nothing Then
                    If activityFileConnection.State <> ConnectionState.Closed Then
                        activityFileConnection.Close()
                    End If
                    activityFileConnection.Dispose()
                    activityFileConnection = Nothing
                End If

            End Try
        End Sub

        ''' <summary>
        ''' Shows the settings of each library from the library settings file, followed by that
        ''' library's content types and columns.
        ''' </summary>
        Private Sub LoadListSettings(ByVal loader As IActivityHandler)
            Dim updateRunner As TaskRunnerCore = Nothing
            Dim isTaskCompleted As Boolean = False
            Try
                loader.OnPrepare()
                Try

                    updateRunner = New TaskRunnerCore("", "", Nothing, SPAuthenticationMode.Claims, Nothing)
                    Dim fileName As String = ActivityLogPath & FileNames.ListItemProcessCountFile
                    If File.Exists(fileName) Then
                        updateRunner.ListItemProcessCountSet.ReadXml(fileName)
                        isTaskCompleted = True
                    End If
                    Dim librarySettingsFileName As String = ActivityLogPath & FileNames.ListSettingsFile
                    If File.Exists(librarySettingsFileName) Then
                        updateRunner.LibrarySettingsSet.ReadXml(librarySettingsFileName)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccuredWhileLoadingTaskFile, ex.Message)
                    loader.AddRow(New Object() {ex.Message}, True)
                End Try

                If isTaskCompleted Then
                    Dim taskListItemStatisticsDT As ListProcessStatisticsDataTable = updateRunner.ListItemProcessCountSet.ListProcessStatistics
                    Dim taskProcessDetailsDT As TaskProcessDetailsDataTable = updateRunner.ListItemProcessCountSet.TaskProcessDetails
                    Dim taskProcessDetailsRow As TaskProcessDetailsRow = Nothing

                    If taskProcessDetailsDT.Rows.Count = 1 Then
                        taskProcessDetailsRow = DirectCast(taskProcessDetailsDT.Rows(0), TaskProcessDetailsRow)
                        If taskProcessDetailsRow IsNot Nothing Then
                            Dim doesContainExtractionError As Boolean = taskProcessDetailsRow.DoesContainExtractionError
                            Dim totalTaskErrors As Integer = taskProcessDetailsRow.TotalTaskErrorCount
                        End If
                    End If
                    If updateRunner.LibrarySettingsSet IsNot Nothing Then
                        Dim libraryDT As Schema.LibrarySettings.LibraryDataTable
                        Dim contentTypeDT As Schema.LibrarySettings.ContentTypeDataTable
                        Dim libraryColumnDT As Schema.LibrarySettings.LibraryColumnDataTable
                        Dim associatedFieldDT As Schema.LibrarySettings.AssociatedFieldDataTable
                        Dim externalContentTypeDT As Schema.LibrarySettings.ExternalContentTypeDataTable

                        libraryDT = updateRunner.LibrarySettingsSet.Library
                        contentTypeDT = updateRunner.LibrarySettingsSet.ContentType
                        libraryColumnDT = updateRunner.LibrarySettingsSet.LibraryColumn
                        associatedFieldDT = updateRunner.LibrarySettingsSet.AssociatedField
                        externalContentTypeDT = updateRunner.LibrarySettingsSet.ExternalContentType

                        Dim totalLibrariesCount As Integer = libraryDT.Rows.Count
                        Dim rowIndex As Integer = 1
                        For Each row As DataRow In libraryDT.Rows
                            ' Rows come sorted by ListStatisticsSortOrder, so which row supplies
                            ' the message depends on that order.
                            Dim modificationStatistics() As DataRow = taskListItemStatisticsDT.Select(LibraryNameFilterPhrase & StringFormat.Quotes(row(NameColumn)), ListStatisticsSortOrder)
                            ' Starts empty so that the first statistics row always sets the
                            ' message.
                            Dim subsiteErrorMessage As String = String.Empty
                            Dim itemsInSubsiteError As Integer = 0
                            For Each modificationStatistic As DataRow In modificationStatistics
                                ' The first row's value is taken, then any row whose
                                ' ComparisonType is not 1 replaces it. For types 1, 2, 1, 3 the
                                ' fourth row's value is kept. If every row has type 1, the first
                                ' row's value stays.
                                If subsiteErrorMessage = String.Empty Or modificationStatistic.Item(ComparisonType) <> 1 Then
                                    subsiteErrorMessage = modificationStatistic.Item(DataCaptions.Value)
                                End If
                            Next

                            ' A count of exactly 1 selects the permission and overwrite rows. Any
                            ' other count shows the copy-only and role-permission rows.
                            itemsInSubsiteError = row.Item(ErrorItemCountSuffix)
                            ' Libraries are numbered from 1, in the order of the library table.
                            loader.AddRow(New Object() {rowIndex & RowNumberSeparator & row(NameColumn), String.Empty, subsiteErrorMessage}, True)
                            rowIndex += 1

                            ' Bold header row: the library settings caption, the setting column
                            ' and the value column.
                            loader.AddRow(New Object() {DataCaptions.LibrarySettings, DataCaptions.Setting, DataCaptions.CountValue}, True)
                            ' SayYesOrNo converts the Boolean field. A DBNull in Create throws
                            ' InvalidCastException, and the outer Catch then ends the whole page.
                            loader.AddRow(New Object() {String.Empty, DataCaptions.Create, SayYesOrNo(row(Create))}, False)


                            If itemsInSubsiteError = 1 Then
                                loader.AddRow(New Object() {String.Empty, DataCaptions.SetItemPermissions, SayYesOrNo(row(SetUniquePermissions))}, False)
                                loader.AddRow(New Object() {String.Empty, DataCaptions.CopyFilesOnly, SayYesOrNo(row(CopyFilesOnly))}, False)
                                loader.AddRow(New Object() {String.Empty, DataCaptions.OverwriteItemsCheck, SayYesOrNo(row(OverwriteItemsCheck))}, False)
                            Else
                                loader.AddRow(New Object() {String.Empty, DataCaptions.CopyFilesOnlyOption, SayYesOrNo(row(CopyFilesOnly))}, False)
                                loader.AddRow(New Object() {String.Empty, DataCaptions.SetRolePermissions, SayYesOrNo(row(SetRolePermissionsCheck))}, False)

                            End If
                            loader.AddRow(New Object() {String.Empty, DataCaptions.UserAlertsAdded, SayYesOrNo(row(UserAlertsAdded))}, False)

                            ' Content types are matched to the library by name through
                            ' LibraryFilterPhrase and listed in table order.
                            Dim filteredContentTypeBatchRowsArray() As DataRow = contentTypeDT.Select(LibraryFilterPhrase & StringFormat.Quotes(row(NameColumn)))
                            If filteredContentTypeBatchRowsArray.Length > 0 Then
                                loader.AddRow(New Object() {DataCaptions.ContentType, DataCaptions.Selected}, True)
                                ' The Formatter suffix goes only on the first content type,
                                ' marking it; later rows get no suffix.
                                Dim contentTypeString As String = Formatter
                                For Each contentTypeRow As DataRow In filteredContentTypeBatchRowsArray
                                    loader.AddRow(New Object() {String.Empty, contentTypeRow(NameColumn) & contentTypeString}, False)
                                    contentTypeString = String.Empty
                                Next
                            End If

                            ' Library columns are matched to the library by name in the same way.
                            Dim filteredLibraryColumnBatchRowsArray() As DataRow = libraryColumnDT.Select(LibraryFilterPhrase & StringFormat.Quotes(row(NameColumn)))
                            If filteredLibraryColumnBatchRowsArray.Length > 0 Then
                                loader.AddRow(New Object() {DataCaptions.LibraryColumns, DataCaptions.Existing}, True)
                                Dim isColumnExist As Boolean = False
                                For Each libraryColumnRow As DataRow In filteredLibraryColumnBatchRowsArray
                                    ' A DBNull Exists value counts as not existing.
                                    If TypeOf libraryColumnRow(ExistsColumnName) IsNot DBNull Then
                                        isColumnExist = Convert.ToBoolean(libraryColumnRow(ExistsColumnName))
                                    Else
                                        isColumnExist = False
                                    End If
                                    ' Existing columns use ExistsSeparator between name and type;
                                    ' the others use TabSeparator.
                                    loader.AddRow(New Object() {String.Empty, libraryColumnRow(NameColumn) & IIf(isColumnExist, FrameWorkRes.ExistsSeparator, FrameWorkRes.TabSeparator) & libraryColumnRow(TypeColumnName) & FrameWorkRes.ActualTypeSeparator}, False)
                                Next
                            End If

                            ' An empty one-cell row separates libraries.
                            loader.AddRow(New Object() {String.Empty})
                        Next
                    End If
                Else
                    loader.AddRow(New Object() {FrameworkStringResources.NoActivityPerformed}, True)
                End If
                ' OnEndPage is called once after all libraries, as in LoadTaskStatistics.
                loader.OnEndPage()
                processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, 100)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccuredWhileLoadingListSettings, ex.Message)
            Finally
                updateRunner = Nothing
                loader.OnEnd()
            End Try
        End Sub

#End Region

#Region " View control numbering in other PageViews are implemented here "

        ''' <summary>
        ''' Shows the list-name column that matches the combo and sorts by it. Does nothing for
        ''' DetailedReport and TreeView tasks, or before Initialize has added columns.
        ''' </summary>
        Private Sub DetailedFilter_SelectionCommitChanged(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim detailedActivityGridView As DataGridView = _detailedActivityView.ContentView
                ' DetailedReport and TreeView task types leave the columns untouched. Both parts
                ' of the condition are plain comparisons, so VB's And evaluating both has no side
                ' effect.
                If TaskType <> TaskTypes.DetailedReport And TaskType <> TaskTypes.TreeView Then
                    Dim useMetadataItemName As Boolean = (_detailedActivityFilterCombo.SelectedIndex = 0)
                    ' Before Initialize the grid has no columns, and this guard keeps the lookups
                    ' by name from failing.
                    If detailedActivityGridView.Columns.Count > 0 Then
                        If useMetadataItemName Then
                            detailedActivityGridView.Columns(DataCaptions.ListDetails).Visible = False
                            detailedActivityGridView.Columns(DataCaptions.ListID).Visible = True
                            ' Sorting places rows of the same item or list next to each other
                            ' after the switch.
                            detailedActivityGridView.Sort(detailedActivityGridView.Columns(DataCaptions.ItemName), ListSortDirection.Ascending)
                        Else
                            detailedActivityGridView.Columns(DataCaptions.ListDetails).Visible = True
                            detailedActivityGridView.Columns(DataCaptions.ListID).Visible = False
                            detailedActivityGridView.Sort(detailedActivityGridView.Columns(DataCaptions.ListDetails), ListSortDirection.Ascending)
                        End If

                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, DataCaptions.ErrorWhileChangingFilter, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Same as DetailedFilter_SelectionCommitChanged, but for the error grid.
        ''' </summary>
        Private Sub ErrorFilter_SelectionCommitChanged(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim errorActivityGridView As DataGridView = _errorActivityView.ContentView
                If TaskType <> TaskTypes.DetailedReport And TaskType <> TaskTypes.TreeView Then
                    Dim useMetadataItemName As Boolean = (_errorActivityFilterCombo.SelectedIndex = 0)
                    If errorActivityGridView.Columns.Count > 0 Then
                        If useMetadataItemName Then
                            errorActivityGridView.Columns(DataCaptions.ListDetails).Visible = False
                            errorActivityGridView.Columns(DataCaptions.ListID).Visible = True
                            errorActivityGridView.Sort(errorActivityGridView.Columns(DataCaptions.ItemName), ListSortDirection.Ascending)
                        Else
                            errorActivityGridView.Columns(DataCaptions.ListDetails).Visible = True
                            errorActivityGridView.Columns(DataCaptions.ListID).Visible = False
                            errorActivityGridView.Sort(errorActivityGridView.Columns(DataCaptions.ListDetails), ListSortDirection.Ascending)
                        End If

                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, DataCaptions.ErrorWhileChangingErrorFilter, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Reloads the detailed grid from the file using the current state of all four boxes.
        ''' </summary>
        Private Sub ViewDetailedFilter_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' A new loader is built for every click, so the grid is cleared and reloaded from the
            ' file rather than filtered in place. The OLE DB file is reopened every time a box
            ' changes.
            Dim loader As GridViewLoadHandler
            loader = New GridViewLoadHandler(Me, _detailedActivityView.ContentView, FrameworkResourceManager.iUpdateTaskDetailedActivity)
            LoadDetailedActivityLog(loader, _detailedErrorActivityFilterCheckbox.Checked, _detailedWarningActivityFilterCheckbox.Checked, _detailedIgnoredActivityFilterCheckbox.Checked, _detailedSuccessActivityFilterCheckbox.Checked)
        End Sub

        ''' <summary>
        ''' Warnings come first here to match the LoadErrorsActivityLog parameter order.
        ''' </summary>
        Private Sub ViewErroredFilter_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' Reads only the error page's boxes, whichever page's box raised the event.
            Dim loader As GridViewLoadHandler
            loader = New GridViewLoadHandler(Me, _errorActivityView.ContentView, FrameworkResourceManager.iUpdateTaskErrorActivity)
            LoadErrorsActivityLog(loader, _erroredWarningActivityFilterCheckbox.Checked, _erroredActivityFilterCheckbox.Checked)
        End Sub


#End Region

#Region " GridView's helper functions are implemented here "

        Private Sub AddRow(ByVal contentGridView As DataGridView, ByVal values() As Object, Optional ByVal boldFont As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal cellAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal tag As String = "")

            ' CreateCells builds one cell per grid column and fills them from values in order.
            ' Fewer values leave the trailing cells empty.
            Dim row As New DataGridViewRow
            row.CreateCells(contentGridView, values)
            If boldFont Then
                ' A new bold Font based on the grid's default is created for every bold row.
                row.DefaultCellStyle.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Bold)
            End If
            row.DefaultCellStyle.Alignment = alignment
            ' The first cell's alignment is set separately from the row default, so the caption
            ' column can be aligned differently from the rest of the row.
            row.Cells(0).Style.Alignment = cellAlignment
            ' The tag is stored only when the grid has an InfoIcon column and a message was given.
            ' GridView_Icon_ToolTip later reads it as tooltip text.
            If contentGridView.Columns.Contains(DataCaptions.InfoIcon) AndAlso Not String.IsNullOrEmpty(tag) Then
                Dim infoColumnIndex As Integer = contentGridView.Columns(DataCaptions.InfoIcon).Index
                row.Cells(infoColumnIndex).Tag = tag
                row.Cells(infoColumnIndex).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            End If
            ' The row is built on the calling thread and added through Invoke on the thread that
            ' owns the grid, so loaders may run off the UI thread. Invoke requires the grid's
            ' handle to exist.
            contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {row})
        End Sub

        ''' <summary>
        ''' open controls only the styling: underlined blue text in the link cell. The Tag is set
        ''' either way.
        ''' </summary>
        Private Sub AddLinkRow(ByVal contentGridView As DataGridView, ByVal values() As Object, ByVal open As Boolean, ByVal linkColumnIndex As Integer)
            Dim row As New DataGridViewRow
            row.CreateCells(contentGridView, values)
            row.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            ' Row.Tag keeps the index of the link column. LoadLinkRowFile reads it back to find
            ' the path cell, and rows without a Tag are never opened.
            row.Tag = linkColumnIndex
            If open Then
                row.Cells(linkColumnIndex).Style.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Underline)
                row.Cells(linkColumnIndex).Style.ForeColor = Color.Blue
            End If
            contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {row})
        End Sub

        Private Sub InsertRow(ByVal contentGridView As DataGridView, ByVal values() As Object, Optional ByVal rowIndex As Integer = 0, Optional ByVal boldFont As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)
            Dim row As New DataGridViewRow
            row.CreateCells(contentGridView, values)
            If boldFont Then
                row.DefaultCellStyle.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Bold)
            End If
            row.DefaultCellStyle.Alignment = alignment
            ' An index at or past the end appends instead of inserting, so any rowIndex from 0
            ' upward is accepted.
            If (rowIndex < contentGridView.Rows.Count) Then
                contentGridView.Invoke(New InsertGridViewRowCallBack(AddressOf contentGridView.Rows.Insert), New Object() {rowIndex, row})
            Else
                contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {row})
            End If
        End Sub

        ''' <summary>
        ''' Rows.Clear is passed through Invoke so it runs on the grid's thread.
        ''' </summary>
        Private Sub ClearRows(ByVal contentGridView As DataGridView)
            contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))
        End Sub

        ''' <summary>
        ''' Switching to Fill and back to None keeps the filled widths as fixed widths that the user
        ''' can still drag.
        ''' </summary>
        Private Sub ResizeGridView(ByVal contentGridView As DataGridView)
            contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            GridView.ResizeGridView(contentGridView)
        End Sub

        Private Sub AddSmallColumn(ByVal contentGridView As DataGridView, ByVal name As String, ByVal caption As String, ByVal type As System.Type, Optional ByVal isImagecolumn As Boolean = False)
            If isImagecolumn Then
                Dim column As New DataGridViewImageColumn
                column.Name = name
                column.HeaderText = caption
                column.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                ' A width of 20 fits only the icon; AddColumn uses 70.
                column.Width = 20
                column.ValuesAreIcons = True
                ' With NullValue set to Nothing, a row without a flag shows an empty cell instead
                ' of the image column's default placeholder image.
                column.DefaultCellStyle.NullValue = Nothing
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), New Object() {column})
            Else
                ' The text column is added first. ValueType is then set on the column as it sits
                ' in the grid, found by the returned index.
                Dim column As New DataGridViewTextBoxColumn
                column.Name = name
                column.HeaderText = caption
                ' Columns.Add returns the new column's index, which is used to set ValueType once
                ' the column is in the grid.
                Dim columnIndex As Integer = contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), New Object() {column})
                contentGridView.Columns(columnIndex).ValueType = type
            End If
        End Sub

        ''' <summary>
        ''' Same as AddSmallColumn except that the image column is 70 pixels wide. Initialize uses
        ''' this method for every page.
        ''' </summary>
        Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal name As String, ByVal caption As String, ByVal type As System.Type, Optional ByVal isImagecolumn As Boolean = False)
            If isImagecolumn Then
                Dim column As New DataGridViewImageColumn
                column.Name = name
                column.HeaderText = caption
                column.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                column.Width = 70
                column.ValuesAreIcons = True
                column.DefaultCellStyle.NullValue = Nothing
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), New Object() {column})
            Else
                Dim column As New DataGridViewTextBoxColumn
                column.Name = name
                column.HeaderText = caption
                ' Invoke returns an Object, and the column index is converted to Integer
                ' implicitly.
                Dim columnIndex As Integer = contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), New Object() {column})
                contentGridView.Columns(columnIndex).ValueType = type
            End If
        End Sub

#End Region

#Region " GridView Event Handlers are implemented here "

        ''' <summary>
        ''' Links on the settings page that match a known guide path are cancelled and opened as
        ''' dialogs instead. Any other address is left to navigate.
        ''' </summary>
        Private Sub TaskDetailsBrowser_Navigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs)
            ' Each branch builds a new TaskSettings, and the Finally drops the reference.
            Dim updateTaskSettings As Updating.Model.TaskSettings = Nothing
            Try
                ' Branches are matched on Url.AbsolutePath only, so the host, query string and
                ' fragment do not affect which branch runs.
                If e.Url.AbsolutePath = GuideResourceFiles.GuideCopyListDataLink OrElse e.Url.AbsolutePath = GuideResourceFiles.GuideCopyListDataFilesLink Then
                    ' Cancel keeps the browser on the settings page.
                    e.Cancel = True
                    Dim exportItemsDialog As New DataFileViewerDialog
                    ' Task settings are reloaded from the task options file on every click, so the
                    ' dialog always reflects the file.
                    updateTaskSettings = Updating.Model.TaskSettings.CreateInstance(TaskName, TaskType, ActivityLogPath & FileNames.TaskOptionsFileName)
                    ' Paginate is set before the reader is handed to the dialog, so the dialog
                    ' reads the data file in pages.
                    updateTaskSettings.Paginate = True
                    updateTaskSettings.UpdateItems.FilterString = ExportItemNamePhrase
                    updateTaskSettings.UpdateItems.Fields = ExportItemsTaskFields
                    exportItemsDialog.DataFilePageReader = updateTaskSettings.UpdateItems
                    exportItemsDialog.PrepareRowCountByItself = True
                    exportItemsDialog.UpdateItemsMode = True
                    exportItemsDialog.IsUpdateMode = True
                    ' ShowDialog blocks until the dialog closes. Its owner is the settings view's
                    ' parent form.
                    exportItemsDialog.ShowDialog(_settingsActivityView.View.ParentForm)
                    ' Dispose runs only if ShowDialog returns. An exception skips it and is logged
                    ' by the Catch.
                    exportItemsDialog.Dispose()

                ElseIf e.Url.AbsolutePath = GuideResourceFiles.GuideCopyListDataResultLink OrElse e.Url.AbsolutePath = GuideResourceFiles.GuideCopyListItemFilesResultLink Then
                    e.Cancel = True
                    ' Uses the same reader as the branch above, but with the result filter instead
                    ' of the item name filter and with IsUpdateMode off.
                    Dim exportItemsDialog As New DataFileViewerDialog
                    updateTaskSettings = Updating.Model.TaskSettings.CreateInstance(TaskName, TaskType, ActivityLogPath & FileNames.TaskOptionsFileName)
                    updateTaskSettings.Paginate = True
                    updateTaskSettings.UpdateItems.FilterString = ExportItemResultPhrase
                    updateTaskSettings.UpdateItems.Fields = ExportItemsTaskFields
                    exportItemsDialog.DataFilePageReader = updateTaskSettings.UpdateItems
                    exportItemsDialog.PrepareRowCountByItself = True
                    exportItemsDialog.UpdateItemsMode = True
                    exportItemsDialog.IsUpdateMode = False
                    exportItemsDialog.ShowDialog(_settingsActivityView.View.ParentForm)
                    exportItemsDialog.Dispose()

                ElseIf e.Url.AbsolutePath = GuideResourceFiles.GuideLibrarySetupLink OrElse e.Url.AbsolutePath = GuideResourceFiles.GuideMetadataFileLink Then
                    e.Cancel = True
                    Dim importMetadataDiaLog As New DataFileViewerDialog
                    updateTaskSettings = Updating.Model.TaskSettings.CreateInstance(TaskName, TaskType, ActivityLogPath & FileNames.TaskOptionsFileName)
                    updateTaskSettings.Paginate = True
                    ' The metadata file is checked first. If it is missing, a warning names its
                    ' expected path and no dialog opens.
                    If (File.Exists(updateTaskSettings.Lookup.MetadataFile)) Then
                        ' The Lookup reader is pointed at the metadata file and sheet before it is
                        ' handed to the dialog.
                        updateTaskSettings.Lookup.FileName = updateTaskSettings.Lookup.MetadataFile
                        updateTaskSettings.Lookup.SheetName = updateTaskSettings.Lookup.MetadataSheet
                        importMetadataDiaLog.DataFilePageReader = updateTaskSettings.Lookup
                        importMetadataDiaLog.PrepareRowCountByItself = True
                        importMetadataDiaLog.UpdateItemsMode = False
                        importMetadataDiaLog.IsUpdateMode = True
                        importMetadataDiaLog.ShowDialog(_settingsActivityView.View.ParentForm)
                    Else
                        ' String.Format puts the missing path into the MetadataFileNotFound
                        ' template.
                        MessageBox.Show(String.Format(GuideResourceFiles.MetadataFileNotFound, updateTaskSettings.Lookup.MetadataFile), DataCaptions.MetaDataFile, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                    importMetadataDiaLog.Dispose()
                ElseIf e.Url.AbsolutePath = GuideResourceFiles.GuideFileBatchLink OrElse e.Url.AbsolutePath = GuideResourceFiles.OnDemandFilebatchLink Then
                    e.Cancel = True
                    Dim importMetadataDiaLog As New DataFileViewerDialog
                    updateTaskSettings = Updating.Model.TaskSettings.CreateInstance(TaskName, TaskType, ActivityLogPath & FileNames.TaskOptionsFileName)
                    updateTaskSettings.Paginate = True
                    If (File.Exists(updateTaskSettings.BatchOptions.BatchFileName)) Then
                        ' The batch file is shown through the Lookup reader, pointed at the batch
                        ' file and sheet.
                        updateTaskSettings.Lookup.FileName = updateTaskSettings.BatchOptions.BatchFileName
                        updateTaskSettings.Lookup.SheetName = updateTaskSettings.BatchOptions.BatchSheetName
                        importMetadataDiaLog.DataFilePageReader = updateTaskSettings.Lookup
                        importMetadataDiaLog.PrepareRowCountByItself = True
                        importMetadataDiaLog.UpdateItemsMode = False
                        importMetadataDiaLog.IsUpdateMode = True
                        importMetadataDiaLog.ShowDialog(_settingsActivityView.View.ParentForm)
                    Else
                        ' The batch case reuses the metadata-not-found template with the batch
                        ' file path and the batch file title.
                        MessageBox.Show(String.Format(GuideResourceFiles.MetadataFileNotFound, updateTaskSettings.BatchOptions.BatchFileName), DataCaptions.FileBatchFileTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                    importMetadataDiaLog.Dispose()

                ElseIf e.Url.AbsolutePath = GuideResourceFiles.GuideWebSsoLink Then
                    e.Cancel = True
                    ' LaunchAssistant runs before the dashboard dialog is shown.
                    WebSsoDashboardDialog.LaunchAssistant()
                    ' Using disposes the dashboard dialog even if ShowDialog throws.
                    Using dashboardDialog As WebSsoDashboardDialog = New WebSsoDashboardDialog(String.Empty)
                        dashboardDialog.ShowDialog()
                    End Using
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ApplicationTitle, ErrorWhileLinking, ex.Message)
            Finally
                updateTaskSettings = Nothing
            End Try
        End Sub


        ''' <summary>
        ''' Scales a bitmap to the system small icon size with bicubic interpolation and wraps the
        ''' result as an icon.
        ''' </summary>
        Private Function ResizeIcon(ByVal bitmapSource As Bitmap) As Icon
            Dim smallSize As Size = SystemInformation.SmallIconSize
            ' The target bitmap has the system small icon size, for example 16 by 16 at standard
            ' DPI.
            Dim targetIcon As New Bitmap(smallSize.Width, smallSize.Height)
            Using graphicSource As Graphics = Graphics.FromImage(targetIcon)
                graphicSource.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                ' DrawImage stretches the whole source into the target rectangle, so the aspect
                ' ratio follows the target.
                graphicSource.DrawImage(bitmapSource, New Rectangle(Point.Empty, smallSize))
            End Using
            ' The handle from GetHicon is wrapped directly, with no clone and no DestroyIcon call.
            Return Icon.FromHandle(targetIcon.GetHicon)
        End Function

        ''' <summary>
        ''' Applies the same scaling to the system information icon. The constructor calls it once
        ''' per viewer for the flag column.
        ''' </summary>
        Private Function ResizeIcon() As Icon
            Dim smallSize As Size = SystemInformation.SmallIconSize
            Dim resizedIcon As Icon
            ' The Using block disposes both bitmaps once the clone exists.
            Using targetIcon As New Bitmap(smallSize.Width, smallSize.Height), sourceBitmap As Bitmap = SystemIcons.Information.ToBitmap
                Using graphicSource As Graphics = Graphics.FromImage(targetIcon)
                    graphicSource.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    graphicSource.DrawImage(sourceBitmap, New Rectangle(Point.Empty, smallSize))
                End Using
                ' Icon.FromHandle does not own the handle from GetHicon, so the icon is cloned before
                ' the handle is destroyed.
                Dim iconHandle As IntPtr = targetIcon.GetHicon
                ' Clone copies the icon so the result stays valid after DestroyIcon frees the
                ' handle.
                resizedIcon = DirectCast(Icon.FromHandle(iconHandle).Clone, Icon)
                Try
                    DestroyIcon(iconHandle)
                Catch ex As DllNotFoundException
                    ' Without user32 (Mono) the handle is not a user32 icon and is left as it is.
                Catch ex As EntryPointNotFoundException
                End Try
            End Using
            Return resizedIcon
        End Function

        ''' <summary>
        ''' DestroyIcon from user32 frees the handle returned by GetHicon. It returns True on
        ''' success, and the result is not checked.
        ''' </summary>
        Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean


#End Region

#Region " Excel save result implemented here "

        ''' <summary>
        ''' Writes the statistics, error, ignored and detailed sheets through the OLE DB save
        ''' handlers. Any existing file at the path is deleted first, and the statistics sheet is
        ''' created before TaskStatisticsSaveHandler fills it.
        ''' </summary>
        Private Sub SaveResult(ByVal destinationXlsFileName As String)
            Dim xlsConnection As OleDbConnection = Nothing
            Dim xlsCommand As OleDbCommand = Nothing
            Try

                processStatusUpdater.OnProcessStatusUpdate(FrameWorkRes.ResultFileSave, 0)

                If File.Exists(destinationXlsFileName) Then
                    File.Delete(destinationXlsFileName)
                End If
                ' The connection string is the fixed prefix, then the file path, then the fixed
                ' suffix. The same string goes to every handler, so each opens its own connection
                ' to the same file.
                Dim xlsConnectionString As StringBuilder = New StringBuilder(ExcelConnectPhrase)
                xlsConnectionString.Append(destinationXlsFileName)
                xlsConnectionString.Append(ExcelConnectEnd)
                xlsConnection = New OleDbConnection(xlsConnectionString.ToString)
                xlsConnection.Open()

                xlsCommand = New OleDbCommand
                xlsCommand.Connection = xlsConnection
                ' The statistics sheet is created with a fixed statement so that the statistics
                ' handler's Fill finds it.
                xlsCommand.CommandText = TaskStatisticsCreateCommand

                xlsCommand.ExecuteNonQuery()
                ' Each handler is disposed right after its loader returns, which closes its own
                ' connection.
                Dim taskStatisticsHandler As New TaskStatisticsSaveHandler(Me, xlsConnectionString.ToString)
                LoadTaskStatistics(taskStatisticsHandler)
                taskStatisticsHandler.Dispose()


                Dim taskErrorsHandler As New TaskErrorSaveHandler(Me, xlsConnectionString.ToString)
                ' The error and ignored logs both use TaskErrorSaveHandler. The three-argument
                ' form gives the ignored log its own sheet base name.
                LoadErrorsActivityLog(taskErrorsHandler)
                taskErrorsHandler.Dispose()

                Dim taskErrorsHandler1 As New TaskErrorSaveHandler(Me, xlsConnectionString.ToString, IgnoredSheetName)
                LoadIgnoredFilesActivityLog(taskErrorsHandler1)
                taskErrorsHandler.Dispose()

                Dim detailedActivityHandler As New TaskDetailsSaveHandler(Me, xlsConnectionString.ToString)
                ' The detailed save runs with default arguments, so all four kinds are written.
                LoadDetailedActivityLog(detailedActivityHandler)
                detailedActivityHandler.Dispose()

                processStatusUpdater.OnProcessStatusUpdate(FrameWorkRes.ResultFileSave, 100)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ProductName, FaiToWriteResults, DataCaptions.ResultFileName, ex.Message)
                MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, ResultWriteErrorCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If xlsCommand IsNot Nothing Then
                    xlsCommand.Dispose()
                    xlsCommand = Nothing
                End If

                If xlsConnection IsNot Nothing Then
                    If xlsConnection.State <> ConnectionState.Closed Then
                        xlsConnection.Close()
                    End If
                    xlsConnection.Dispose()
                    xlsConnection = Nothing
                End If

            End Try
        End Sub

        ''' <summary>
        ''' Builds the workbook with OpenXmlManager. Any file at the path is deleted first, and
        ''' sheets are written in the order statistics, errors, ignored, detailed. Each Save method
        ''' catches its own errors, so one failing sheet does not stop the next. Only a failed
        ''' delete, such as when the file is open elsewhere, stops the whole save here.
        ''' </summary>
        Private Sub SaveExcelResult(ByVal destinationXlsFileName As String)
            Try
                processStatusUpdater.OnProcessStatusUpdate(FrameWorkRes.ResultFileSave, 0)

                If File.Exists(destinationXlsFileName) Then
                    File.Delete(destinationXlsFileName)
                End If
                ' Each Save call opens its own source connection and writes through
                ' OpenXmlManager.Write to the same destination path.
                SaveTaskStatistics(destinationXlsFileName)
                SaveErrorsActivityLog(destinationXlsFileName)
                SaveIgnoredFilesActivityLog(destinationXlsFileName)
                SaveDetailedActivityLog(destinationXlsFileName)

                processStatusUpdater.OnProcessStatusUpdate(FrameWorkRes.ResultFileSave, 100)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ProductName, FaiToWriteResults, DataCaptions.ResultFileName, ex.Message)
                MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, ResultWriteErrorCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub


        ''' <summary>
        ''' Builds the same statistics as LoadTaskStatistics into a two-column table and writes it
        ''' as one sheet.
        ''' </summary>
        Private Sub SaveTaskStatistics(ByVal FileName As String)
            Dim updateRunner As TaskRunnerCore = Nothing
            Dim isTaskCompleted As Boolean = False
            ' Columns.Add with only a name creates String columns. A row given one value leaves
            ' its second column as DBNull.
            Dim taskStatisticsDataTable As New DataTable
            Try
                taskStatisticsDataTable.Columns.Add(DataCaptions.CountName)
                taskStatisticsDataTable.Columns.Add(DataCaptions.CountValue)

                Try
                    updateRunner = New TaskRunnerCore("", "", Nothing, SPAuthenticationMode.Claims, Nothing)
                    Dim processCountFileName As String = ActivityLogPath & FileNames.ListItemProcessCountFile
                    If File.Exists(processCountFileName) Then
                        updateRunner.ListItemProcessCountSet.ReadXml(processCountFileName)
                        isTaskCompleted = True

                    End If
                    Dim librarySettingsFileName As String = ActivityLogPath & FileNames.ListSettingsFile
                    If File.Exists(librarySettingsFileName) Then
                        updateRunner.LibrarySettingsSet.ReadXml(librarySettingsFileName)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccuredWhileLoadingFile, ex.Message)
                    ' The error message becomes a one-cell row at the top of the sheet.
                    taskStatisticsDataTable.Rows.Add(ex.Message)
                End Try

                If (isTaskCompleted) Then
                    Dim taskListItemStatisticsDT As ListProcessStatisticsDataTable = updateRunner.ListItemProcessCountSet.ListProcessStatistics
                    Dim taskProcessDetailsDT As TaskProcessDetailsDataTable = updateRunner.ListItemProcessCountSet.TaskProcessDetails
                    Dim taskProcessDetailsRow As TaskProcessDetailsRow = Nothing

                    Dim totalListMetadataFolderProcessedCount As Integer = 0
                    Dim totalListMetadataFileProcessedCount As Integer = 0
                    Dim totalListMetadataFileVersionProcessedCount As Integer = 0
                    Dim totalListMetadataTimeProcessed As Double = 0

                    Dim totalLibraryCount As Integer = 0
                    Dim totalLibraryProcessedCount As Integer = 0
                    Dim totalLibraryNotProcessedCount As Integer = 0
                    Dim totalListFolderCreated As Integer = 0
                    Dim totalListFolderDeleted As Integer = 0
                    Dim totalListFileExtractedCount As Integer = 0
                    Dim totalListFileDeleted As Integer = 0
                    Dim totalListFileVersionExtractedCount As Integer = 0
                    Dim totalListFileIngoredCount As Integer = 0
                    Dim totalErroredItems As Integer = 0

                    Dim totalSourceListMetadataTimeProcessed As Double = 0

                    If taskProcessDetailsDT.Rows.Count = 1 Then
                        taskProcessDetailsRow = DirectCast(taskProcessDetailsDT.Rows(0), TaskProcessDetailsRow)
                        If taskProcessDetailsRow IsNot Nothing Then
                            Dim totalErrorCount As Integer = taskProcessDetailsRow.TotalTaskErrorCount

                        End If
                    End If
                    If updateRunner.LibrarySettingsSet IsNot Nothing Then
                        Dim libraryDT As Schema.LibrarySettings.LibraryDataTable
                        libraryDT = updateRunner.LibrarySettingsSet.Library
                        Dim rowIndex As Integer = 0
                        Dim totalLibrariesCount As Integer
                        totalLibrariesCount = libraryDT.Rows.Count
                        totalLibraryCount = totalLibrariesCount
                        If totalLibrariesCount > 0 Then
                            Dim row As Schema.LibrarySettings.LibraryRow

                            For Each row In libraryDT.Rows
                                Dim libraryStatistics() As DataRow = taskListItemStatisticsDT.Select(LibraryNameFilterPhrase & StringFormat.Quotes(row.Name))

                                Dim modificationMetadataFolderProcessedCount As Integer = 0

                                Dim modificationMetadataFileProcessedCount As Integer = 0
                                Dim modificationMetadataFileVersionProcessedCount As Integer = 0

                                Dim modificationMetadataTimeProcessed As Double = 0

                                Dim libraryFolderCreated As Integer = 0
                                Dim libraryFolderDeleted As Integer = 0
                                Dim libraryFileExported As Integer = 0
                                Dim libraryFileVersionExported As Integer = 0
                                Dim libraryFileIgnored As Integer = 0
                                Dim libraryFileCreated As Integer = 0
                                Dim libraryFileDeleted As Integer = 0
                                Dim errorsInLibrary As Integer = 0

                                For Each modificationStatistic As ListProcessStatisticsRow In libraryStatistics
                                    Try
                                        modificationMetadataFolderProcessedCount += modificationStatistic.TotalFolders
                                        modificationMetadataFileProcessedCount += modificationStatistic.TotalFiles
                                        modificationMetadataFileVersionProcessedCount += modificationStatistic.TotalFileVersions
                                        errorsInLibrary += modificationStatistic.TotalErrors
                                        libraryFolderCreated += modificationStatistic.FoldersCreated
                                        libraryFolderDeleted += modificationStatistic.FoldersDeleted
                                        libraryFileExported += modificationStatistic.FilesExported
                                        libraryFileVersionExported += modificationStatistic.FileVersionsExported
                                        libraryFileIgnored += modificationStatistic.FilesIgnored
                                        libraryFileCreated += modificationStatistic.FilesCreated
                                        libraryFileDeleted += modificationStatistic.FilesDeleted
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccuredWhileLoadingFile, DataCaptions.ListStatistics, ex.Message)
                                    End Try
                                Next

                                If libraryStatistics.Length > 0 Then
                                    totalLibraryProcessedCount += 1
                                    totalListMetadataFolderProcessedCount += modificationMetadataFolderProcessedCount
                                    totalListMetadataFileProcessedCount += modificationMetadataFileProcessedCount
                                    totalListMetadataFileVersionProcessedCount += modificationMetadataFileVersionProcessedCount
                                    totalListMetadataTimeProcessed += modificationMetadataTimeProcessed
                                    totalListFolderCreated += libraryFolderCreated
                                    totalListFolderDeleted += libraryFolderDeleted
                                    totalListFileExtractedCount += libraryFileExported + libraryFileCreated
                                    totalListFileDeleted += libraryFileDeleted
                                    totalListFileVersionExtractedCount += libraryFileVersionExported
                                    totalListFileIngoredCount += libraryFileIgnored
                                    totalErroredItems += errorsInLibrary
                                End If
                            Next

                            Dim totalListMetadataTimeProcessedString As String = totalListMetadataTimeProcessed & TimeStringFormatter
                            Dim totalSourceListMetadataTimeProcessedString As String = totalSourceListMetadataTimeProcessed & TimeStringFormatter
                            totalLibraryNotProcessedCount = totalLibraryCount - totalLibraryProcessedCount

                            ' For the save, progress restarts at 0, and each library then reports
                            ' with empty text.
                            processStatusUpdater.OnProcessStatusUpdate(FrameworkStringResources.SavingFileResult, 0)

                            taskStatisticsDataTable.NewRow()
                            ' Rows.Add with a single value fills only CountName, and CountValue
                            ' stays DBNull.
                            taskStatisticsDataTable.Rows.Add(DataCaptions.TaskStatistics)
                            ' A row holding the column names is added as data after the title row,
                            ' so the sheet shows its own caption line.
                            Dim firstRowInserted As DataRow = taskStatisticsDataTable.NewRow
                            firstRowInserted(DataCaptions.CountName) = DataCaptions.CountName
                            firstRowInserted(DataCaptions.CountValue) = DataCaptions.CountValue
                            taskStatisticsDataTable.Rows.Add(firstRowInserted)

                            If TaskType = TaskTypes.CopyFileUpdate Then
                                ' Same CopyFileUpdate summary block as the grid version, written
                                ' as two-column rows.
                                taskStatisticsDataTable.Rows.Add(DataCaptions.TotalLibraries, totalLibraryProcessedCount)
                                taskStatisticsDataTable.Rows.Add(DataCaptions.TotalFolders, totalListFolderCreated)
                                taskStatisticsDataTable.Rows.Add(DataCaptions.TotalFoldersDeleted, totalListFolderDeleted)
                                taskStatisticsDataTable.Rows.Add(DataCaptions.TotalFiles, totalListFileExtractedCount)
                                taskStatisticsDataTable.Rows.Add(DataCaptions.TotalFilesDeleted, totalListFileDeleted)
                                taskStatisticsDataTable.Rows.Add(DataCaptions.TotalFilesIgnored, totalListFileIngoredCount)
                                taskStatisticsDataTable.Rows.Add(DataCaptions.TotalErrors, totalErroredItems)

                                taskStatisticsDataTable.Rows.Add("", "")

                                If totalLibrariesCount > 0 Then
                                    taskStatisticsDataTable.Rows.Add(DataCaptions.CategoryWiseTaskStatistics)
                                End If
                            End If


                            For Each row In libraryDT.Rows

                                Dim libraryStatistics() As DataRow = taskListItemStatisticsDT.Select(LibraryNameFilterPhrase & StringFormat.Quotes(row.Name))
                                Dim processedStatisticsCount As Integer = 0

                                Dim modificationMetadataFolderProcessedCount As Integer = 0

                                Dim modificationMetadataFileProcessedCount As Integer = 0
                                Dim modificationMetadataFileVersionProcessedCount As Integer = 0

                                Dim libraryFolderCreated As Integer = 0
                                Dim libraryFolderDeleted As Integer = 0
                                Dim libraryFileExported As Integer = 0
                                Dim libraryFileIgnored As Integer = 0
                                Dim libraryFileCreated As Integer = 0
                                Dim libraryFileDeleted As Integer = 0
                                Dim errorsInLibrary As Integer = 0

                                For Each modificationStatistic As ListProcessStatisticsRow In libraryStatistics
                                    Try
                                        modificationMetadataFolderProcessedCount += modificationStatistic.TotalFolders
                                        modificationMetadataFileProcessedCount += modificationStatistic.TotalFiles
                                        modificationMetadataFileVersionProcessedCount += modificationStatistic.TotalFileVersions
                                        errorsInLibrary += modificationStatistic.TotalErrors
                                        libraryFolderCreated += modificationStatistic.FoldersCreated
                                        libraryFileExported += modificationStatistic.FilesExported
                                        libraryFileIgnored += modificationStatistic.FilesIgnored
                                        libraryFileCreated += modificationStatistic.FilesCreated
                                        libraryFileDeleted += modificationStatistic.FilesDeleted
                                        libraryFolderDeleted += modificationStatistic.FoldersDeleted
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccuredWhileLoadingStatistics, DataCaptions.ListStatistics, ex.Message)
                                    End Try
                                Next
                                If TaskType = TaskTypes.CopyFileFolderUpdate Then
                                    If libraryStatistics.Length > 0 Then
                                        Dim taskLibrarySetting As DataRow = libraryStatistics(0)

                                        processedStatisticsCount += 1
                                        taskStatisticsDataTable.Rows.Add(DataCaptions.LCFLibrary, row(NameColumn))
                                        taskStatisticsDataTable.Rows.Add(DataCaptions.CountFolder, modificationMetadataFolderProcessedCount)
                                        taskStatisticsDataTable.Rows.Add(DataCaptions.CountFile, modificationMetadataFileProcessedCount)

                                        taskStatisticsDataTable.Rows.Add(DataCaptions.Files)


                                        taskStatisticsDataTable.Rows.Add(DataCaptions.FilesExported, libraryFileExported + libraryFileCreated)
                                        taskStatisticsDataTable.Rows.Add(DataCaptions.FilesDeleted, libraryFileDeleted)
                                        taskStatisticsDataTable.Rows.Add(DataCaptions.Folders)
                                        taskStatisticsDataTable.Rows.Add(DataCaptions.FoldersCreated, libraryFolderCreated)
                                        taskStatisticsDataTable.Rows.Add(DataCaptions.FoldersDeleted, libraryFolderDeleted)
                                        taskStatisticsDataTable.Rows.Add("", "")
                                        taskStatisticsDataTable.Rows.Add(DataCaptions.Errors, errorsInLibrary)
                                        taskStatisticsDataTable.Rows.Add(DataCaptions.TotalFilesIgnored, libraryFileIgnored)
                                        taskStatisticsDataTable.Rows.Add("", "")


                                    End If

                                    rowIndex += 1
                                    ' Follows the same progress rule as the grid version: 4
                                    ' libraries report 25, 50, 75 and 100.
                                    processStatusUpdater.OnProcessStatusUpdate("", rowIndex / totalLibrariesCount * 100)
                                Else
                                    If libraryStatistics.Length > 0 Then
                                        Dim taskLibrarySetting As DataRow = libraryStatistics(0)

                                        processedStatisticsCount += 1
                                        taskStatisticsDataTable.Rows.Add(DataCaptions.LCFLibrary, row(NameColumn))
                                        taskStatisticsDataTable.Rows.Add(DataCaptions.CountFolder, modificationMetadataFolderProcessedCount)
                                        taskStatisticsDataTable.Rows.Add(DataCaptions.CountFile, modificationMetadataFileProcessedCount)

                                        taskStatisticsDataTable.Rows.Add(DataCaptions.FoldersCreated, libraryFolderCreated)
                                        taskStatisticsDataTable.Rows.Add(DataCaptions.FoldersDeleted, libraryFolderDeleted)
                                        taskStatisticsDataTable.Rows.Add(DataCaptions.FilesExported, libraryFileExported + libraryFileCreated)
                                        taskStatisticsDataTable.Rows.Add(DataCaptions.FilesDeleted, libraryFileDeleted)
                                        taskStatisticsDataTable.Rows.Add("", "")
                                        taskStatisticsDataTable.Rows.Add(DataCaptions.FilesIgnored, libraryFileIgnored)

                                        taskStatisticsDataTable.Rows.Add(DataCaptions.LibraryErrors, errorsInLibrary)
                                        taskStatisticsDataTable.Rows.Add("", "")

                                    End If
                                    rowIndex += 1
                                    processStatusUpdater.OnProcessStatusUpdate("", rowIndex / totalLibrariesCount * 100)
                                End If

                            Next
                        Else
                            ' Reached when the library table is empty although the count file was
                            ' read.
                            taskStatisticsDataTable.Rows.Add(FrameworkStringResources.NoActivityPerformed)
                        End If
                    End If
                Else
                    ' Reached when the count file was missing or failed to load.
                    taskStatisticsDataTable.Rows.Add(FrameworkStringResources.NoActivityPerformed)
                End If
                processStatusUpdater.OnProcessStatusUpdate(SavingResultFileMessage, 100)
                ' The whole sheet is written in one call at the end, so nothing reaches the file
                ' if an exception is thrown earlier.
                OpenXmlManager.Write(FileName, TaskStatisticsSheetName, taskStatisticsDataTable)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccuredWhileLoadingStatistics, ex.Message)
            Finally
                updateRunner = Nothing
                If taskStatisticsDataTable IsNot Nothing Then
                    taskStatisticsDataTable.Dispose()
                    taskStatisticsDataTable = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Copies the error log into sheet tables of at most 65535 rows each. The filter parameters
        ''' default to showing everything, and only the error and warning flags affect the query.
        ''' </summary>
        Private Sub SaveErrorsActivityLog(ByVal FileName As String, Optional ByVal showErrorItems As Boolean = True, Optional ByVal showWarningItems As Boolean = True, Optional ByVal showIgnoredItems As Boolean = True, Optional ByVal showSuccessItems As Boolean = True)
            Dim activityFileConnection As OleDbConnection = Nothing
            Dim selectRowCountCommand As OleDbCommand = Nothing
            Dim totalRowCount As Long
            Dim sqlCommand As OleDbCommand = Nothing
            Dim dataReader As OleDbDataReader = Nothing
            Dim fileSheetName As String = Nothing
            Dim processStarted As Boolean = False
            Dim selectQuery As String = ""
            Dim totalNumberOfErrorMessages As Long
            Dim totalNumberOfWarningMessages As Long

            Dim connectionStringBuilder As StringBuilder
            Dim result As DataTable = Nothing
            Dim row As DataRow
            Dim fileSheetIndex As Integer
            Dim totalFileSheets As Integer
            Try
                connectionStringBuilder = New StringBuilder(FileInfoFetcher.GenerateConnectionString(ActivityLogPath & FileNames.UpdateActivityErrorsFile, UpdateTaskErrorsPassword))

                activityFileConnection = New OleDbConnection(connectionStringBuilder.ToString)
                activityFileConnection.Open()

                'find out number of errors:
                totalRowCount = 0
                selectRowCountCommand = New OleDbCommand
                selectRowCountCommand.Connection = activityFileConnection
                selectRowCountCommand.CommandText = TaskActivityErrorsSelectRowCountCommand
                totalRowCount = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)

                selectRowCountCommand.CommandText = UpdateActivityErrorsErrorSelectRowCountCommand
                totalNumberOfErrorMessages = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)

                selectRowCountCommand.CommandText = UpdateActivityErrorsWarningSelectRowCountCommand
                totalNumberOfWarningMessages = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)

                ' Saving also refreshes the error page's box captions with the counts.
                _erroredActivityFilterCheckbox.Text = totalNumberOfErrorMessages & CaptionErrors
                _erroredWarningActivityFilterCheckbox.Text = totalNumberOfWarningMessages & CaptionWarnings

                If showWarningItems And showErrorItems Then
                    selectQuery = ErrorsTaskActivityDetailsFileSelect
                ElseIf showWarningItems And Not showErrorItems Then
                    selectQuery = WarningTaskActivityDetailsFileSelect
                ElseIf Not showWarningItems And showErrorItems Then
                    selectQuery = ErrorOnlyTaskActivityDetailsFileSelect
                ElseIf Not showWarningItems And Not showErrorItems Then
                    selectQuery = EmptyTaskActivityDetailsFileSelect
                End If
                sqlCommand = New OleDbCommand(selectQuery, activityFileConnection)

                dataReader = sqlCommand.ExecuteReader
                processStarted = True


            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(myAssemblyName, FrameworkStringResources.ErrorOccurredWhileSavingErrors, DataCaptions.ControlName, ex.Message)
            Finally
                If selectRowCountCommand IsNot Nothing Then
                    selectRowCountCommand.Dispose()
                    selectRowCountCommand = Nothing
                End If
                If sqlCommand IsNot Nothing Then
                    sqlCommand.Dispose()
                    sqlCommand = Nothing
                End If
            End Try

            ' The first row holds the captions as data. The table's columns themselves are named
            ' after DataCaptions fields.
            result = New DataTable
            ' Seven columns named after DataCaptions fields. Value is added before Name, but rows
            ' are filled by name, so the order affects only the column order in the sheet.
            result.Columns.Add(DataCaptions.Item)
            result.Columns.Add(DataCaptions.ListName)
            result.Columns.Add(DataCaptions.ID)
            result.Columns.Add(DataCaptions.Value)
            result.Columns.Add(DataCaptions.Name)
            result.Columns.Add(DataCaptions.InfoIcon)
            result.Columns.Add(DataCaptions.Date)
            row = result.NewRow()
            row(DataCaptions.Item) = DataCaptions.ItemName
            row(DataCaptions.ListName) = DataCaptions.ListName
            ' The ID column's caption row reads ItemID. Its data below comes from the FullPath
            ' field of each record.
            row(DataCaptions.ID) = DataCaptions.ItemID
            row(DataCaptions.Name) = DataCaptions.Name
            row(DataCaptions.Value) = DataCaptions.Value
            row(DataCaptions.InfoIcon) = DataCaptions.Flag
            row(DataCaptions.Date) = DataCaptions.Date
            result.Rows.Add(row)

            ' fileSheetIndex counts the sheets already started, and totalFileSheets holds the row
            ' limit of the current pass.
            fileSheetIndex = 0
            totalFileSheets = CInt(totalRowCount)
            processStatusUpdater.CanCancel = True
            Try
                Do While totalRowCount > 0 And processStarted
                    ' Each pass reads at most 65535 rows, and the remaining count drops by that
                    ' amount. For 150000 rows the passes read 65535, 65535 and 18930.
                    If totalRowCount >= 65535 Then
                        totalFileSheets = 65535
                        totalRowCount = totalRowCount - 65535
                        ' The table so far holds the previous pass's page, which is written before
                        ' this pass starts filling. On the first pass nothing has been written
                        ' yet.
                        If fileSheetIndex > 0 Then
                            WritePageSheet(FileName, fileSheetName, result)
                        End If
                        fileSheetIndex = fileSheetIndex + 1
                    Else
                        totalFileSheets = CInt(totalRowCount)
                        totalRowCount = 0
                        If fileSheetIndex > 0 Then
                            WritePageSheet(FileName, fileSheetName, result)
                            ' In the final short pass the number advances only after a previous
                            ' page was written, so a log that fits one sheet keeps index 0.
                            fileSheetIndex = fileSheetIndex + 1
                        End If
                    End If
                    ' A log that fits one sheet gets the bare name. A longer log's sheets are numbered
                    ' from 1, so its second sheet gets the base name followed by 2.
                    fileSheetName = TabCaptions.UpdateTaskErrorActivityDetails & IIf(fileSheetIndex = 0, String.Empty, fileSheetIndex)
                    ' Marquee style is on while rows are read and off once the page is complete.
                    processStatusUpdater.MarqueeStyle = True
                    Dim i As Long = 0
                    Dim maxRowIndex As Long = totalFileSheets
                    Try
                        processStatusUpdater.CanCancel = True
                        If processStarted And maxRowIndex > 0 And dataReader IsNot Nothing Then

                            Do While i < maxRowIndex AndAlso dataReader.Read
                                ' Each record becomes a DataRow with DBNull fields replaced by
                                ' empty strings. The String columns store dates and numbers as
                                ' text.
                                Dim row1 As DataRow = result.NewRow
                                row1(DataCaptions.Item) = IIf(dataReader.Item(DataCaptions.ItemName) Is DBNull.Value, "", dataReader.Item(DataCaptions.ItemName))
                                row1(DataCaptions.ListName) = IIf(dataReader.Item(DataCaptions.ListItem) Is DBNull.Value, "", dataReader.Item(DataCaptions.ListItem))
                                row1(DataCaptions.ID) = IIf(dataReader.Item(DataCaptions.FullPath) Is DBNull.Value, "", dataReader.Item(DataCaptions.FullPath))
                                row1(DataCaptions.Name) = IIf(dataReader.Item(DataCaptions.Name) Is DBNull.Value, "", dataReader.Item(DataCaptions.Name))
                                row1(DataCaptions.Value) = IIf(dataReader.Item(DataCaptions.Value) Is DBNull.Value, "", dataReader.Item(DataCaptions.Value))
                                ' The flag column receives the message text rather than an icon.
                                row1(DataCaptions.InfoIcon) = IIf(dataReader.Item(DataCaptions.InfoIcon) Is DBNull.Value, "", dataReader.Item(DataCaptions.InfoIcon))
                                row1(DataCaptions.Date) = IIf(dataReader.Item(DataCaptions.Date) Is DBNull.Value, "", dataReader.Item(DataCaptions.Date))
                                result.Rows.Add(row1)
                                i += 1
                                ' CInt rounds the percentage, and progress is sent only when the
                                ' rounded value is a multiple of 5. With 1000 rows, row 50 (5
                                ' percent) reports and row 60 (6 percent) does not.
                                If CInt((i / maxRowIndex) * 100) Mod 5 = 0 Then
                                    processStatusUpdater.OnProcessStatusUpdate(SheetLoadingMessage, (i / maxRowIndex) * 100)
                                End If
                            Loop
                        End If
                        processStatusUpdater.MarqueeStyle = False
                        processStatusUpdater.OnProcessStatusUpdate(SheetLoadingMessage, 100)
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskActivityViewer.myAssemblyName, StringResources.ErrorOccuredWhileLoadingFile, DataCaptions.ListSettingsWorkSheetName, ex.Message)
                        MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, DataCaptions.ErrorWhileLoadingTaskActivityList, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                Loop
                ' Skipped when the table holds only the caption row, that is, when no record was
                ' read.
                If result.Rows.Count > 1 Then
                    ' The last page is written after the loop, under the name set in its pass.
                    OpenXmlManager.Write(FileName, fileSheetName, result)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskActivityViewer.myAssemblyName, StringResources.ErrorOccuredWhileLoadingFile, DataCaptions.ResultFileName, ex.Message)
                MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, DataCaptions.ErrorWhileSavingTaskActivityList, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If result IsNot Nothing Then
                    result.Dispose()
                    result = Nothing
                End If
                connectionStringBuilder = Nothing

                If dataReader IsNot Nothing Then
                    If Not dataReader.IsClosed Then
                        dataReader.Close()
                    End If
                    dataReader = Nothing
                End If
                If activityFileConnection IsNot Nothing Then
                    If activityFileConnection.State <> ConnectionState.Closed Then
                        activityFileConnection.Close()
                    End If
                    activityFileConnection.Dispose()
                    activityFileConnection = Nothing
                End If

            End Try
        End Sub


        ''' <summary>
        ''' Uses the same sheet splitting as SaveErrorsActivityLog, for ignored records from the
        ''' detailed activity file. The filter parameters do not affect the query.
        ''' </summary>
        Private Sub SaveIgnoredFilesActivityLog(ByVal FileName As String, Optional ByVal showErrorItems As Boolean = True, Optional ByVal showWarningItems As Boolean = True, Optional ByVal showIgnoredItems As Boolean = True, Optional ByVal showSuccessItems As Boolean = True)
            Dim activityFileConnection As OleDbConnection = Nothing
            Dim selectRowCountCommand As OleDbCommand = Nothing
            Dim totalRowCount As Long
            Dim sqlCommand As OleDbCommand = Nothing
            Dim dataReader As OleDbDataReader = Nothing
            Dim fileSheetName As String = Nothing
            Dim processStarted As Boolean = False

            Dim connectionStringBuilder As StringBuilder
            Dim result As DataTable = Nothing
            Dim row As DataRow
            Dim fileSheetIndex As Integer
            Dim totalFileSheets As Integer
            Try
                ' Reads the detailed activity file, as LoadIgnoredFilesActivityLog does.
                connectionStringBuilder = New StringBuilder(FileInfoFetcher.GenerateConnectionString(ActivityLogPath & FileNames.ListActivityDetailsFile, UpdateTaskErrorsPassword))

                activityFileConnection = New OleDbConnection(connectionStringBuilder.ToString)
                activityFileConnection.Open()

                'find out number of errors:
                totalRowCount = 0
                selectRowCountCommand = New OleDbCommand
                selectRowCountCommand.Connection = activityFileConnection
                selectRowCountCommand.CommandText = TaskActivityDetailsIgnoredSelectRowCountCommand
                ' Only the ignored count is taken, and it alone sets how many rows are paged.
                totalRowCount = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)

                sqlCommand = New OleDbCommand(TaskActivityDetailsIgnoredFileSelect, activityFileConnection)

                dataReader = sqlCommand.ExecuteReader
                processStarted = True


            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccurredWhileDisplayingIgnored, DataCaptions.ControlName, ex.Message)
            Finally
                If selectRowCountCommand IsNot Nothing Then
                    selectRowCountCommand.Dispose()
                    selectRowCountCommand = Nothing
                End If
                If sqlCommand IsNot Nothing Then
                    sqlCommand.Dispose()
                    sqlCommand = Nothing
                End If
            End Try

            result = New DataTable
            result.Columns.Add(DataCaptions.Item)
            result.Columns.Add(DataCaptions.ListName)
            result.Columns.Add(DataCaptions.ID)
            result.Columns.Add(DataCaptions.Value)
            result.Columns.Add(DataCaptions.Name)
            result.Columns.Add(DataCaptions.InfoIcon)
            result.Columns.Add(DataCaptions.Date)
            row = result.NewRow()
            row(DataCaptions.Item) = DataCaptions.ItemName
            row(DataCaptions.ListName) = DataCaptions.ListName
            row(DataCaptions.ID) = DataCaptions.ItemID
            row(DataCaptions.Name) = DataCaptions.Name
            row(DataCaptions.Value) = DataCaptions.Value
            row(DataCaptions.InfoIcon) = DataCaptions.Flag
            row(DataCaptions.Date) = DataCaptions.Date
            result.Rows.Add(row)

            fileSheetIndex = 0
            totalFileSheets = CInt(totalRowCount)
            processStatusUpdater.CanCancel = True
            Try
                Do While totalRowCount > 0 And processStarted
                    If totalRowCount >= 65535 Then
                        totalFileSheets = 65535
                        totalRowCount = totalRowCount - 65535
                        If fileSheetIndex > 0 Then
                            WritePageSheet(FileName, fileSheetName, result)
                        End If
                        fileSheetIndex = fileSheetIndex + 1
                    Else
                        totalFileSheets = CInt(totalRowCount)
                        totalRowCount = 0
                        If fileSheetIndex > 0 Then
                            WritePageSheet(FileName, fileSheetName, result)
                            fileSheetIndex = fileSheetIndex + 1
                        End If
                    End If
                    ' Sheet names use TaskActivityDetailsIgnoredSheetName as their base and are
                    ' numbered from 1 when more than one sheet is needed.
                    fileSheetName = TaskActivityDetailsIgnoredSheetName & IIf(fileSheetIndex = 0, String.Empty, fileSheetIndex)
                    processStatusUpdater.MarqueeStyle = True
                    Dim i As Long = 0
                    Dim maxRowIndex As Long = totalFileSheets
                    Try
                        processStatusUpdater.CanCancel = True
                        If processStarted And maxRowIndex > 0 And dataReader IsNot Nothing Then

                            Do While i < maxRowIndex AndAlso dataReader.Read
                                Dim row1 As DataRow = result.NewRow
                                row1(DataCaptions.Item) = IIf(dataReader.Item(DataCaptions.ItemName) Is DBNull.Value, "", dataReader.Item(DataCaptions.ItemName))
                                row1(DataCaptions.ListName) = IIf(dataReader.Item(DataCaptions.ListItem) Is DBNull.Value, "", dataReader.Item(DataCaptions.ListItem))
                                row1(DataCaptions.ID) = IIf(dataReader.Item(DataCaptions.FullPath) Is DBNull.Value, "", dataReader.Item(DataCaptions.FullPath))
                                row1(DataCaptions.Name) = IIf(dataReader.Item(DataCaptions.Name) Is DBNull.Value, "", dataReader.Item(DataCaptions.Name))
                                row1(DataCaptions.Value) = IIf(dataReader.Item(DataCaptions.Value) Is DBNull.Value, "", dataReader.Item(DataCaptions.Value))
                                row1(DataCaptions.InfoIcon) = IIf(dataReader.Item(DataCaptions.InfoIcon) Is DBNull.Value, "", dataReader.Item(DataCaptions.InfoIcon))
                                row1(DataCaptions.Date) = IIf(dataReader.Item(DataCaptions.Date) Is DBNull.Value, "", dataReader.Item(DataCaptions.Date))
                                result.Rows.Add(row1)
                                i += 1
                                If CInt((i / maxRowIndex) * 100) Mod 5 = 0 Then
                                    processStatusUpdater.OnProcessStatusUpdate(SheetLoadingMessage, (i / maxRowIndex) * 100)
                                End If
                            Loop
                        End If
                        processStatusUpdater.MarqueeStyle = False
                        processStatusUpdater.OnProcessStatusUpdate(SheetLoadingMessage, 100)
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskActivityViewer.myAssemblyName, StringResources.ErrorOccuredWhileLoadingFile, DataCaptions.ListSettingsWorkSheetName, ex.Message)
                        MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, DataCaptions.ErrorWhileLoadingTaskActivityList, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                Loop
                ' The caption row alone means no records were read, and no sheet is written.
                If result.Rows.Count > 1 Then
                    OpenXmlManager.Write(FileName, fileSheetName, result)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskActivityViewer.myAssemblyName, StringResources.ErrorOccuredWhileLoadingFile, DataCaptions.ResultFileName, ex.Message)
                MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, DataCaptions.ErrorWhileSavingTaskActivityList, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If result IsNot Nothing Then
                    result.Dispose()
                    result = Nothing
                End If
                connectionStringBuilder = Nothing

                If dataReader IsNot Nothing Then
                    If Not dataReader.IsClosed Then
                        dataReader.Close()
                    End If
                    dataReader = Nothing
                End If
                If activityFileConnection IsNot Nothing Then
                    If activityFileConnection.State <> ConnectionState.Closed Then
                        activityFileConnection.Close()
                    End If
                    activityFileConnection.Dispose()
                    activityFileConnection = Nothing
                End If

            End Try
        End Sub

        ''' <summary>
        ''' Uses the same sheet splitting for the detailed log, with the same query building as
        ''' LoadDetailedActivityLog. All four kinds are included unless a caller passes False.
        ''' </summary>
        Private Sub SaveDetailedActivityLog(ByVal FileName As String, Optional ByVal showErrorItems As Boolean = True, Optional ByVal showWarningItems As Boolean = True, Optional ByVal showIgnoredItems As Boolean = True, Optional ByVal showSuccessItems As Boolean = True)
            Dim selectRowCountCommand As OleDbCommand = Nothing
            Dim totalRowCount As Long
            Dim sqlCommand As OleDbCommand = Nothing
            Dim dataReader As OleDbDataReader = Nothing
            Dim fileSheetName As String = Nothing
            Dim processStarted As Boolean = False
            Dim activityFileConnection As OleDbConnection = Nothing
            Dim totalNumberOfErrorMessages As Long
            Dim totalNumberOfWarningMessages As Long
            Dim totalNumberOfIgnoredMessages As Long
            Dim totalNumberOfSuccessMessages As Long
            Dim connectionStringBuilder As StringBuilder
            Dim selectQuery As String = ""
            Dim result As DataTable
            Dim fileSheetIndex As Integer
            Dim totalFileSheets As Integer
            Try
                connectionStringBuilder = New StringBuilder(FileInfoFetcher.GenerateConnectionString(ActivityLogPath & FileNames.ListActivityDetailsFile, UpdateTaskDetailsPassword))

                activityFileConnection = New OleDbConnection(connectionStringBuilder.ToString)
                activityFileConnection.Open()

                'find out number of errors:
                totalRowCount = 0
                selectRowCountCommand = New OleDbCommand
                selectRowCountCommand.Connection = activityFileConnection
                selectRowCountCommand.CommandText = TaskActivityDetailsSelectRowCountCommand
                totalRowCount = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)

                selectRowCountCommand.CommandText = UpdateActivityDetailsErrorSelectRowCountCommand
                totalNumberOfErrorMessages = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)

                selectRowCountCommand.CommandText = UpdateActivityDetailsWarningSelectRowCountCommand
                totalNumberOfWarningMessages = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)

                selectRowCountCommand.CommandText = UpdateActivityDetailsIgnoredSelectRowCountCommand
                totalNumberOfIgnoredMessages = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)

                selectRowCountCommand.CommandText = UpdateActivityDetailsSuccessSelectRowCountCommand
                totalNumberOfSuccessMessages = Convert.ToInt64(selectRowCountCommand.ExecuteScalar)
                ' Like LoadDetailedActivityLog, saving rewrites the detailed page's box captions
                ' with the counts.
                _detailedErrorActivityFilterCheckbox.Text = totalNumberOfErrorMessages & CaptionErrors
                _detailedWarningActivityFilterCheckbox.Text = totalNumberOfWarningMessages & CaptionWarnings
                _detailedIgnoredActivityFilterCheckbox.Text = totalNumberOfIgnoredMessages & CaptionIgnored
                _detailedSuccessActivityFilterCheckbox.Text = totalNumberOfSuccessMessages & CaptionSuccess

                Dim errorTypeFilterString As String = String.Empty
                Dim warningTypeFilterString As String = String.Empty
                Dim ignoredTypeFilterString As String = String.Empty
                Dim successTypeFilterString As String = String.Empty

                If showWarningItems Then
                    warningTypeFilterString = UpdateActivityDetailsWarningFilterString
                Else
                    warningTypeFilterString = String.Empty
                End If
                If showErrorItems Then
                    errorTypeFilterString = UpdateActivityDetailsErrorFilterString
                Else
                    errorTypeFilterString = String.Empty
                End If
                If showIgnoredItems Then
                    ignoredTypeFilterString = UpdateActivityDetailsIgnoredFilterString
                Else
                    ignoredTypeFilterString = String.Empty
                End If
                If showSuccessItems Then
                    successTypeFilterString = UpdateActivityDetailsSuccessFilterString
                Else
                    successTypeFilterString = String.Empty
                End If
                selectQuery = UpdateActivityDetailsLogFileSelect

                If Not String.IsNullOrEmpty(warningTypeFilterString) Then
                    selectQuery += AndCriteria & warningTypeFilterString
                End If
                If Not String.IsNullOrEmpty(errorTypeFilterString) Then
                    selectQuery += AndCriteria & errorTypeFilterString
                End If
                If Not String.IsNullOrEmpty(ignoredTypeFilterString) Then
                    selectQuery += AndCriteria & ignoredTypeFilterString
                End If
                If Not String.IsNullOrEmpty(successTypeFilterString) Then
                    selectQuery += AndCriteria & successTypeFilterString
                End If

                sqlCommand = New OleDbCommand(selectQuery, activityFileConnection)

                dataReader = sqlCommand.ExecuteReader
                processStarted = True


            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccurredWhileDisplaying, DataCaptions.ControlName, ex.Message)
            Finally
                If selectRowCountCommand IsNot Nothing Then
                    selectRowCountCommand.Dispose()
                    selectRowCountCommand = Nothing
                End If
                If sqlCommand IsNot Nothing Then
                    sqlCommand.Dispose()
                    sqlCommand = Nothing
                End If
            End Try

            ' The table is created outside the Try so that the Finally can dispose it.
            result = New DataTable
            fileSheetIndex = 0
            totalFileSheets = CInt(totalRowCount)
            Try

                ' Progress starts at 0 under the saving caption before the caption row is built.
                processStatusUpdater.OnProcessStatusUpdate(FrameworkStringResources.SavingTask, 0)
                processStatusUpdater.MarqueeStyle = True

                result.Columns.Add(DataCaptions.Item)
                result.Columns.Add(DataCaptions.ListName)
                result.Columns.Add(DataCaptions.ID)
                result.Columns.Add(DataCaptions.Value)
                result.Columns.Add(DataCaptions.Name)
                result.Columns.Add(DataCaptions.InfoIcon)
                result.Columns.Add(DataCaptions.Date)
                Dim row As DataRow
                row = result.NewRow()
                row(DataCaptions.Item) = DataCaptions.ItemName
                row(DataCaptions.ListName) = DataCaptions.ListName
                row(DataCaptions.ID) = DataCaptions.ItemID
                row(DataCaptions.Name) = DataCaptions.Name
                row(DataCaptions.Value) = DataCaptions.Value
                row(DataCaptions.InfoIcon) = DataCaptions.Flag
                row(DataCaptions.Date) = DataCaptions.Date
                result.Rows.Add(row)

                ' The loop runs only when the count is above 0 and the reader opened. An empty log
                ' leaves the table with just its caption row for the final write.
                Do While totalRowCount > 0 And processStarted

                    If totalRowCount >= 65535 Then
                        totalFileSheets = 65535
                        totalRowCount = totalRowCount - 65535
                        If fileSheetIndex > 0 Then
                            WritePageSheet(FileName, fileSheetName, result)
                        End If
                        fileSheetIndex = fileSheetIndex + 1
                    Else
                        totalFileSheets = CInt(totalRowCount)
                        totalRowCount = 0
                        If fileSheetIndex > 0 Then
                            WritePageSheet(FileName, fileSheetName, result)
                            fileSheetIndex = fileSheetIndex + 1
                        End If
                    End If
                    ' Paged sheets use TaskDetailedSheetName plus the page number.
                    fileSheetName = TaskDetailedSheetName & IIf(fileSheetIndex = 0, String.Empty, fileSheetIndex)
                    processStatusUpdater.MarqueeStyle = True
                    Dim i As Long = 0
                    Dim maxRowIndex As Long = totalFileSheets
                    Try
                        processStatusUpdater.CanCancel = True
                        i = 0
                        maxRowIndex = totalFileSheets
                        ' Unlike the error and ignored saves, this check omits processStarted. The
                        ' outer loop already requires it.
                        If maxRowIndex > 0 And dataReader IsNot Nothing Then

                            Do While i < maxRowIndex AndAlso dataReader.Read
                                Dim row1 As DataRow = result.NewRow
                                row1(DataCaptions.Item) = IIf(dataReader.Item(DataCaptions.ItemName) Is DBNull.Value, "", dataReader.Item(DataCaptions.ItemName))
                                row1(DataCaptions.ListName) = IIf(dataReader.Item(DataCaptions.ListItem) Is DBNull.Value, "", dataReader.Item(DataCaptions.ListItem))
                                row1(DataCaptions.ID) = IIf(dataReader.Item(DataCaptions.FullPath) Is DBNull.Value, "", dataReader.Item(DataCaptions.FullPath))
                                row1(DataCaptions.Name) = IIf(dataReader.Item(DataCaptions.Name) Is DBNull.Value, "", dataReader.Item(DataCaptions.Name))
                                row1(DataCaptions.Value) = IIf(dataReader.Item(DataCaptions.Value) Is DBNull.Value, "", dataReader.Item(DataCaptions.Value))
                                row1(DataCaptions.InfoIcon) = IIf(dataReader.Item(DataCaptions.InfoIcon) Is DBNull.Value, "", dataReader.Item(DataCaptions.InfoIcon))
                                row1(DataCaptions.Date) = IIf(dataReader.Item(DataCaptions.Date) Is DBNull.Value, "", dataReader.Item(DataCaptions.Date))

                                result.Rows.Add(row1)
                                i += 1
                                If CInt((i / maxRowIndex) * 100) Mod 5 = 0 Then
                                    processStatusUpdater.OnProcessStatusUpdate(SheetLoadingMessage, (i / maxRowIndex) * 100)
                                End If
                            Loop
                        Else
                            ' A page without a reader gets a single no-activity row.
                            result.Rows.Add("", FrameworkStringResources.NoActivityPerformed)
                        End If
                    Catch ex As Exception
                        ' Setting processStarted to False ends the outer loop after an error.
                        processStarted = False
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ApplicationTitle, FrameworkStringResources.ErrorOccurredWhileDisplaying, DataCaptions.ExportItemsInTaskFileName, ex.Message)
                        MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, ResultWriteErrorCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                Loop


                ' The last page is written under TaskActivityDetailsSheetName, after all passes.
                OpenXmlManager.Write(FileName, TaskActivityDetailsSheetName, result)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskActivityViewer.myAssemblyName, SaveErrorOccured, TaskResults, ex.Message)
                MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, ResultWriteErrorCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If result IsNot Nothing Then
                    result.Dispose()
                    result = Nothing
                End If
                If dataReader IsNot Nothing Then
                    If Not dataReader.IsClosed Then
                        dataReader.Close()
                    End If
                    dataReader = Nothing
                End If
                If activityFileConnection IsNot Nothing Then
                    If activityFileConnection.State <> ConnectionState.Closed Then
                        activityFileConnection.Close()
                    End If
                    activityFileConnection.Dispose()
                    activityFileConnection = Nothing
                End If
            End Try
        End Sub


        ''' <summary>
        ''' Writes a full page of a log to its sheet and starts the next page with the caption row.
        ''' </summary>
        Private Sub WritePageSheet(ByVal FileName As String, ByVal sheetName As String, ByVal table As DataTable)
            ' The caption row is copied out before Clear so it can be added again. ItemArray
            ' returns a new array of the values.
            Dim captions As Object() = table.Rows(0).ItemArray
            OpenXmlManager.Write(FileName, sheetName, table)
            table.Rows.Clear()
            ' The next page starts with only the caption row, so every sheet begins with the
            ' captions.
            table.Rows.Add(captions)
        End Sub

        ''' <summary>
        ''' Runs one statement on its own connection to create a sheet. On failure it logs and shows
        ''' the error, then returns False. The connection is always closed.
        ''' </summary>
        Private Function CreateSheet(ByVal xlsConnectionString As String, ByVal query As String) As Boolean
            Dim xlsConnection As OleDbConnection = Nothing
            Dim xlsCommand As OleDbCommand = Nothing
            Dim wasSuccess As Boolean = True
            Try
                ' Progress resets to 0 with the initializing caption before each sheet is created.
                processStatusUpdater.OnProcessStatusUpdate(StringResources.InitializingWorkSheet, 0)
                xlsConnection = New OleDbConnection(xlsConnectionString)
                xlsConnection.Open()

                xlsCommand = New OleDbCommand
                xlsCommand.Connection = xlsConnection
                If TaskType = TaskTypes.DetailedReport Then
                    xlsCommand.CommandText = query
                    xlsCommand.ExecuteNonQuery()
                Else
                    xlsCommand.CommandText = query
                    xlsCommand.ExecuteNonQuery()
                End If
                wasSuccess = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ProductName, SheetCreateFailedErrorFinalError, query, ex.Message)
                MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, SheetCreateErrorCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                wasSuccess = False
            Finally
                If xlsCommand IsNot Nothing Then
                    xlsCommand.Dispose()
                    xlsCommand = Nothing
                End If
                If xlsConnection IsNot Nothing Then
                    If xlsConnection.State <> ConnectionState.Closed Then
                        xlsConnection.Close()
                    End If
                    xlsConnection.Dispose()
                    xlsConnection = Nothing
                End If
            End Try
            ' The method returns False only after the Catch has logged the failure and shown it.
            Return wasSuccess
        End Function

        Private Sub AddRow(ByVal table As DataTable, ByVal values() As Object)
            Dim row As DataRow = table.NewRow()
            ' ItemArray fills columns from the left. Fewer values leave the remaining columns at
            ' their defaults, and more values than columns throws ArgumentException.
            row.ItemArray = values
            table.Rows.Add(row)
        End Sub

#End Region

        Private Sub GridView_LinkRow_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            ' A double-click opens the link only if the last mouse-up in the grid was the left
            ' button, so a right-click never launches a file.
            If IsLeftButtonUsed Then
                LoadLinkRowFile(DirectCast(sender, DataGridView))
            End If
        End Sub

        Private Sub GridView_LinkRow_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            ' Enter opens the link only when Alt, Ctrl and Shift are all up.
            If e.KeyCode = Keys.Enter And Not e.Alt And Not e.Control And Not e.Shift Then
                LoadLinkRowFile(DirectCast(sender, DataGridView))
                e.Handled = True

            End If
        End Sub

        Private Sub GridView_Icon_ToolTip(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
            Dim contentGridView As DataGridView = DirectCast(sender, DataGridView)
            ' Only cells holding an Icon get a tooltip. Its text is the cell Tag that AddRow set
            ' from the row's message.
            If e.Value IsNot Nothing AndAlso e.Value.GetType Is GetType(Icon) Then
                ' ToolTipText is assigned again each time the cell is formatted, so the tooltip
                ' follows the current Tag.
                contentGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = CStr(contentGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag)
            End If
        End Sub

        Private Sub GridView_LinkRow_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            ' Any button other than the left one clears the flag, so the next double-click does
            ' nothing until a left mouse-up.
            IsLeftButtonUsed = (e.Button = MouseButtons.Left)
        End Sub

        Private Sub LoadLinkRowFile(ByVal contentGridView As DataGridView)
            Dim row As DataGridViewRow = Nothing
            Try
                ' CurrentRow is the row holding the current cell, or Nothing when the grid has
                ' none.
                row = contentGridView.CurrentRow
                If row IsNot Nothing AndAlso row.Tag IsNot Nothing Then
                    ' The path is the value of the cell at the index stored in row.Tag. A missing
                    ' file shows an information box instead of reaching Process.Start.
                    Dim path As String = CStr(row.Cells(CInt(row.Tag)).Value)
                    If File.Exists(path) Then
                        ' Process.Start with a file path opens the file in the program associated
                        ' with its type.
                        Process.Start(path)
                    Else
                        ' The message joins the caption, the missing path and GetFullPath into one
                        ' string.
                        MessageBox.Show(DataCaptions.CouldNotFoundFileInThePath & path & GetFullPath, DataCaptions.File, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(DataCaptions.ApplicationTitle, DataCaptions.ExpectedValueErrorCaption, ex.Message)
            End Try
        End Sub

#Region " Following classes are defined here. "

        ''' <summary>
        ''' Delegates used with Control.Invoke so that grid changes run on the grid's thread.
        ''' </summary>
        Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer
        ''' <summary>
        ''' Matches Rows.Clear.
        ''' </summary>
        Private Delegate Sub ClearGridCallBack()
        ''' <summary>
        ''' Matches Rows.Insert with an index and a row.
        ''' </summary>
        Private Delegate Sub InsertGridViewRowCallBack(ByVal rowIndex As Integer, ByVal row As DataGridViewRow)
        ''' <summary>
        ''' Matches Columns.Add, which returns the new column's index.
        ''' </summary>
        Private Delegate Function AddGridViewColumnCallBack(ByVal column As DataGridViewColumn) As Integer
        Private Delegate Sub GeneralMethodCallBack()
        ''' <summary>
        ''' Used in OnPrepare to run ResizeGridView on the grid's thread.
        ''' </summary>
        Private Delegate Sub GridViewMethodCallBack(ByVal contentGridView As DataGridView)

        ''' <summary>
        ''' The contract every loader follows. OnPrepare runs once. Paged sources then call
        ''' OnBeginPage, AddRow and OnEndPage for each page, and non-paged ones call OnEndPage once
        ''' after all rows. OnEnd comes last. PageRowCount bounds the rows of the current page, and
        ''' TotalRowCount is the count still left to page.
        ''' </summary>
        Private Interface IActivityHandler
            Sub OnPrepare()
            Sub OnBeginPage()
            Sub OnEndPage()
            Sub OnEnd()
            ''' <summary>
            ''' isLinkRow, isError and message matter only to the grid handler. The save handlers
            ''' copy values into their table and ignore the rest.
            ''' </summary>
            Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "")
            ''' <summary>
            ''' Progress caption that the loaders pass to OnProcessStatusUpdate.
            ''' </summary>
            ReadOnly Property ProcessText() As String
            ReadOnly Property PageRowCount() As Long
            Property TotalRowCount() As Long
        End Interface

        ''' <summary>
        ''' A loader that writes into a grid through Invoke. It does not page: TotalRowCount and
        ''' PageRowCount are the same value.
        ''' </summary>
        Private Class GridViewLoadHandler
            Implements IActivityHandler

            Private _viewer As UpdateTaskActivityViewer
            Private _rowCount As Long
            Private _processText As String
            Private _contentGridView As DataGridView = Nothing

            Public Sub New(ByVal viewer As UpdateTaskActivityViewer, ByVal contentGridView As DataGridView, ByVal processText As String)
                _viewer = viewer
                _contentGridView = contentGridView
                _processText = processText
            End Sub

            ''' <summary>
            ''' A link row always underlines column 2, the third value, which is where the results
            ''' loader puts the log path.
            ''' </summary>
            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "") Implements IActivityHandler.AddRow
                If isLinkRow Then
                    _viewer.AddLinkRow(_contentGridView, values, True, 2)
                Else
                    ' message becomes the Tag of the InfoIcon cell, and GridView_Icon_ToolTip
                    ' shows that Tag as the icon's tooltip.
                    _viewer.AddRow(_contentGridView, values, isHeader, CInt(isError), DataGridViewContentAlignment.TopLeft, message)
                End If
            End Sub

            ''' <summary>
            ''' A grid needs no work per page.
            ''' </summary>
            Public Sub OnBeginPage() Implements IActivityHandler.OnBeginPage

            End Sub

            Public Sub OnEnd() Implements IActivityHandler.OnEnd
                ' Releases the paint lock taken in OnPrepare or Initialize, by passing
                ' IntPtr.Zero.
                GridView.LockWindowUpdate(IntPtr.Zero)
            End Sub

            ''' <summary>
            ''' Zeroing the count here is what stops loops of the form "Do While
            ''' loader.TotalRowCount &gt; 0" after one page when a grid is the target.
            ''' </summary>
            Public Sub OnEndPage() Implements IActivityHandler.OnEndPage
                _rowCount = 0
            End Sub

            ''' <summary>
            ''' On the grid's thread, locks painting, clears the rows and resizes the columns before
            ''' any rows arrive. OnEnd releases the lock.
            ''' </summary>
            Public Sub OnPrepare() Implements IActivityHandler.OnPrepare
                GridView.LockWindowUpdate(_contentGridView.Handle)
                _viewer.ClearRows(_contentGridView)
                ' ResizeGridView is passed through Invoke with the grid as argument, so the width
                ' changes run on the grid's thread.
                _contentGridView.Invoke(New GridViewMethodCallBack(AddressOf _viewer.ResizeGridView), New Object() {_contentGridView})
            End Sub

            Public ReadOnly Property ProcessText() As String Implements IActivityHandler.ProcessText
                Get
                    Return _processText
                End Get
            End Property

            ''' <summary>
            ''' TotalRowCount and PageRowCount share one field. The paged loop in
            ''' LoadIgnoredFilesActivityLog therefore treats the whole count as one page. OnEndPage
            ''' then sets the field to 0, which ends that loop after a single pass.
            ''' </summary>
            Public Property TotalRowCount() As Long Implements IActivityHandler.TotalRowCount
                Get
                    Return _rowCount
                End Get
                Set(ByVal value As Long)
                    _rowCount = value
                End Set
            End Property

            Public ReadOnly Property PageRowCount() As Long Implements IActivityHandler.PageRowCount
                Get
                    Return _rowCount
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Save handler for the statistics sheet. Rows collect in a table filled from the sheet,
        ''' and the adapter inserts them in OnEndPage.
        ''' </summary>
        Private Class TaskStatisticsSaveHandler
            Implements IActivityHandler
            Implements IDisposable

            Private _viewer As UpdateTaskActivityViewer
            Private xlsConnectionString As String
            Private xlsConnection As OleDbConnection
            Private taskStatisticsAdapter As OleDbDataAdapter
            Private taskStatisticsSet As DataSet
            Private taskStatisticsTable As DataTable

            Public Sub New(ByVal viewer As UpdateTaskActivityViewer, ByVal xlsConnectionString As String)
                _viewer = viewer
                Me.xlsConnectionString = xlsConnectionString
            End Sub

            ''' <summary>
            ''' Rows passed in before OnPrepare has run are dropped, because the table exists only
            ''' after Fill.
            ''' </summary>
            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "") Implements IActivityHandler.AddRow
                If taskStatisticsTable IsNot Nothing Then
                    ' Values fill the table's columns in order. Statistics rows carry one or two
                    ' values.
                    _viewer.AddRow(taskStatisticsTable, values)
                End If
            End Sub

            Public Sub OnBeginPage() Implements IActivityHandler.OnBeginPage
                ' Turns the marquee off. LoadTaskStatistics never calls OnBeginPage, so only a
                ' paged caller would reach this.
                _viewer.processStatusUpdater.MarqueeStyle = False
            End Sub

            Public Sub OnEnd() Implements IActivityHandler.OnEnd

            End Sub

            Public Sub OnEndPage() Implements IActivityHandler.OnEndPage
                _viewer.processStatusUpdater.OnProcessStatusUpdate(FrameworkResourceManager.iSavingResultFileMessage, 100)
                _viewer.processStatusUpdater.MarqueeStyle = True
                ' Update sends every row added since Fill through the insert command into the
                ' statistics sheet. The sheet must already exist; SaveResult creates it with
                ' TaskStatisticsCreateCommand before using this handler.
                taskStatisticsAdapter.Update(taskStatisticsSet, TaskStatisticsSheetName)
            End Sub

            ''' <summary>
            ''' Opens a connection that stays open until Dispose. Fill on the existing sheet gives
            ''' the table its columns. The two parameters map CountName and CountValue into the
            ''' insert command, in that order.
            ''' </summary>
            Public Sub OnPrepare() Implements IActivityHandler.OnPrepare
                xlsConnection = New OleDbConnection(xlsConnectionString)
                xlsConnection.Open()
                ' The select reads the existing statistics sheet. For a new sheet, Fill only
                ' builds the columns.
                taskStatisticsAdapter = New OleDbDataAdapter(TaskStatisticsSelectStarCommand, xlsConnection)
                taskStatisticsSet = New DataSet
                taskStatisticsAdapter.Fill(taskStatisticsSet, TaskStatisticsSheetName)
                taskStatisticsTable = taskStatisticsSet.Tables(0)
                taskStatisticsAdapter.InsertCommand = New OleDbCommand(TaskStatisticsInsertRowCommand, xlsConnection)
                taskStatisticsAdapter.InsertCommand.Parameters.Add(TaskStatisticsCountNameParameter5, OleDbType.VarChar, 1024, DataCaptions.CountName).IsNullable = True
                taskStatisticsAdapter.InsertCommand.Parameters.Add(TaskStatisticsCountValueParameter6, OleDbType.VarChar, 1024, DataCaptions.CountValue).IsNullable = True
            End Sub

            Public ReadOnly Property ProcessText() As String Implements IActivityHandler.ProcessText
                Get
                    Return FrameworkStringResources.SavingFileResult
                End Get
            End Property

            Private disposedValue As Boolean = False        ' To detect redundant calls

            ' IDisposable
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                ' disposedValue turns repeat calls into no-ops.
                If Not Me.disposedValue Then
                    If disposing Then
                        ' The adapter is disposed before the connection it uses.
                        If taskStatisticsAdapter IsNot Nothing Then
                            taskStatisticsAdapter.Dispose()
                            taskStatisticsAdapter = Nothing
                        End If

                        If xlsConnection IsNot Nothing Then
                            If xlsConnection.State <> ConnectionState.Closed Then
                                xlsConnection.Close()
                            End If
                            xlsConnection.Dispose()
                            xlsConnection = Nothing
                        End If
                        If taskStatisticsTable IsNot Nothing Then
                            taskStatisticsTable.Dispose()
                            taskStatisticsTable = Nothing
                        End If
                        If taskStatisticsSet IsNot Nothing Then
                            taskStatisticsSet.Dispose()
                            taskStatisticsSet = Nothing
                        End If
                    End If

                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region

            ''' <summary>
            ''' The empty getters return 0, so a loop bounded by TotalRowCount or PageRowCount reads
            ''' no rows through this handler. LoadTaskStatistics does not use either property.
            ''' </summary>
            Public Property TotalRowCount() As Long Implements IActivityHandler.TotalRowCount
                Get

                End Get
                Set(ByVal value As Long)

                End Set
            End Property

            Public ReadOnly Property PageRowCount() As Long Implements IActivityHandler.PageRowCount
                Get

                End Get
            End Property
        End Class

        ''' <summary>
        ''' Save handler for task results with three columns. Rows are inserted by the adapter in
        ''' OnEndPage.
        ''' </summary>
        Private Class TaskResultsSaveHandler
            Implements IActivityHandler
            Implements IDisposable

            Private _viewer As UpdateTaskActivityViewer
            Private xlsConnectionString As String
            Private _sheetBaseName As String
            Private xlsConnection As OleDbConnection
            Private taskResultAdapter As OleDbDataAdapter
            Private taskResultSet As DataSet
            Private taskResultTable As DataTable

            Public Sub New(ByVal viewer As UpdateTaskActivityViewer, ByVal xlsConnectionString As String)
                _viewer = viewer
                Me.xlsConnectionString = xlsConnectionString
                ' Sets the sheet base name to TasksResultSheetName.
                _sheetBaseName = TasksResultSheetName
            End Sub

            Public Sub New(ByVal viewer As UpdateTaskActivityViewer, ByVal xlsConnectionString As String, ByVal sheetBaseName As String)
                _viewer = viewer
                Me.xlsConnectionString = xlsConnectionString
                _sheetBaseName = sheetBaseName
            End Sub

            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "") Implements IActivityHandler.AddRow
                If taskResultTable IsNot Nothing Then
                    _viewer.AddRow(taskResultTable, values)
                End If
            End Sub

            Public Sub OnBeginPage() Implements IActivityHandler.OnBeginPage
                _viewer.processStatusUpdater.MarqueeStyle = False
            End Sub

            Public Sub OnEnd() Implements IActivityHandler.OnEnd

            End Sub

            Public Sub OnEndPage() Implements IActivityHandler.OnEndPage
                _viewer.processStatusUpdater.OnProcessStatusUpdate(FrameworkStringResources.SavingTaskResults, 100)
                _viewer.processStatusUpdater.MarqueeStyle = True
                ' Update names the same table that Fill created, so it finds the rows added since
                ' then.
                taskResultAdapter.Update(taskResultSet, TaskActivityDetailsSheetName)
            End Sub

            Public Sub OnPrepare() Implements IActivityHandler.OnPrepare
                xlsConnection = New OleDbConnection(xlsConnectionString)
                xlsConnection.Open()
                ' The sheet name comes from _sheetBaseName, which the two-argument constructor
                ' sets to TasksResultSheetName.
                taskResultAdapter = New OleDbDataAdapter(TaskResultsSelectStarCommand1 & _sheetBaseName & TaskResultsSelectStarCommand2, xlsConnection)
                taskResultSet = New DataSet
                ' The DataSet table is named TaskActivityDetailsSheetName whichever sheet is read,
                ' and Update uses the same name.
                taskResultAdapter.Fill(taskResultSet, TaskActivityDetailsSheetName)
                taskResultTable = taskResultSet.Tables(0)
                ' The insert targets the same _sheetBaseName sheet through the third insert
                ' fragment.
                taskResultAdapter.InsertCommand = New OleDbCommand(TaskResultsInsertRowCommand1 & _sheetBaseName & TaskResultsInsertRowCommand3, xlsConnection)
                ' Three parameters, in insert-command order: CountName, Library and Value.
                taskResultAdapter.InsertCommand.Parameters.Add(TaskStatisticsCountNameParameter5, OleDbType.VarChar, 1024, DataCaptions.CountName).IsNullable = True
                taskResultAdapter.InsertCommand.Parameters.Add(TaskResultsValueParameter, OleDbType.VarChar, 1024, DataCaptions.Library).IsNullable = True
                taskResultAdapter.InsertCommand.Parameters.Add(GridColumnHeaderItem10, OleDbType.VarChar, 1024, DataCaptions.Value).IsNullable = True
            End Sub

            Public ReadOnly Property ProcessText() As String Implements IActivityHandler.ProcessText
                Get
                    Return FrameworkStringResources.SavingTask
                End Get
            End Property

            Private disposedValue As Boolean = False        ' To detect redundant calls

            ' IDisposable
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        If taskResultAdapter IsNot Nothing Then
                            taskResultAdapter.Dispose()
                            taskResultAdapter = Nothing
                        End If

                        If xlsConnection IsNot Nothing Then
                            If xlsConnection.State <> ConnectionState.Closed Then
                                xlsConnection.Close()
                            End If
                            xlsConnection.Dispose()
                            xlsConnection = Nothing
                        End If
                        If taskResultTable IsNot Nothing Then
                            taskResultTable.Dispose()
                            taskResultTable = Nothing
                        End If
                        If taskResultSet IsNot Nothing Then
                            taskResultSet.Dispose()
                            taskResultSet = Nothing
                        End If
                    End If

                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region

            Public Property TotalRowCount() As Long Implements IActivityHandler.TotalRowCount
                Get

                End Get
                Set(ByVal value As Long)

                End Set
            End Property

            Public ReadOnly Property PageRowCount() As Long Implements IActivityHandler.PageRowCount
                Get

                End Get
            End Property

        End Class

        ''' <summary>
        ''' Save handler for the detailed log. Each page goes into a new sheet created in
        ''' OnBeginPage.
        ''' </summary>
        Private Class TaskDetailsSaveHandler
            Implements IActivityHandler
            Implements IDisposable

            Private _viewer As UpdateTaskActivityViewer
            Private xlsConnectionString As String

            Private connection As OleDbConnection
            Private xlsConnection As OleDbConnection
            Private rowCountCommand As OleDbCommand
            Private sheetCreateCommand As OleDbCommand
            ''' <summary>
            ''' rowCount is the number of rows still to page. The caller sets it through
            ''' TotalRowCount before OnPrepare.
            ''' </summary>
            Private rowCount As Long
            Private activityFileResultAdapter As OleDbDataAdapter
            Private activityFileResultSet As DataSet
            Private activityFileResultTable As DataTable
            Private sheetName As String
            ''' <summary>
            ''' sheetNumber counts the pages started. 0 gives the bare sheet name.
            ''' </summary>
            Private sheetNumber As Integer = 0
            ''' <summary>
            ''' Field initializers run before the constructor, while rowCount is still 0, so
            ''' PageRowCount reads 0 until the first OnBeginPage.
            ''' </summary>
            Private maxRowCount As Integer = CInt(rowCount)

            Public Sub New(ByVal viewer As UpdateTaskActivityViewer, ByVal xlsConnectionString As String)
                _viewer = viewer
                Me.xlsConnectionString = xlsConnectionString
            End Sub

            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "") Implements IActivityHandler.AddRow
                ' Rows arriving before the first OnBeginPage are dropped because no table exists
                ' yet. The no-activity row of LoadDetailedActivityLog therefore never reaches a
                ' sheet through this handler.
                If activityFileResultTable IsNot Nothing Then
                    _viewer.AddRow(activityFileResultTable, values)
                End If
            End Sub

            ''' <summary>
            ''' Splits the remaining count into pages of at most 65535 rows, one sheet per page. For
            ''' 140000 rows the pages hold 65535, 65535 and 8930 rows, and TotalRowCount falls to
            ''' 74465, 8930 and 0, which ends the caller's page loop.
            ''' </summary>
            Public Sub OnBeginPage() Implements IActivityHandler.OnBeginPage
                If rowCount >= 65535 Then
                    maxRowCount = 65535
                    rowCount -= 65535
                Else
                    maxRowCount = CInt(rowCount)
                    rowCount = 0
                End If

                _viewer.processStatusUpdater.MarqueeStyle = True
                ' Every page gets a sheet of its own. Number 0 uses the bare name and later pages
                ' append their number, so page 2 gets the base name followed by 2. sheetNumber is
                ' advanced only after the name has been built.
                sheetName = CreateResultSheet(xlsConnectionString, sheetNumber)
                sheetNumber += 1
                ' A new connection is opened for each page and closed in OnEndPage, so the
                ' adapter, data set and table are rebuilt for every sheet.
                xlsConnection = New OleDbConnection(xlsConnectionString)
                xlsConnection.Open()
                activityFileResultAdapter = New OleDbDataAdapter(TaskResultsSelectStarCommand1 & sheetName & TaskResultsSelectStarCommand2, xlsConnection)
                activityFileResultSet = New DataSet
                ' Fill reads the freshly created sheet so the table takes on its columns. Rows
                ' added afterwards are in the Added state, and Update sends them through
                ' InsertCommand.
                activityFileResultAdapter.Fill(activityFileResultSet, UpdateTaskDetailedActivity)
                activityFileResultTable = activityFileResultSet.Tables(0)
                activityFileResultAdapter.InsertCommand = New OleDbCommand(TaskResultsInsertRowCommand1 & sheetName & TaskResultsInsertRowCommand4, xlsConnection)
                ' Parameter order must match the placeholders in the insert command text, because
                ' OLE DB binds parameters by position, not by name. Each SourceColumn names the
                ' table column that feeds the parameter.
                activityFileResultAdapter.InsertCommand.Parameters.Add(NameColumnName, OleDbType.VarChar, 1024, DataCaptions.ItemName)
                ' Each remaining parameter sets SourceColumn on the returned parameter. The first
                ' does the same through the Add overload.
                activityFileResultAdapter.InsertCommand.Parameters.Add(ListCaption, OleDbType.VarChar, 1024).SourceColumn = DataCaptions.ListName
                activityFileResultAdapter.InsertCommand.Parameters.Add(FieldCaption, OleDbType.VarChar, 1024).SourceColumn = DataCaptions.ItemID
                activityFileResultAdapter.InsertCommand.Parameters.Add(GridColumnHeaderItem10, OleDbType.VarChar, 1024).SourceColumn = DataCaptions.Value
                activityFileResultAdapter.InsertCommand.Parameters.Add(ListItemColumnName, OleDbType.VarChar, 1024).SourceColumn = DataCaptions.Name
                ' ErrorMessageColumnName is fed from the Flag column of the table read from the
                ' sheet.
                activityFileResultAdapter.InsertCommand.Parameters.Add(ErrorMessageColumnName, OleDbType.VarChar, 1024).SourceColumn = DataCaptions.Flag
                ' The date parameter is typed OleDbType.Date, so the value in the Date column must
                ' convert to a date.
                activityFileResultAdapter.InsertCommand.Parameters.Add(DateTimeColumnName, OleDbType.Date).SourceColumn = DataCaptions.Date

                _viewer.processStatusUpdater.MarqueeStyle = False
            End Sub

            Public Sub OnEnd() Implements IActivityHandler.OnEnd

            End Sub

            ''' <summary>
            ''' The paged loops call this from a Finally block. It therefore runs even when reading
            ''' a page fails, and it flushes the rows read up to that point.
            ''' </summary>
            Public Sub OnEndPage() Implements IActivityHandler.OnEndPage
                _viewer.processStatusUpdater.OnProcessStatusUpdate(FrameworkResourceManager.iSavingResultFileMessage, 100)
                _viewer.processStatusUpdater.MarqueeStyle = True
                ' Update inserts every row added since Fill on this page. The connection is then
                ' closed so the next OnBeginPage can open the next sheet.
                activityFileResultAdapter.Update(activityFileResultSet, UpdateTaskDetailedActivity)
                If xlsConnection IsNot Nothing Then
                    If xlsConnection.State <> ConnectionState.Closed Then
                        xlsConnection.Close()
                    End If
                    xlsConnection.Dispose()
                    xlsConnection = Nothing
                End If
            End Sub

            ''' <summary>
            ''' Nothing to prepare; every page sets itself up in OnBeginPage.
            ''' </summary>
            Public Sub OnPrepare() Implements IActivityHandler.OnPrepare

            End Sub

            Public ReadOnly Property ProcessText() As String Implements IActivityHandler.ProcessText
                Get

                End Get
            End Property

            Private disposedValue As Boolean = False        ' To detect redundant calls

            ' IDisposable
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        If xlsConnection IsNot Nothing Then
                            If xlsConnection.State <> ConnectionState.Closed Then
                                xlsConnection.Close()
                            End If
                            xlsConnection.Dispose()
                            xlsConnection = Nothing
                        End If
                        If activityFileResultAdapter IsNot Nothing Then
                            activityFileResultAdapter.Dispose()
                            activityFileResultAdapter = Nothing
                        End If
                        If activityFileResultTable IsNot Nothing Then
                            activityFileResultTable.Dispose()
                            activityFileResultTable = Nothing
                        End If
                        If activityFileResultSet IsNot Nothing Then
                            activityFileResultSet.Dispose()
                            activityFileResultSet = Nothing
                        End If

                    End If

                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region

            ''' <summary>
            ''' Builds the sheet name from TaskDetailedSheetName and the page number, then creates
            ''' the sheet. Returns an empty name when CreateSheet reports failure.
            ''' </summary>
            Private Function CreateResultSheet(ByVal xlsConnectionString As String, ByVal sheetNumber As Integer) As String
                Dim sheetName As String = Nothing
                Try
                    sheetName = TaskDetailedSheetName & IIf(sheetNumber = 0, String.Empty, sheetNumber)
                    Dim query As String
                    ' The create statement is the first fragment, then the sheet name, then the
                    ' second fragment.
                    query = UpdateActivityDetailsActivitySheet1 & sheetName & UpdateActivityDetailsActivitySheet2
                    If _viewer.CreateSheet(xlsConnectionString, query) = False Then
                        sheetName = String.Empty

                    End If
                Catch ex As Exception
                    ' An exception here leaves sheetName as it was when the exception occurred,
                    ' possibly Nothing.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ProductName, SheetCreateErrorOccured, ex.Message)
                End Try
                Return sheetName
            End Function

            Public Property TotalRowCount() As Long Implements IActivityHandler.TotalRowCount
                Get
                    Return rowCount
                End Get
                Set(ByVal value As Long)
                    rowCount = value
                End Set
            End Property

            Public ReadOnly Property PageRowCount() As Long Implements IActivityHandler.PageRowCount
                Get
                    Return maxRowCount
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Save handler for the error and ignored logs, writing one sheet per page.
        ''' </summary>
        Private Class TaskErrorSaveHandler
            Implements IActivityHandler
            Implements IDisposable

            Private _viewer As UpdateTaskActivityViewer
            Private _xlsConnectionString As String
            ''' <summary>
            ''' Default base name for the error log sheets. The three-argument constructor replaces
            ''' it.
            ''' </summary>
            Private _sheetBaseName As String = TabCaptions.UpdateTaskErrorActivityDetails
            Private connection As OleDbConnection
            Private xlsConnection As OleDbConnection
            Private rowCountCommand As OleDbCommand
            Private sheetCreateCommand As OleDbCommand
            Private rowCount As Long
            Private connectionStringBuilder As System.Text.StringBuilder
            Private activityErrorsAdapter As OleDbDataAdapter
            Private activityErrorsSet As DataSet
            Private activityErrorsTable As DataTable
            Private sheetName As String
            Private sheetNumber As Integer = 0
            ''' <summary>
            ''' Initialized from rowCount before any value has been set, so it starts at 0.
            ''' </summary>
            Private maxRowCount As Integer = CInt(rowCount)

            Public Sub New(ByVal viewer As UpdateTaskActivityViewer, ByVal xlsConnectionString As String)
                _viewer = viewer
                _xlsConnectionString = xlsConnectionString
            End Sub

            ''' <summary>
            ''' Used with IgnoredSheetName so the ignored log is saved to sheets of its own while
            ''' sharing the error sheet layout.
            ''' </summary>
            Public Sub New(ByVal viewer As UpdateTaskActivityViewer, ByVal xlsConnectionString As String, ByVal sheetBaseName As String)
                _viewer = viewer
                _xlsConnectionString = xlsConnectionString
                _sheetBaseName = sheetBaseName
            End Sub

            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "") Implements IActivityHandler.AddRow
                If activityErrorsTable IsNot Nothing Then
                    _viewer.AddRow(activityErrorsTable, values)
                End If
            End Sub

            ''' <summary>
            ''' Uses the same 65535-row page split as TaskDetailsSaveHandler.OnBeginPage. The sheet
            ''' name comes from _sheetBaseName, so the ignored-items save writes its sheets under
            ''' IgnoredSheetName.
            ''' </summary>
            Public Sub OnBeginPage() Implements IActivityHandler.OnBeginPage
                If rowCount >= 65535 Then
                    maxRowCount = 65535
                    rowCount -= 65535
                Else
                    maxRowCount = CInt(rowCount)
                    rowCount = 0
                End If
                _viewer.processStatusUpdater.MarqueeStyle = True
                ' CreateErrorSheet uses the third create fragment, where the detailed handler uses
                ' the second.
                sheetName = CreateErrorSheet(_xlsConnectionString, sheetNumber)
                sheetNumber += 1
                xlsConnection = New OleDbConnection(_xlsConnectionString)
                xlsConnection.Open()
                activityErrorsAdapter = New OleDbDataAdapter(TaskResultsSelectStarCommand1 & sheetName & TaskResultsSelectStarCommand2, xlsConnection)
                activityErrorsSet = New DataSet
                ' The DataSet table is named TaskActivityErrorsSheetName for every page and sheet
                ' base.
                activityErrorsAdapter.Fill(activityErrorsSet, TaskActivityErrorsSheetName)
                activityErrorsTable = activityErrorsSet.Tables(0)
                ' The insert uses the fifth insert fragment and the same seven parameters as the
                ' detailed handler.
                activityErrorsAdapter.InsertCommand = New OleDbCommand(TaskResultsInsertRowCommand1 & sheetName & TaskResultsInsertRowCommand5, xlsConnection)
                activityErrorsAdapter.InsertCommand.Parameters.Add(NameColumnName, OleDbType.VarChar, 1024, DataCaptions.ItemName)
                activityErrorsAdapter.InsertCommand.Parameters.Add(ListCaption, OleDbType.VarChar, 1024).SourceColumn = DataCaptions.ListName
                activityErrorsAdapter.InsertCommand.Parameters.Add(FieldCaption, OleDbType.VarChar, 1024).SourceColumn = DataCaptions.ItemID
                activityErrorsAdapter.InsertCommand.Parameters.Add(GridColumnHeaderItem10, OleDbType.VarChar, 1024).SourceColumn = DataCaptions.Value
                activityErrorsAdapter.InsertCommand.Parameters.Add(ListItemColumnName, OleDbType.VarChar, 1024).SourceColumn = DataCaptions.Name
                activityErrorsAdapter.InsertCommand.Parameters.Add(ErrorMessageColumnName, OleDbType.VarChar, 1024).SourceColumn = DataCaptions.Flag
                activityErrorsAdapter.InsertCommand.Parameters.Add(DateTimeColumnName, OleDbType.Date).SourceColumn = DataCaptions.Date
                _viewer.processStatusUpdater.MarqueeStyle = False
            End Sub

            Public Sub OnEnd() Implements IActivityHandler.OnEnd

            End Sub

            Public Sub OnEndPage() Implements IActivityHandler.OnEndPage
                _viewer.processStatusUpdater.OnProcessStatusUpdate(FrameworkResourceManager.iSavingResultFileMessage, 100)
                _viewer.processStatusUpdater.MarqueeStyle = True
                activityErrorsAdapter.Update(activityErrorsSet, TaskActivityErrorsSheetName)
                If xlsConnection IsNot Nothing Then
                    If xlsConnection.State <> ConnectionState.Closed Then
                        xlsConnection.Close()
                    End If
                    xlsConnection.Dispose()
                    xlsConnection = Nothing
                End If
            End Sub

            Public Sub OnPrepare() Implements IActivityHandler.OnPrepare

            End Sub

            Public ReadOnly Property PageRowCount() As Long Implements IActivityHandler.PageRowCount
                Get
                    Return maxRowCount
                End Get
            End Property

            Public ReadOnly Property ProcessText() As String Implements IActivityHandler.ProcessText
                Get
                    ' ProcessText is the Errors caption for both the error and the ignored saves.
                    Return Errors
                End Get
            End Property

            Public Property TotalRowCount() As Long Implements IActivityHandler.TotalRowCount
                Get
                    Return rowCount
                End Get
                Set(ByVal value As Long)
                    rowCount = value
                End Set
            End Property

            Private disposedValue As Boolean = False

            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        If activityErrorsAdapter IsNot Nothing Then
                            activityErrorsAdapter.Dispose()
                            activityErrorsAdapter = Nothing
                        End If
                        If activityErrorsTable IsNot Nothing Then
                            activityErrorsTable.Dispose()
                            activityErrorsTable = Nothing
                        End If
                        If activityErrorsSet IsNot Nothing Then
                            activityErrorsSet.Dispose()
                            activityErrorsSet = Nothing
                        End If
                        If xlsConnection IsNot Nothing Then
                            If xlsConnection.State <> ConnectionState.Closed Then
                                xlsConnection.Close()
                            End If
                            xlsConnection.Dispose()
                            xlsConnection = Nothing
                        End If
                    End If

                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region
            ''' <summary>
            ''' Returns an empty name when CreateSheet reports failure. By then CreateSheet has
            ''' already logged the error and shown it to the user.
            ''' </summary>
            Private Function CreateErrorSheet(ByVal xlsConnectionString As String, ByVal sheetNumber As Integer) As String
                Dim sheetName As String = Nothing
                Try
                    ' Concatenation turns the number into text, so page 2 gets the base name
                    ' followed by 2, and page 0 the bare name.
                    sheetName = _sheetBaseName & IIf(sheetNumber = 0, String.Empty, sheetNumber)
                    Dim query As String
                    ' The create statement is the first fragment, then the sheet name, then the
                    ' third fragment.
                    query = UpdateActivityDetailsActivitySheet1 & sheetName & UpdateActivityDetailsActivitySheet3
                    If _viewer.CreateSheet(xlsConnectionString, query) = False Then
                        sheetName = String.Empty

                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(TextResources.ProductName, SheetCreateErrorOccured, ex.Message)
                End Try
                Return sheetName
            End Function

        End Class

#End Region

    End Class
End Namespace
