#Region "Imports"

'System Libraries
Imports System.IO
Imports System.Text
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Windows.Forms

'Pelvera Libraries
Imports Pelvera.Windows.Application
Imports Pelvera.XPlica.Controls
Imports Pelvera.XPlica.Exporting
Imports Pelvera.XPlica.Exporting.ProcessManagement
Imports Pelvera.XPlica.Exporting.Schema
#End Region

Namespace Pelvera.XPlica.UIManagement
    ''' <summary>
    ''' Viewer for one task's validation activity. The constructor builds five pages and wires their
    ''' toolbars. Initialize rebuilds a page's grid columns, and Load fills the page by handing a
    ''' GridViewLoadHandler to one of the Load methods. Those methods write only through
    ''' IActivityHandler, so Serialize reuses them with the save handlers to write the same content
    ''' into workbook sheets. The data comes from files under ActivityLogPath: XML data sets for
    ''' statistics, results and settings, and OLE DB log tables for the detailed, error, ignored and
    ''' overwritten rows.
    ''' </summary>
    Public Class TaskValidationActivityViewer
        Inherits Pelvera.XPlica.UIManagement.TaskActivityViewerBase

        ''' <summary>
        ''' First of the five registered pages. Initialize gives its grid two columns, Name and
        ''' Value, and LoadTaskStatistics fills it. Rows with a single value, such as section
        ''' headers, fill only the Name cell.
        ''' </summary>
        Private _taskStatisticsView As IAdvancedActivityPageView
        ''' <summary>
        ''' Read by the TaskMigrationSettingsViewName cases of Initialize and Load. Those cases give
        ''' its grid Name, Source and Destination columns, and LoadMigrationSettings fills them with
        ''' three-value rows.
        ''' </summary>
        Private _migrationSettingsActivityView As IAdvancedActivityPageView
        ''' <summary>
        ''' Summary page. Its grid has four columns and is filled by LoadTaskResults. It is the only
        ''' page given a footer text, and the only one whose grid gets the link-row handlers.
        ''' </summary>
        Private _summaryActivityView As IAdvancedActivityPageView
        ''' <summary>
        ''' Filterable page that shows every category of the detailed log. Its toolbar controls are
        ''' copied into the fields below through IFilterableActivityPageView, so the handlers can
        ''' read their states without casting again.
        ''' </summary>
        Private _detailedActivityView As IAdvancedActivityPageView
        ''' <summary>
        ''' Filterable page for the error log. It uses the same twelve-column layout as the detailed
        ''' page minus the compression column. Only its error and warning toggles stay visible after
        ''' Initialize.
        ''' </summary>
        Private _errorActivityView As IAdvancedActivityPageView
        ''' <summary>
        ''' Read by LoadTaskSettings, which treats its ContentView as a WebBrowser.
        ''' TaskDetailsBrowser_Navigating also reads it, taking a dialog owner window late-bound
        ''' from its View.
        ''' </summary>
        Private _settingsActivityView As IAdvancedActivityPageView
        ''' <summary>
        ''' Browser page, not a grid. Load fills it from an embedded resource chosen by task type,
        ''' and Initialize has no case for it.
        ''' </summary>
        Private _resolutionActivityView As IAdvancedActivityPageView
        ''' <summary>
        ''' Group-by combo of the detailed page. Index 0 shows the GroupBy column and sorts by
        ''' Source. Any other index shows TargetType and sorts by it.
        ''' </summary>
        Private _detailedActivityFilterToolStripCombo As ToolStripComboBox
        Private _ignoredActivityFilterToopStripCombo As ToolStripComboBox
        Private _overwrittenActivityFilterToolStripCombo As ToolStripComboBox
        ''' <summary>
        ''' Group-by combo of the error page. Its SelectedIndexChanged runs
        ''' ErrorFilter_SelectionCommitChanged, which applies the same index rule as the detailed
        ''' group-by combo.
        ''' </summary>
        Private _errorActivityFilterToolStripCombo As ToolStripComboBox
        ''' <summary>
        ''' Label beside the error group-by combo. Initialize makes it visible together with the
        ''' combo.
        ''' </summary>
        Private _errorActivityGroupByLabel As ToolStripLabel
        ''' <summary>
        ''' Label beside the detailed group-by combo. Initialize makes it visible together with the
        ''' combo.
        ''' </summary>
        Private _detailedActivityGroupByLabel As ToolStripLabel
        Private _detailedActivityViewByLabel As ToolStripLabel
        Private _errorActivityViewByLabel As ToolStripLabel
        ''' <summary>
        ''' View combo of the detailed page. Index 0 hides the source type, library, destination
        ''' type and path columns. Initialize leaves it at index 1, which shows them.
        ''' </summary>
        Private _detailedActivityViewFilterToolStripCombo As ToolStripComboBox
        ''' <summary>
        ''' View combo of the error page. It follows the same hide-or-show rule for the four detail
        ''' columns and is also left at index 1 by Initialize.
        ''' </summary>
        Private _errorActivityViewFilterToolStripCombo As ToolStripComboBox
        ''' <summary>
        ''' Each load rewrites the captions of the four detailed toggles as a count followed by a
        ''' suffix, for example 12 and the error suffix. Changing any of the four reloads the
        ''' detailed page.
        ''' </summary>
        Private _detailedErrorActivityFilterToolStripButton As ToolStripButton
        Private _detailedWarningActivityFilterToolStripButton As ToolStripButton
        Private _detailedIgnoredActivityFilterToolStripButton As ToolStripButton
        Private _detailedSuccessActivityFilterToolStripButton As ToolStripButton
        ''' <summary>
        ''' Simple and advanced buttons share ResultView_CheckedChanged. Only the advanced button's
        ''' Checked state decides whether the four detail columns show.
        ''' </summary>
        Private _detailedSimpleViewActivityFilterToolStripButton As ToolStripButton
        Private _detailedAdvancedViewActivityFilterToolStripButton As ToolStripButton
        ''' <summary>
        ''' Only this tips button is wired to ShowResolutionTip_CheckedChanged. Initialize hides it,
        ''' but its Checked state still drives the detailed tips browser.
        ''' </summary>
        Private _detailedResolutionTipActivityFilterToolStripButton As ToolStripButton
        ''' <summary>
        ''' Error-page toggles. Their captions are rewritten with counts by each error load, and any
        ''' CheckedChanged reloads the error page from the log.
        ''' </summary>
        Private _erroredActivityFilterToolStripButton As ToolStripButton
        Private _erroredWarningActivityToolStripButton As ToolStripButton
        Private _erroredIgnoredActivityToolStripButton As ToolStripButton
        Private _erroredSuccessActivityFilterToolStripButton As ToolStripButton
        Private _erroredSimpleViewActivityFilterToolStripButton As ToolStripButton
        Private _erroredAdvancedViewActivityFilterToolStripButton As ToolStripButton
        ''' <summary>
        ''' Tips button of the error page. Initialize hides it along with the error page's tips
        ''' browser.
        ''' </summary>
        Private _erroredResolutionTipActivityFilterToolStripButton As ToolStripButton
        Private _ignoredStatusFilterToolStrip As ToolStrip
        ''' <summary>
        ''' Tips browser of the error page. Initialize hides it.
        ''' </summary>
        Private _errorActivityResolutionTipBrowser As WebBrowser
        Private _ignoredActivityResolutionTipBrowser As WebBrowser
        ''' <summary>
        ''' Shown while the detailed tips button is checked. Initialize clears its document text
        ''' each time the detailed grid is rebuilt.
        ''' </summary>
        Private _detailedActivityResolutionTipBrowser As WebBrowser
        Private _detailedActivityResolutionTipCheckBox As CheckBox
        Private _errorActivityResolutionTipCheckBox As CheckBox
        Private _ignoredActivityResolutionTipCheckBox As ToolStripButton
        ''' <summary>
        ''' Cached ContentView of the summary page. The DoubleClick, KeyDown and MouseUp link
        ''' handlers are attached to it.
        ''' </summary>
        Private _summaryActivityGridView As DataGridView
        Private _detailedActivityGridViewForX301 As DataGridView
        Private _errorActivitylogGridViewForX301 As DataGridView

        ''' <summary>
        ''' Shared, so every viewer instance sees the task type of the most recently constructed
        ''' viewer.
        ''' </summary>
        Private Shared pTaskType As String = String.Empty

#Region "Constructor"
        ''' <summary>
        ''' Creates the five pages registered in _taskActivityPages, statistics first and resolution
        ''' tips last. It also wires the toolbar controls that the filterable views expose.
        ''' </summary>
        Public Sub New(ByVal taskName As String, ByVal taskType As String)
            ' Stored on the base. The loaders read them back through Me.TaskName and Me.TaskType,
            ' for example to choose the tips resource and the workbook sheets by task type.
            MyBase.TaskName = taskName
            MyBase.TaskType = taskType
            pTaskType = taskType

            'Initialize task activity pages
            Me._taskActivityPages = New List(Of IActivityPageView)
            ' Each page is created from its name constant. Initialize and Load pick the page by
            ' the same constant, so a page whose name has no case there gets only the base
            ' behaviour.
            Me._taskStatisticsView = New AdvancedActivityPageView(ComponentBaseName.TaskStatisticsViewName)
            Me._taskStatisticsView.Description = ComponentBaseName.TaskStatisticsViewDescription
            Me._taskStatisticsView.BannerText = ComponentBaseName.TaskStatisticsViewBanner
            ' The summary page also gets a footer text, which none of the other pages set.
            Me._summaryActivityView = New AdvancedActivityPageView(ComponentBaseName.TaskResultViewName)
            Me._summaryActivityView.Description = ComponentBaseName.TaskResultViewDescription
            Me._summaryActivityView.BannerText = ComponentBaseName.TaskResultViewBanner
            Me._summaryActivityView.FooterText = ComponentBaseName.TaskResultViewFooter
            'Summary Activity Grid Events & Filters
            Me._summaryActivityGridView = Me._summaryActivityView.ContentView
            ' The summary grid opens the file behind a link row on double-click or Enter.
            ' DoubleClick carries no button, so MouseUp records which button was used.
            AddHandler Me._summaryActivityGridView.DoubleClick, AddressOf Me.GridView_LinkRow_DoubleClick
            AddHandler Me._summaryActivityGridView.KeyDown, AddressOf Me.GridView_LinkRow_KeyDown
            AddHandler Me._summaryActivityGridView.MouseUp, AddressOf Me.GridView_LinkRow_MouseUp

            ' The detailed and error pages are FilterableActivityPageView instances. Every cast to
            ' IFilterableActivityPageView below depends on that type to expose the toolbar
            ' controls.
            Me._detailedActivityView = New FilterableActivityPageView(ComponentBaseName.TaskDetailViewName)
            Me._detailedActivityView.Description = ComponentBaseName.TaskDetailViewDescription
            Me._detailedActivityView.BannerText = ComponentBaseName.TaskDetailViewBanner

            ' Kept in a field so Initialize, LoadDetailedActivityLog and the tips handler can
            ' show, hide or clear it.
            Me._detailedActivityResolutionTipBrowser = DirectCast(Me._detailedActivityView, IFilterableActivityPageView).ResolutionTipBrowserControl
            Me._detailedResolutionTipActivityFilterToolStripButton = DirectCast(Me._detailedActivityView, IFilterableActivityPageView).ShowResolutionTipControl
            ' Toggling the button changes only the browser's visibility. No reload happens.
            AddHandler Me._detailedResolutionTipActivityFilterToolStripButton.CheckedChanged, AddressOf Me.ShowResolutionTip_CheckedChanged

            ' The view combo is fetched here and again after the simple and advanced buttons, with
            ' the same property.
            Me._detailedActivityViewFilterToolStripCombo = DirectCast(Me._detailedActivityView, IFilterableActivityPageView).ViewFilterControl
            ' The group-by combo of the detailed page; see the comment on its handler below.
            Me._detailedActivityFilterToolStripCombo = DirectCast(Me._detailedActivityView, IFilterableActivityPageView).FilterControl
            ' Handlers are attached before the initial SelectedIndex is set, so setting the index
            ' runs them. Their column-count guard makes them do nothing while the grid has no
            ' columns.
            AddHandler Me._detailedActivityFilterToolStripCombo.SelectedIndexChanged, AddressOf Me.DetailedFilter_SelectedIndexChanged
            Me._detailedActivityFilterToolStripCombo.SelectedIndex = 0

            ' Both view buttons are read only through the advanced button's Checked state in the
            ' shared handler.
            Me._detailedSimpleViewActivityFilterToolStripButton = DirectCast(Me._detailedActivityView, IFilterableActivityPageView).SimpleViewControl
            Me._detailedAdvancedViewActivityFilterToolStripButton = DirectCast(Me._detailedActivityView, IFilterableActivityPageView).AdvancedViewControl
            AddHandler Me._detailedSimpleViewActivityFilterToolStripButton.CheckedChanged, AddressOf Me.ResultView_CheckedChanged
            AddHandler Me._detailedAdvancedViewActivityFilterToolStripButton.CheckedChanged, AddressOf Me.ResultView_CheckedChanged

            ' Kept so the label can be referenced later. The constructor does not change its
            ' visibility.
            Me._detailedActivityViewByLabel = DirectCast(Me._detailedActivityView, IFilterableActivityPageView).ViewByControl
            Me._detailedActivityViewFilterToolStripCombo = DirectCast(Me._detailedActivityView, IFilterableActivityPageView).ViewFilterControl

            AddHandler Me._detailedActivityViewFilterToolStripCombo.SelectedIndexChanged, AddressOf Me.ViewFilter_SelectedIndexChanged
            ' Setting the index runs ViewFilter_SelectedIndexChanged at once. The detailed grid
            ' has no columns yet, so the handler's column-count check makes it skip.
            Me._detailedActivityViewFilterToolStripCombo.SelectedIndex = 0

            ' Error page. Its controls are wired the same way as the detailed page's, but with the
            ' error-specific handlers.
            Me._errorActivityView = New FilterableActivityPageView(ComponentBaseName.TaskErrorViewName)
            Me._errorActivityView.Description = ComponentBaseName.TaskErrorViewDescription
            Me._errorActivityView.BannerText = ComponentBaseName.TaskErrorViewBanner
            ' The error page's tips browser and button are taken here so Initialize can hide them.
            Me._errorActivityResolutionTipBrowser = DirectCast(Me._errorActivityView, IFilterableActivityPageView).ResolutionTipBrowserControl
            Me._erroredResolutionTipActivityFilterToolStripButton = DirectCast(Me._errorActivityView, IFilterableActivityPageView).ShowResolutionTipControl

            ' Initialize makes this label visible together with the group-by combo.
            Me._errorActivityGroupByLabel = DirectCast(Me._errorActivityView, IFilterableActivityPageView).GroupByControl
            Me._errorActivityFilterToolStripCombo = DirectCast(Me._errorActivityView, IFilterableActivityPageView).FilterControl

            ' The group-by combo's SelectedIndexChanged runs ErrorFilter_SelectionCommitChanged.
            ' That handler also sorts, so it needs the columns Initialize adds later.
            AddHandler Me._errorActivityFilterToolStripCombo.SelectedIndexChanged, AddressOf Me.ErrorFilter_SelectionCommitChanged
            ' This runs the handler once with no columns, so it does nothing. The column check
            ' inside it keeps the constructor from touching a grid that has not been built.
            Me._errorActivityFilterToolStripCombo.SelectedIndex = 0
            Me._erroredActivityFilterToolStripButton = DirectCast(Me._errorActivityView, IFilterableActivityPageView).ErrorControl
            ' Each of the four error-page toggles reloads the whole error page from the log, using
            ' the current error and warning states.
            AddHandler Me._erroredActivityFilterToolStripButton.CheckedChanged, AddressOf Me.ViewErroredFilter_CheckedChanged

            Me._erroredWarningActivityToolStripButton = DirectCast(Me._errorActivityView, IFilterableActivityPageView).WarningControl
            AddHandler Me._erroredWarningActivityToolStripButton.CheckedChanged, AddressOf Me.ViewErroredFilter_CheckedChanged

            ' The success and ignored toggles run the same reload. Initialize hides them, and the
            ' handler reads only the warning and error states.
            Me._erroredSuccessActivityFilterToolStripButton = DirectCast(Me._errorActivityView, IFilterableActivityPageView).SuccessControl
            AddHandler Me._erroredSuccessActivityFilterToolStripButton.CheckedChanged, AddressOf Me.ViewErroredFilter_CheckedChanged

            Me._erroredIgnoredActivityToolStripButton = DirectCast(Me._errorActivityView, IFilterableActivityPageView).IgnoredControl
            AddHandler Me._erroredIgnoredActivityToolStripButton.CheckedChanged, AddressOf Me.ViewErroredFilter_CheckedChanged

            Me._errorActivityViewFilterToolStripCombo = DirectCast(Me._errorActivityView, IFilterableActivityPageView).ViewFilterControl
            ' ErrorViewFilter_SelectedIndexChanged toggles the four detail columns of the error
            ' grid. Setting index 0 now does nothing because the grid has no columns; Initialize
            ' later moves it to 1.
            AddHandler Me._errorActivityViewFilterToolStripCombo.SelectedIndexChanged, AddressOf Me.ErrorViewFilter_SelectedIndexChanged
            Me._errorActivityViewFilterToolStripCombo.SelectedIndex = 0

            'DetailedActivitylog
            Me._detailedErrorActivityFilterToolStripButton = DirectCast(Me._detailedActivityView, IFilterableActivityPageView).ErrorControl
            ' Each of the four detail toggles reloads the whole detailed page from the log, using
            ' the current toggle states.
            AddHandler Me._detailedErrorActivityFilterToolStripButton.CheckedChanged, AddressOf Me.ViewDetailedFilter_CheckedChanged

            ' Each of these toggles calls ViewDetailedFilter_CheckedChanged. That handler reloads
            ' the whole page, so turning several on one after another runs one full query per
            ' change.
            Me._detailedWarningActivityFilterToolStripButton = DirectCast(Me._detailedActivityView, IFilterableActivityPageView).WarningControl
            AddHandler Me._detailedWarningActivityFilterToolStripButton.CheckedChanged, AddressOf Me.ViewDetailedFilter_CheckedChanged

            Me._detailedIgnoredActivityFilterToolStripButton = DirectCast(Me._detailedActivityView, IFilterableActivityPageView).IgnoredControl
            AddHandler Me._detailedIgnoredActivityFilterToolStripButton.CheckedChanged, AddressOf Me.ViewDetailedFilter_CheckedChanged

            Me._detailedSuccessActivityFilterToolStripButton = DirectCast(Me._detailedActivityView, IFilterableActivityPageView).SuccessControl
            AddHandler Me._detailedSuccessActivityFilterToolStripButton.CheckedChanged, AddressOf Me.ViewDetailedFilter_CheckedChanged

            ' Initialize makes this label visible with its combo.
            Me._detailedActivityGroupByLabel = DirectCast(Me._detailedActivityView, IFilterableActivityPageView).GroupByControl


            ' Resolution tips are a browser page, not a grid, so Initialize has no case for it,
            ' and Load fills it from an embedded resource.
            Me._resolutionActivityView = New ActivityPageBrowserView(ComponentBaseName.TaskResolutionTipsViewName)
            ' The tips page has a banner but an empty description.
            Me._resolutionActivityView.Description = ""
            Me._resolutionActivityView.BannerText = ComponentBaseName.TaskResolutionTipsViewBanner

            'Add Task Statistics activity page
            Me._taskActivityPages.Add(Me._taskStatisticsView)
            'Add summary activity page
            Me._taskActivityPages.Add(Me._summaryActivityView)
            'Add error activity page 
            Me._taskActivityPages.Add(Me._errorActivityView)
            'Add detailed activity page
            Me._taskActivityPages.Add(Me._detailedActivityView)
            'Add resolution tips activity page
            Me._taskActivityPages.Add(Me._resolutionActivityView)

            ' Both flags are set on the base. Serialize below is the override that does the
            ' export, writing one workbook per call.
            MyBase.CanSerialize = True
            MyBase.CanOpenLogFolder = True
        End Sub

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Rebuilds the columns of the named page. The loaders, filters and save handlers look
        ''' columns up by these names, and the positional values in the loaders follow this column
        ''' order.
        ''' </summary>
        Public Overrides Sub Initialize(ByVal pageViewName As String)
            ' Holds the grid of whichever page is named. Each case ends by releasing the redraw
            ' lock it took.
            Dim viewGrid As DataGridView
            ' The base runs first; each case then rebuilds the grid from scratch, so calling
            ' Initialize again drops all rows and columns.
            MyBase.Initialize(pageViewName)
            ' Names without a case here, such as the resolution tips page, get only the base
            ' initialization.
            Select Case pageViewName
                Case ComponentBaseName.TaskStatisticsViewName
                    ' Statistics grid: two columns, filled by LoadTaskStatistics with description
                    ' and value pairs.
                    viewGrid = Me._taskStatisticsView.ContentView

                    'Prepare the grid columns
                    GridView.LockWindowUpdate(viewGrid.Handle)
                    ' Rows are cleared before columns so no row is left referring to removed
                    ' columns.
                    viewGrid.Rows.Clear()
                    viewGrid.Columns.Clear()
                    ' Columns.Add with two strings uses the first as the column name and the
                    ' second as the header text, so both equal the name constant here.
                    viewGrid.Columns.Add(ComponentBaseName.NameColumnName, ComponentBaseName.NameColumnName)
                    viewGrid.Columns.Add(ComponentBaseName.ValueColumnName, ComponentBaseName.ValueColumnName)
                    ' Not sortable, so a header click cannot reorder the section rows. The
                    ' statistics page relies on row order to keep each header above its values.
                    viewGrid.Columns(ComponentBaseName.NameColumnName).SortMode = DataGridViewColumnSortMode.NotSortable
                    viewGrid.Columns(ComponentBaseName.ValueColumnName).SortMode = DataGridViewColumnSortMode.NotSortable

                    ' Switching to Fill and straight back to None lays the columns out across the
                    ' grid once. It then turns automatic sizing off, so the widths stay as set.
                    viewGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    viewGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    ' Fill then None spreads the columns once; the shared resizer then runs on the
                    ' final widths.
                    GridView.ResizeGridView(viewGrid)
                    ' The window colour replaces the grid's default background, so the area below
                    ' the last row matches the rows.
                    viewGrid.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
                    ' Passing a zero handle releases the redraw lock taken at the start of this
                    ' case.
                    GridView.LockWindowUpdate(System.IntPtr.Zero)
                Case ComponentBaseName.TaskMigrationSettingsViewName
                    ' Migration settings grid: Name, Source and Destination, matching the three
                    ' values per row that LoadMigrationSettings writes.
                    viewGrid = Me._migrationSettingsActivityView.ContentView

                    'Prepare the grid columns
                    GridView.LockWindowUpdate(viewGrid.Handle)
                    viewGrid.Rows.Clear()
                    viewGrid.Columns.Clear()
                    viewGrid.Columns.Add(ComponentBaseName.NameColumnName, ComponentBaseName.NameColumnName)
                    viewGrid.Columns.Add(ComponentBaseName.SourceColumnName, ComponentBaseName.SourceColumnName)
                    viewGrid.Columns.Add(ComponentBaseName.DestinationColumnName, ComponentBaseName.DestinationColumnName)
                    viewGrid.Columns(ComponentBaseName.NameColumnName).SortMode = DataGridViewColumnSortMode.NotSortable
                    viewGrid.Columns(ComponentBaseName.SourceColumnName).SortMode = DataGridViewColumnSortMode.NotSortable
                    viewGrid.Columns(ComponentBaseName.DestinationColumnName).SortMode = DataGridViewColumnSortMode.NotSortable

                    ' Same Fill-then-None sizing as the statistics case.
                    viewGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    viewGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    GridView.ResizeGridView(viewGrid)
                    viewGrid.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
                    GridView.LockWindowUpdate(System.IntPtr.Zero)

                Case ComponentBaseName.TaskResultViewName
                    ' Summary grid: four columns, matching the widest rows of LoadTaskResults.
                    ' Shorter rows leave their trailing cells empty.
                    viewGrid = Me._summaryActivityView.ContentView

                    'Prepare the grid columns
                    GridView.LockWindowUpdate(viewGrid.Handle)
                    viewGrid.Rows.Clear()
                    viewGrid.Columns.Clear()
                    ' As in the other simple grids, each column's name and header come from the
                    ' same constant.
                    viewGrid.Columns.Add(ComponentBaseName.NameColumnName, ComponentBaseName.NameColumnName)
                    viewGrid.Columns.Add(ComponentBaseName.SourceColumnName, ComponentBaseName.SourceColumnName)
                    viewGrid.Columns.Add(ComponentBaseName.DestinationColumnName, ComponentBaseName.DestinationColumnName)
                    viewGrid.Columns.Add(ComponentBaseName.RemarksColumnName, ComponentBaseName.RemarksColumnName)
                    viewGrid.Columns(ComponentBaseName.NameColumnName).SortMode = DataGridViewColumnSortMode.NotSortable
                    viewGrid.Columns(ComponentBaseName.SourceColumnName).SortMode = DataGridViewColumnSortMode.NotSortable
                    viewGrid.Columns(ComponentBaseName.DestinationColumnName).SortMode = DataGridViewColumnSortMode.NotSortable
                    viewGrid.Columns(ComponentBaseName.RemarksColumnName).SortMode = DataGridViewColumnSortMode.NotSortable

                    viewGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    viewGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    GridView.ResizeGridView(viewGrid)
                    viewGrid.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
                    GridView.LockWindowUpdate(System.IntPtr.Zero)
                Case ComponentBaseName.TaskErrorViewName
                    ' Error grid: twelve columns built through AddColumn. LoadErrorsActivityLog's
                    ' grid rows give one value per column in this order.
                    viewGrid = Me._errorActivityView.ContentView

                    'Prepare the grid columns
                    GridView.LockWindowUpdate(viewGrid.Handle)
                    viewGrid.Rows.Clear()
                    viewGrid.Columns.Clear()
                    ' AddColumn adds through Invoke and then sets ValueType. TargetType comes
                    ' first and receives the destination value in the loaders.
                    AddColumn(viewGrid, ComponentBaseName.TargetTypeColumnName, ComponentBaseName.TargetTypeColumnCaption, GetType(String))
                    AddColumn(viewGrid, ComponentBaseName.SourceColumnName, ComponentBaseName.SourceColumnCaption, GetType(String))
                    AddColumn(viewGrid, ComponentBaseName.SourceTypeColumnName, ComponentBaseName.SourceTypeColumnCaption, GetType(String))
                    AddColumn(viewGrid, ComponentBaseName.SourceLibraryColumnName, ComponentBaseName.SourceLibraryColumnCaption, GetType(String))
                    ' GroupBy shares TargetType's caption. The group-by combo keeps exactly one of
                    ' the two visible, and the loaders put the same destination value in both.
                    AddColumn(viewGrid, ComponentBaseName.GroupByColumnName, ComponentBaseName.TargetTypeColumnCaption, GetType(String))
                    AddColumn(viewGrid, ComponentBaseName.DestinationTypeColumnName, ComponentBaseName.DestinationTypeColumnCaption, GetType(String))
                    AddColumn(viewGrid, ComponentBaseName.DestinationPathColumnName, ComponentBaseName.DestinationPathColumnCaption, GetType(String))
                    ' Sizes are typed Double and start time DateTime, so the grid sorts these
                    ' columns by value rather than as text.
                    AddColumn(viewGrid, ComponentBaseName.SourceSizeInMBColumnName, ComponentBaseName.SourceSizeColumnCaption, GetType(Double))
                    AddColumn(viewGrid, ComponentBaseName.DestinationSizeInMBColumnName, ComponentBaseName.DestinationSizeColumnCaption, GetType(Double))
                    AddColumn(viewGrid, ComponentBaseName.ResultColumnName, ComponentBaseName.ResultColumnName, GetType(String))
                    AddColumn(viewGrid, ComponentBaseName.RemarksColumnName, ComponentBaseName.RemarksColumnName, GetType(String))
                    AddColumn(viewGrid, ComponentBaseName.StartTimeColumnName, ComponentBaseName.StartTimeColumnCaption, GetType(DateTime))
                    ' The group-by combo and its label are shown only after the columns exist,
                    ' because their handlers look the columns up by name.
                    Me._errorActivityFilterToolStripCombo.Visible = True
                    Me._errorActivityGroupByLabel.Visible = True
                    ' Index 0 of the group-by combo shows GroupBy and hides TargetType. This is
                    ' the same rule ErrorFilter_SelectionCommitChanged applies when the selection
                    ' changes.
                    If Me._errorActivityFilterToolStripCombo.SelectedIndex = 0 Then
                        viewGrid.Columns(ComponentBaseName.TargetTypeColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.GroupByColumnName).Visible = True
                    Else
                        viewGrid.Columns(ComponentBaseName.TargetTypeColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.GroupByColumnName).Visible = False
                    End If
                    ' The error page has no resolution tips and no ignored or success filters;
                    ' only the error and warning toggles stay visible.
                    Me._errorActivityResolutionTipBrowser.Visible = False
                    ' The hidden tips button still keeps its Checked state; nothing on the error
                    ' page reads it.
                    Me._erroredResolutionTipActivityFilterToolStripButton.Visible = False
                    Me._erroredIgnoredActivityToolStripButton.Visible = False
                    Me._erroredSuccessActivityFilterToolStripButton.Visible = False
                    ' When the index changes to 1, ErrorViewFilter_SelectedIndexChanged runs and
                    ' shows the source type, library, destination type and path columns.
                    Me._errorActivityViewFilterToolStripCombo.SelectedIndex = 1

                    ' The error case releases the lock without the Fill-then-None resize used by
                    ' the simple grids.
                    GridView.LockWindowUpdate(System.IntPtr.Zero)
                Case ComponentBaseName.TaskDetailViewName
                    ' Detailed grid: thirteen columns, the error layout plus the compression
                    ' column. LoadDetailedActivityLog's grid rows follow this order.
                    viewGrid = Me._detailedActivityView.ContentView

                    'Prepare the grid columns
                    GridView.LockWindowUpdate(viewGrid.Handle)
                    viewGrid.Rows.Clear()
                    viewGrid.Columns.Clear()
                    AddColumn(viewGrid, ComponentBaseName.TargetTypeColumnName, ComponentBaseName.TargetTypeColumnCaption, GetType(String))
                    AddColumn(viewGrid, ComponentBaseName.SourceColumnName, ComponentBaseName.SourceColumnCaption, GetType(String))
                    AddColumn(viewGrid, ComponentBaseName.SourceTypeColumnName, ComponentBaseName.SourceTypeColumnCaption, GetType(String))
                    AddColumn(viewGrid, ComponentBaseName.SourceLibraryColumnName, ComponentBaseName.SourceLibraryColumnCaption, GetType(String))
                    AddColumn(viewGrid, ComponentBaseName.GroupByColumnName, ComponentBaseName.TargetTypeColumnCaption, GetType(String))
                    AddColumn(viewGrid, ComponentBaseName.DestinationTypeColumnName, ComponentBaseName.DestinationTypeColumnCaption, GetType(String))
                    AddColumn(viewGrid, ComponentBaseName.DestinationPathColumnName, ComponentBaseName.DestinationPathColumnCaption, GetType(String))
                    AddColumn(viewGrid, ComponentBaseName.SourceSizeInMBColumnName, ComponentBaseName.SourceSizeColumnCaption, GetType(Double))
                    AddColumn(viewGrid, ComponentBaseName.DestinationSizeInMBColumnName, ComponentBaseName.DestinationSizeColumnCaption, GetType(Double))
                    ' Compression sits between destination size and result. The detailed grid row
                    ' places the formatted compression value at this position.
                    AddColumn(viewGrid, ComponentBaseName.CompressionPercentage, ComponentBaseName.CompressionColumnCaption, GetType(Double))
                    AddColumn(viewGrid, ComponentBaseName.ResultColumnName, ComponentBaseName.ResultColumnName, GetType(String))
                    AddColumn(viewGrid, ComponentBaseName.RemarksColumnName, ComponentBaseName.RemarksColumnName, GetType(String))
                    AddColumn(viewGrid, ComponentBaseName.StartTimeColumnName, ComponentBaseName.StartTimeColumnCaption, GetType(DateTime))
                    ' Shown before the index is set below, so the combo is visible when its
                    ' handler sorts the grid.
                    Me._detailedActivityFilterToolStripCombo.Visible = True
                    Me._detailedActivityGroupByLabel.Visible = True
                    ' Same choice as in the error case, taken from the combo's current index
                    ' before the assignment below.
                    If Me._detailedActivityFilterToolStripCombo.SelectedIndex = 0 Then
                        viewGrid.Columns(ComponentBaseName.TargetTypeColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.GroupByColumnName).Visible = True
                    Else
                        viewGrid.Columns(ComponentBaseName.TargetTypeColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.GroupByColumnName).Visible = False
                    End If
                    ' When the index changes, this runs DetailedFilter_SelectedIndexChanged, which
                    ' also sorts by Source.
                    Me._detailedActivityFilterToolStripCombo.SelectedIndex = 0
                    ' DetailedFilter_SelectedIndexChanged reads this combo. If it ran above while
                    ' this index was still 0, it hid the four detail columns; setting 1 here runs
                    ' ViewFilter_SelectedIndexChanged, which shows them again.
                    Me._detailedActivityViewFilterToolStripCombo.SelectedIndex = 1
                    ' The tips button is hidden on every rebuild of the detailed grid.
                    Me._detailedResolutionTipActivityFilterToolStripButton.Visible = False
                    ' The tips button is hidden, but the browser still follows the button's
                    ' checked state, and any earlier tip text is cleared.
                    Me._detailedActivityResolutionTipBrowser.Visible = Me._detailedResolutionTipActivityFilterToolStripButton.Checked
                    ' Clears any tip text left in the browser.
                    Me._detailedActivityResolutionTipBrowser.DocumentText = Nothing

                    ' Puts the grid at the front of its container's z-order, over the tips
                    ' browser.
                    viewGrid.BringToFront()
                    ' Releases the lock taken at the start of the detailed case.
                    GridView.LockWindowUpdate(System.IntPtr.Zero)
            End Select
        End Sub

        ''' <summary>
        ''' Each call builds a fresh GridViewLoadHandler whose OnPrepare clears the grid, so a
        ''' reload replaces the rows rather than appending to them.
        ''' </summary>
        Public Overrides Sub Load(ByVal pageViewName As String)
            ' Holds the grid of the named page for its loader.
            Dim GridViewTaskReport As DataGridView
            Dim loader As GridViewLoadHandler
            ' A cancel requested during an earlier load does not stop this one.
            Me._cancelLoad = False
            Select Case pageViewName
                Case ComponentBaseName.TaskStatisticsViewName
                    GridViewTaskReport = Me._taskStatisticsView.ContentView
                    'Prepare the grid columns
                    loader = New GridViewLoadHandler(Me, GridViewTaskReport, ComponentBaseName.TaskProcessingStatisticsProcessText)
                    ' Reads the statistics and library settings files again on every call; nothing
                    ' is cached between loads.
                    LoadTaskStatistics(loader)
                Case ComponentBaseName.TaskMigrationSettingsViewName
                    ' Uses the migration settings grid with its own process text for the status
                    ' updates.
                    GridViewTaskReport = Me._migrationSettingsActivityView.ContentView
                    'Prepare the grid columns
                    loader = New GridViewLoadHandler(Me, GridViewTaskReport, ComponentBaseName.TaskSettingsProcessText)
                    ' Rows are written in export-pair order, one block per pair.
                    LoadMigrationSettings(loader)

                Case ComponentBaseName.TaskResultViewName
                    ' The summary grid is also where link rows end up, so double-click and Enter
                    ' can open the error file.
                    GridViewTaskReport = Me._summaryActivityView.ContentView
                    'Prepare the grid columns
                    loader = New GridViewLoadHandler(Me, GridViewTaskReport, ComponentBaseName.TaskProcessResultText)
                    ' Reads the statistics, library settings and site mapping files, each only if
                    ' it exists.
                    LoadTaskResults(loader)

                Case ComponentBaseName.TaskDetailViewName
                    GridViewTaskReport = Me._detailedActivityView.ContentView
                    'Prepare the grid columns
                    loader = New GridViewLoadHandler(Me, GridViewTaskReport, ComponentBaseName.TaskProcessDetailsProcessText)
                    ' The first load shows every category; later, the toggles reload the page with
                    ' their own states.
                    LoadDetailedActivityLog(loader, True, True, True, True)
                Case ComponentBaseName.TaskErrorViewName
                    ' The error page always loads both warnings and errors here, whatever its
                    ' toggles show.
                    GridViewTaskReport = Me._errorActivityView.ContentView
                    'Prepare the grid columns
                    loader = New GridViewLoadHandler(Me, GridViewTaskReport, ComponentBaseName.ErroredActivityProcessText)
                    ' The first argument is the warning flag and the second the error flag.
                    LoadErrorsActivityLog(loader, True, True)
                Case ComponentBaseName.TaskResolutionTipsViewName
                    ' No loader is built, so no status updates are sent for this page.
                    LoadResolutionTips()
            End Select
        End Sub

        ''' <summary>
        ''' The base serialization runs first; SaveResult then builds the workbook from fileName.
        ''' </summary>
        Public Overrides Sub Serialize(ByVal pageViewName As String, ByVal fileName As String)
            ' A cancel requested during an earlier load or save does not stop this one.
            Me._cancelLoad = False
            ' The base runs before the workbook is written, with the same file name.
            MyBase.Serialize(pageViewName, fileName)
            ' SaveResult writes all sheets whatever pageViewName names. pageViewName reaches only
            ' the base call.
            SaveResult(fileName)
        End Sub

#End Region

#Region "Private Members"


        ''' <summary>
        ''' True when the last MouseUp on the summary grid was the left button.
        ''' </summary>
        Private IsLeftButtonUsed As Boolean = False


        ''' <summary>
        ''' Turns a Boolean into the application's Yes or No text for the settings comparison.
        ''' </summary>
        Private Function SayYesOrNo(ByVal value As Boolean) As String
            ' Used only for the settings comparison rows, where each library option shows as the
            ' Yes or No text.
            If value Then
                Return Pelvera.Windows.Application.Text.Yes
            Else
                Return Pelvera.Windows.Application.Text.No
            End If

        End Function

        ''' <summary>
        ''' Reports 0 and then 100 around one TaskSummaryViewer load. The viewer reads the
        ''' TaskSettings file under ActivityLogPath into the settings page's browser.
        ''' </summary>
        Private Sub LoadTaskSettings()
            ' The 0 update is sent before the viewer is built, so the status shows the settings
            ' text during the load.
            processStatusUpdater.OnProcessStatusUpdate(ComponentBaseName.MigrationSettingsProcessText, 0)
            Dim taskSummaryViewer As New TaskSummaryViewer(Me.TaskName, Me.TaskType, DirectCast(Me._settingsActivityView.ContentView, WebBrowser), Me.ActivityLogPath & FileNameBase.TaskSettings)
            ' The viewer is built and loaded in one step and is not kept after this method.
            taskSummaryViewer.Load()
            processStatusUpdater.OnProcessStatusUpdate(ComponentBaseName.MigrationSettingsProcessText, 100)

        End Sub

        ''' <summary>
        ''' Fills the tips browser from an embedded resource stream. A missing resource or any
        ''' failure shows a message in the browser instead.
        ''' </summary>
        Private Sub LoadResolutionTips()
            Dim browser As WebBrowser
            Dim strmResolutionTipFile As Stream = Nothing
            Try
                ' The tips page's ContentView must be a WebBrowser; the cast is inside the Try, so
                ' a failure lands in the Catch.
                browser = DirectCast(Me._resolutionActivityView.ContentView, WebBrowser)
                ' Task types that do not contain LibraryOptionsName get the import tips; the
                ' others get the export tips.
                If Not Me.TaskType.Contains(ComponentBaseName.LibraryOptionsName) Then
                    ' GetManifestResourceStream returns Nothing for a name that is not embedded in
                    ' the executing assembly.
                    strmResolutionTipFile = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(ComponentBaseName.RelativeImportResolutionTipsStreamPath)
                Else
                    strmResolutionTipFile = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(ComponentBaseName.RelativeExportResolutionTipsStreamPath)
                End If
                ' A missing resource gives Nothing, and the browser then shows
                ' ResolutionTipsNotFoundMessage.
                If Not strmResolutionTipFile Is Nothing Then
                    browser.DocumentStream = strmResolutionTipFile
                    ' Clearing the local hands the stream to the browser, so the Finally below
                    ' does not close a stream the browser is still reading.
                    strmResolutionTipFile = Nothing
                    ' Refresh makes the browser redraw with the new document.
                    browser.Refresh()
                Else
                    browser.DocumentText = ComponentBaseName.ResolutionTipsNotFoundMessage
                End If
            Catch ex As Exception
                ' The message is wrapped between a prefix and a suffix, and the failure is also
                ' logged.
                browser.DocumentText = ComponentBaseName.ResolutionTipsNotFoundMessagePrefix & ex.Message & ComponentBaseName.ResolutionTipsNotFoundMessageSuffix
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.PopulateHTMLBrowserException, ex)
            Finally
                ' The resource stream is closed here unless it was handed to the browser.
                If Not strmResolutionTipFile Is Nothing Then
                    ' Reached when the stream was opened but not handed to the browser, for
                    ' example when an exception came first.
                    strmResolutionTipFile.Close()
                    strmResolutionTipFile.Dispose()
                    strmResolutionTipFile = Nothing
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Builds the statistics page in two passes over the Library rows. The first pass sums
        ''' every library into the overall figures; the second writes one section per library. A
        ''' library with no ListProcessStatistics rows counts towards LibraryCount but not
        ''' ProcessedLibraryCount, and gets no section. The statistics sheet in SaveResult is filled
        ''' through this method too.
        ''' </summary>
        Private Sub LoadTaskStatistics(ByVal loader As IActivityHandler)
            ' Created inside the inner Try. The data sets read into it are dropped at the end.
            Dim taskRunnerCore As TaskRunnerCore = Nothing
            ' Becomes True only after the statistics file has been read without error. It decides
            ' between the full report and the NoTaskResultsFound row.
            Dim isListTaskReportExists As Boolean = False
            Try
                ' For the grid this clears the page; for the statistics save handler it opens the
                ' sheet and builds the table that AddRow fills.
                loader.OnPrepare()
                Try
                    taskRunnerCore = New TaskRunnerCore()
                    ' All files are looked up by fixed names appended to ActivityLogPath, so
                    ' ActivityLogPath is expected to end with a separator or the names to start
                    ' with one.
                    Dim listTaskReportPath As String = Me.ActivityLogPath & FileNameBase.ListItemsProcessCount
                    ' Without this statistics file, the page shows only NoTaskResultsFound, even
                    ' when the library settings file exists.
                    If System.IO.File.Exists(listTaskReportPath) Then
                        ' ReadXml loads the file into the typed data set whose
                        ' ListProcessStatistics and TaskProcessDetails tables are read below.
                        taskRunnerCore.ListItemProcessCountSet.ReadXml(listTaskReportPath)
                        isListTaskReportExists = True

                    End If
                    Dim ActiveListsFileName As String = Me.ActivityLogPath & FileNameBase.LibrarySettings
                    ' The library settings file is optional; without it the Library table stays
                    ' empty and only zero totals are written.
                    If System.IO.File.Exists(ActiveListsFileName) Then
                        taskRunnerCore.LibrarySettingsSet.ReadXml(ActiveListsFileName)
                    End If
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.BuildViewForListTaskReportException, ex.Message)
                    ' A read failure becomes a bold row holding the message. If reading the
                    ' statistics file itself throws, isListTaskReportExists stays False, and
                    ' NoTaskResultsFound follows the message row.
                    loader.AddRow(New Object() {ex.Message}, True)
                End Try

                If isListTaskReportExists Then
                    ' Typed tables from the statistics data set. Only TaskProcessDetails' single
                    ' row and the per-list statistics rows are used.
                    Dim listProcessStatisticsTable As ExportProcessResult.ListProcessStatisticsDataTable
                    Dim taskProcessDetailsTable As ExportProcessResult.TaskProcessDetailsDataTable
                    Dim taskProcessDetailsRow As ExportProcessResult.TaskProcessDetailsRow = Nothing

                    listProcessStatisticsTable = taskRunnerCore.ListItemProcessCountSet.ListProcessStatistics
                    taskProcessDetailsTable = taskRunnerCore.ListItemProcessCountSet.TaskProcessDetails
                    taskProcessDetailsRow = Nothing

                    ' Overall totals, summed only from libraries that have at least one statistics
                    ' row.
                    Dim TotalFolders As Integer = 0
                    Dim TotalFiles As Integer = 0
                    Dim TotalFileVersions As Integer = 0
                    Dim TotalSize As Double = 0
                    ' Counts every library row, processed or not.
                    Dim LibraryCount As Integer = 0
                    ' Counts libraries with at least one statistics row.
                    Dim ProcessedLibraryCount As Integer = 0
                    Dim FoldersCreated As Integer = 0
                    Dim FilesExported As Integer = 0
                    Dim FileVersionsExported As Integer = 0
                    Dim FilesIgnored As Integer = 0
                    Dim totalWarning As Integer = 0
                    Dim FilesOverwritten As Integer = 0
                    Dim ExportedSize As Double = 0
                    ' Summed from each statistics row's TotalViews. The total-items row reports
                    ' it.
                    Dim TotalViews As Integer = 0
                    Dim ViewsCreated As Integer = 0
                    Dim ViewsIgnored As Integer = 0
                    Dim ViewsOverwritten As Integer = 0
                    Dim AttachmentsCreated As Integer = 0
                    ' totalWarning is taken only when TaskProcessDetails holds exactly one row;
                    ' with none or several rows it stays 0. It is not the sum of the per-library
                    ' error counts.
                    If taskProcessDetailsTable.Rows.Count = 1 Then
                        ' The only row gives the task-wide error count shown as the total
                        ' warnings.
                        taskProcessDetailsRow = taskProcessDetailsTable.Rows(0)
                        If Not taskProcessDetailsRow Is Nothing Then
                            totalWarning = taskProcessDetailsRow.TotalTaskErrorCount
                        End If
                    End If
                    ' The whole report, totals and sections, is written inside this check. With a
                    ' statistics file but an empty library table the totals are all zero and no
                    ' list details header follows.
                    If Not taskRunnerCore.LibrarySettingsSet Is Nothing Then

                        Dim libraryTable As LibrarySettings.LibraryDataTable = taskRunnerCore.LibrarySettingsSet.Library
                        Dim libraryProcessed As Integer = 0
                        ' Fixed before the loops. The progress update in the second pass divides
                        ' by it.
                        Dim libraryCreated As Integer = libraryTable.Rows.Count
                        LibraryCount = libraryCreated

                        For Each libraryRow As LibrarySettings.LibraryRow In libraryTable.Rows
                            ' One library can have several statistics rows matched by list name,
                            ' and all of them are summed.
                            Dim libraryItemRows As DataRow() = listProcessStatisticsTable.Select(ComponentBaseName.ListNameFilterExpression & Pelvera.Windows.Application.Text.StringFormat.Quotes(libraryRow.Name))
                            Dim libFolderCount, libFileCount, libFileVersionCount, libErrorCount As Integer
                            Dim libSize As Double

                            Dim libFoldersCreated As Integer
                            Dim libFilesExported As Integer
                            Dim libFileVersionsExported As Integer
                            Dim libFilesIgnored As Integer
                            Dim libFilesOverwritten As Integer
                            Dim libExportedSize As Double

                            Dim libViewCount, libViewCreated, libViewIgnored, libViewOverwritten As Integer
                            Dim libAttachmentCreated As Integer

                            ' Every per-library counter restarts at zero for each library row.
                            libFolderCount = 0
                            libFileCount = 0
                            libFileVersionCount = 0
                            libSize = 0
                            libErrorCount = 0
                            libFoldersCreated = 0
                            libFilesExported = 0
                            libFileVersionsExported = 0
                            libFilesIgnored = 0
                            libFilesOverwritten = 0
                            libExportedSize = 0
                            libViewCount = 0
                            libViewCreated = 0
                            libViewIgnored = 0
                            libViewOverwritten = 0
                            libAttachmentCreated = 0

                            For Each listProcessStatisticsRow As ExportProcessResult.ListProcessStatisticsRow In libraryItemRows
                                ' A failing row is logged and skipped. The fields already added
                                ' from that row before the failure stay in the library's sums.
                                Try
                                    libFolderCount += listProcessStatisticsRow.TotalFolders
                                    libFileCount += listProcessStatisticsRow.TotalFiles
                                    libFileVersionCount += listProcessStatisticsRow.TotalFileVersions
                                    libSize += listProcessStatisticsRow.TotalSize
                                    ' libErrorCount is summed here but not added to the overall
                                    ' totals; the overall warnings come only from
                                    ' TaskProcessDetails.
                                    libErrorCount += listProcessStatisticsRow.TotalErrors
                                    libFoldersCreated += listProcessStatisticsRow.FoldersCreated
                                    libFilesExported += listProcessStatisticsRow.FilesExported
                                    libFileVersionsExported += listProcessStatisticsRow.FileVersionsExported
                                    libFilesIgnored += listProcessStatisticsRow.FilesIgnored
                                    libFilesOverwritten += listProcessStatisticsRow.FilesOverwritten
                                    libExportedSize += listProcessStatisticsRow.ExportedSize
                                    ' Views are counted per library and added to TotalViews, which
                                    ' fills the total-items row.
                                    libViewCount += listProcessStatisticsRow.TotalViews
                                    libViewCreated += listProcessStatisticsRow.ViewsCreated
                                    libViewIgnored += listProcessStatisticsRow.ViewsIgnored
                                    libViewOverwritten += listProcessStatisticsRow.ViewsOverwritten
                                    libAttachmentCreated += listProcessStatisticsRow.AttachmentsCreated
                                Catch ex As Exception
                                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.BuildViewForListTaskReportException, ComponentBaseName.BuildViewForListTaskReportStatsException, ex.Message)
                                End Try

                            Next

                            ' Only libraries with at least one statistics row count as processed
                            ' and add to the overall totals.
                            If libraryItemRows.Length > 0 Then
                                ' A library whose statistics rows all failed still counts as
                                ' processed, because the check looks at the row count, not at
                                ' whether the sums succeeded.
                                ProcessedLibraryCount += 1

                                TotalFolders += libFolderCount
                                TotalFiles += libFileCount
                                TotalFileVersions += libFileVersionCount
                                ' Sizes are summed as MB values and converted for display only
                                ' after all libraries are added.
                                TotalSize += libSize

                                FoldersCreated += libFoldersCreated
                                FilesExported += libFilesExported
                                FileVersionsExported += libFileVersionsExported
                                FilesOverwritten += libFilesOverwritten

                                FilesIgnored += libFilesIgnored
                                ' The exported size feeds the total-size-processed row.
                                ExportedSize += libExportedSize
                                TotalViews += libViewCount
                                ViewsCreated += libViewCreated
                                ViewsIgnored += libViewIgnored
                                ViewsOverwritten += libViewOverwritten
                                AttachmentsCreated += libAttachmentCreated
                            End If
                        Next


                        ' Default text in MB, replaced below when the size reaches 1024 MB.
                        Dim StrSizeExported As String = ExportedSize.ToString(ComponentBaseName.DecimalPrecision) & ComponentBaseName.MBSizeSuffix
                        Dim StrTotalSizeExported As String = TotalSize.ToString(ComponentBaseName.DecimalPrecision) & ComponentBaseName.MBSizeSuffix
                        Dim libraryNumber As Integer

                        ' Sizes are held in MB. From 1024 MB upwards they are shown in GB rounded
                        ' to one decimal: 2560 MB gives 2.5 with the GB suffix, while 1023.9 stays
                        ' in MB.
                        If ExportedSize >= 1024 Then
                            ' Math.Round on Double rounds halves to even, so 2304 MB, which is
                            ' 2.25 GB, shows as 2.2 GB.
                            StrSizeExported = (Math.Round(ExportedSize / 1024, 1)).ToString(ComponentBaseName.DecimalPrecision) & ComponentBaseName.GBSizeSuffix
                        End If

                        If TotalSize >= 1024 Then
                            StrTotalSizeExported = (Math.Round(TotalSize / 1024, 1)).ToString(ComponentBaseName.DecimalPrecision) & ComponentBaseName.GBSizeSuffix
                        End If

                        ' With 5 library rows and 3 of them processed, this gives 2. When every
                        ' library was processed the difference is 0, and the processed count, 5,
                        ' is used instead. The total-lists row shows all library rows.
                        Dim notFound As Integer = LibraryCount - ProcessedLibraryCount

                        ' Only the case where every library was processed reaches this branch,
                        ' since ProcessedLibraryCount never exceeds LibraryCount.
                        If notFound <= 0 Then
                            notFound = ProcessedLibraryCount
                        End If
                        ' Header rows carry one value, so only the first cell is filled and the
                        ' row is bold.
                        loader.AddRow(New Object() {ComponentBaseName.SourceStatisticsHeader}, True)
                        loader.AddRow(New Object() {ComponentBaseName.ListCountsHeader}, True)
                        ' LibraryCount counts all library rows, including ones with no statistics.
                        loader.AddRow(New Object() {ComponentBaseName.TotalListsFoundDescription, LibraryCount})
                        loader.AddRow(New Object() {ComponentBaseName.TotalFoldersFoundDescription, TotalFolders})
                        loader.AddRow(New Object() {ComponentBaseName.TotalFilesFoundDescription, TotalFiles})
                        loader.AddRow(New Object() {ComponentBaseName.TotalFileVersionsFoundDescription, TotalFileVersions})
                        loader.AddRow(New Object() {ComponentBaseName.TotalItemsFoundDescription, TotalViews})
                        loader.AddRow(New Object() {ComponentBaseName.TotalSizeFoundDescription, StrTotalSizeExported})
                        ' Taken from TaskProcessDetails, not summed from the libraries.
                        loader.AddRow(New Object() {ComponentBaseName.TotalWarningsFoundDescription, totalWarning})
                        ' Blank spacer row of two empty cells between the source and destination
                        ' sections.
                        loader.AddRow(New Object() {"", ""})
                        loader.AddRow(New Object() {ComponentBaseName.DestinationStatisticsHeader}, True)
                        ' The lists-created row shows the processed count, not the number of
                        ' library rows.
                        loader.AddRow(New Object() {ComponentBaseName.ListCreatedDescription, ProcessedLibraryCount})
                        loader.AddRow(New Object() {ComponentBaseName.FoldersCreatedDescription, FoldersCreated})
                        loader.AddRow(New Object() {ComponentBaseName.FilesProcessedDescription, FilesExported})
                        loader.AddRow(New Object() {ComponentBaseName.AttachmentsCreatedDescription, AttachmentsCreated})
                        loader.AddRow(New Object() {ComponentBaseName.FileVersionsProcessedDescription, FileVersionsExported})
                        loader.AddRow(New Object() {ComponentBaseName.FilesOverwrittenDescriptionX201, FilesOverwritten})
                        loader.AddRow(New Object() {ComponentBaseName.FilesIgnoredDescriptionX201, FilesIgnored})
                        loader.AddRow(New Object() {ComponentBaseName.ExportItemCreatedStatistics, ViewsCreated})
                        loader.AddRow(New Object() {ComponentBaseName.ExportItemIgnoredStatistics, ViewsIgnored})
                        loader.AddRow(New Object() {ComponentBaseName.ExportItemOverwrittenStatistics, ViewsOverwritten})
                        ' Shown in GB from 1024 MB upwards, the same as the total size above.
                        loader.AddRow(New Object() {ComponentBaseName.TotalSizeProcessedDescription, StrSizeExported})
                        loader.AddRow(New Object() {"", ""})
                        ' The header is written when any library row exists, even if none of them
                        ' has statistics rows.
                        If LibraryCount > 0 Then
                            ' This header opens the per-library sections that follow in library
                            ' order.
                            loader.AddRow(New Object() {ComponentBaseName.ListDetailsHeader}, True)
                        End If
                        ' Counts only the libraries that get a section, so the section numbers
                        ' have no gaps.
                        libraryNumber = 0
                        ' Same library order as the first pass; the sums are rebuilt here rather
                        ' than kept from that pass.
                        For Each libraryRow As LibrarySettings.LibraryRow In libraryTable.Rows
                            ' The second pass repeats the sums of the first pass so each section
                            ' can be written, in library order, after the totals.
                            Dim libraryItemRows As DataRow() = listProcessStatisticsTable.Select(ComponentBaseName.ListNameFilterExpression & Pelvera.Windows.Application.Text.StringFormat.Quotes(libraryRow.Name))
                            Dim libFolderCount, libFileCount, libFileVersionCount, libErrorCount As Integer
                            Dim libSize As Double

                            Dim libFoldersCreated As Integer
                            Dim libFilesExported As Integer
                            Dim libFileVersionsExported As Integer
                            Dim libFilesIgnored As Integer
                            Dim libFilesOverwritten As Integer
                            Dim libExportedSize As Double

                            ' The second pass has no per-library view count; only created, ignored
                            ' and overwritten views are shown per library.
                            Dim libViewCreated, libViewIgnored, libViewOverwritten As Integer
                            Dim libAttachmentCreated As Integer
                            libFolderCount = 0
                            libFileCount = 0
                            libFileVersionCount = 0
                            libSize = 0
                            libErrorCount = 0

                            libFoldersCreated = 0
                            libFilesExported = 0
                            libFileVersionsExported = 0
                            libFilesIgnored = 0
                            libFilesOverwritten = 0
                            libExportedSize = 0
                            libViewCreated = 0
                            libViewIgnored = 0
                            libViewOverwritten = 0
                            libAttachmentCreated = 0

                            For Each listProcessStatisticsRow As ExportProcessResult.ListProcessStatisticsRow In libraryItemRows
                                Try
                                    libFolderCount += listProcessStatisticsRow.TotalFolders
                                    libFileCount += listProcessStatisticsRow.TotalFiles
                                    libFileVersionCount += listProcessStatisticsRow.TotalFileVersions
                                    libSize += listProcessStatisticsRow.TotalSize
                                    libErrorCount += listProcessStatisticsRow.TotalErrors
                                    libFoldersCreated += listProcessStatisticsRow.FoldersCreated
                                    libFilesExported += listProcessStatisticsRow.FilesExported
                                    libFileVersionsExported += listProcessStatisticsRow.FileVersionsExported
                                    libFilesIgnored += listProcessStatisticsRow.FilesIgnored
                                    libFilesOverwritten += listProcessStatisticsRow.FilesOverwritten
                                    libViewCreated += listProcessStatisticsRow.ViewsCreated
                                    libViewOverwritten += listProcessStatisticsRow.ViewsOverwritten
                                    libViewIgnored += listProcessStatisticsRow.ViewsIgnored
                                    libExportedSize += listProcessStatisticsRow.ExportedSize
                                    libAttachmentCreated += listProcessStatisticsRow.AttachmentsCreated
                                Catch ex As Exception
                                    ' Same skip rule as the first pass: a failing statistics row
                                    ' is logged and the sums keep what was added before the
                                    ' failure.
                                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.BuildViewForListDetailsException, ComponentBaseName.BuildViewForListTaskReportStatsException, ex.Message)
                                End Try
                            Next

                            ' Only libraries with statistics rows get a section, so libraryNumber
                            ' counts sections, not library rows. With rows A, B and C where B has
                            ' no statistics, the sections are numbered 1 for A and 2 for C.
                            If libraryItemRows.Length > 0 Then
                                ' The first matching statistics row is read into this variable,
                                ' but the section is built only from the sums.
                                Dim libraryItemRow As DataRow = libraryItemRows(0)

                                ' The library's found size, shown in GB from 1024 MB upwards, for
                                ' example 1536 MB as 1.5 GB.
                                Dim StrLibSizeExported As String = libSize.ToString(ComponentBaseName.DecimalPrecision) & ComponentBaseName.MBSizeSuffix
                                ' The library's exported size, converted with the same rule.
                                Dim StrTotalLibSizeExported As String = libExportedSize.ToString(ComponentBaseName.DecimalPrecision) & ComponentBaseName.MBSizeSuffix


                                If libSize >= 1024 Then
                                    StrLibSizeExported = (Math.Round(libSize / 1024, 1)).ToString(ComponentBaseName.DecimalPrecision) & ComponentBaseName.GBSizeSuffix
                                End If

                                If libExportedSize >= 1024 Then
                                    StrTotalLibSizeExported = (Math.Round(libExportedSize / 1024, 1)).ToString(ComponentBaseName.DecimalPrecision) & ComponentBaseName.GBSizeSuffix
                                End If
                                libraryNumber += 1
                                ' The title row reads the section number, a suffix and the
                                ' library's Name field. It is written as a normal row, not as a
                                ' header.
                                loader.AddRow(New Object() {libraryNumber & ComponentBaseName.ListProcessedStatisticsDescriptionSuffix & libraryRow(ComponentBaseName.NameFieldName)}, False)
                                loader.AddRow(New Object() {ComponentBaseName.ListCountsHeader}, True)
                                loader.AddRow(New Object() {ComponentBaseName.TotalFoldersFoundDescription, libFolderCount})
                                loader.AddRow(New Object() {ComponentBaseName.TotalFilesFoundDescription, libFileCount})
                                loader.AddRow(New Object() {ComponentBaseName.TotalFileVersionsFoundDescription, libFileVersionCount})
                                loader.AddRow(New Object() {ComponentBaseName.ListTotalSizeFoundDescription, StrLibSizeExported})
                                ' The library's summed error count appears here and again as the
                                ' last row of the section.
                                loader.AddRow(New Object() {ComponentBaseName.ListTotalWarningsFoundDescription, libErrorCount})
                                loader.AddRow(New Object() {"", ""})
                                loader.AddRow(New Object() {ComponentBaseName.ListDestinationStatisticsHeader}, True)
                                loader.AddRow(New Object() {ComponentBaseName.ListFoldersCreatedDescription, libFoldersCreated})
                                loader.AddRow(New Object() {ComponentBaseName.ListFilesProcessedDescription, libFilesExported})
                                loader.AddRow(New Object() {ComponentBaseName.ListAttachmentsCreatedDescription, libAttachmentCreated})
                                loader.AddRow(New Object() {ComponentBaseName.ListFileVersionsProcessedDescription, libFileVersionsExported})
                                loader.AddRow(New Object() {ComponentBaseName.ListFilesOverwrittenDescription, libFilesOverwritten})
                                loader.AddRow(New Object() {ComponentBaseName.ListFilesIgnoredDescription, libFilesIgnored})
                                loader.AddRow(New Object() {ComponentBaseName.ListItemCreatedStatistics, libViewCreated})
                                loader.AddRow(New Object() {ComponentBaseName.ListItemIgnoredStatistics, libViewIgnored})
                                loader.AddRow(New Object() {ComponentBaseName.ListItemOverwrittenStatistics, libViewOverwritten})
                                loader.AddRow(New Object() {ComponentBaseName.ListTotalSizeProcessedDescription, StrTotalLibSizeExported})
                                loader.AddRow(New Object() {ComponentBaseName.TotalWarningsFoundDescription, libErrorCount})
                                ' Blank spacer row closing the library's section.
                                loader.AddRow(New Object() {"", ""})
                            End If
                            ' Counts every library row, with or without a section, so progress
                            ' reaches 100 at the last library.
                            libraryProcessed += 1
                            ' libraryCreated is at least 1 inside this loop, so the division is
                            ' defined. 3 of 8 libraries gives 37.5, which CInt rounds to 38.
                            Me.processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, CInt((libraryProcessed / libraryCreated) * 100))
                        Next
                    End If 'If Not taskRunnerCore.LibrarySettingsSet Is Nothing Then
                Else
                    ' Written when the statistics file was missing or failed to read. It follows
                    ' the error row in the second case.
                    loader.AddRow(New Object() {ComponentBaseName.NoTaskResultsFound}, False)
                End If
                ' For the grid this resets the row count; for the save handler it sends the
                ' collected rows to the sheet in one Update.
                loader.OnEndPage()
                ' Skipped when an exception reaches the outer Catch, but OnEnd still runs in the
                ' Finally.
                Me.processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, 100)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.BuildViewForListTaskReportException, ex.Message)
            Finally
                taskRunnerCore = Nothing
                ' OnEnd runs even after a failure. For the grid it releases the redraw lock taken
                ' by OnPrepare.
                loader.OnEnd()
            End Try
        End Sub

        ''' <summary>
        ''' Lists each export pair's source and destination settings side by side: first the library
        ''' options, then content types and columns by name. Pairs come from ExportLibraryPair, and
        ''' only pairs whose two names are both found in the Library table are shown.
        ''' </summary>
        Private Sub LoadMigrationSettings(ByVal loader As IActivityHandler)
            ' Loaded from the same log folder as the statistics page; the statistics file is read
            ' only to decide whether there are results to show.
            Dim taskRunnerCore As TaskRunnerCore = Nothing
            Dim isListTaskReportExists As Boolean = False

            Try
                loader.OnPrepare()
                Try
                    taskRunnerCore = New TaskRunnerCore()
                    Dim listTaskReportPath As String = Me.ActivityLogPath & FileNameBase.ListItemsProcessCount
                    If System.IO.File.Exists(listTaskReportPath) Then
                        taskRunnerCore.ListItemProcessCountSet.ReadXml(listTaskReportPath)
                        ' As on the statistics page, the statistics file must exist for anything
                        ' but the not-found row to be written.
                        isListTaskReportExists = True
                    End If
                    Dim ActiveListsFileName As String = Me.ActivityLogPath & FileNameBase.LibrarySettings
                    If System.IO.File.Exists(ActiveListsFileName) Then
                        ' The export pairs, libraries, content types and columns all come from
                        ' this one file.
                        taskRunnerCore.LibrarySettingsSet.ReadXml(ActiveListsFileName)
                    End If
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.BuildViewForTaskSettingsException, ex.Message)
                    ' The message row is a one-value header row, so only the Name cell is filled.
                    loader.AddRow(New Object() {ex.Message}, True)
                End Try
                If isListTaskReportExists Then
                    If Not taskRunnerCore.LibrarySettingsSet Is Nothing Then
                        ' Each export pair names a source library and a destination library by
                        ' name.
                        Dim exportLibraryTable As LibrarySettings.ExportLibraryPairDataTable = taskRunnerCore.LibrarySettingsSet.ExportLibraryPair
                        Dim exportLibraryCount As Integer = exportLibraryTable.Rows.Count
                        Dim libraryTable As LibrarySettings.LibraryDataTable = taskRunnerCore.LibrarySettingsSet.Library
                        Dim contentTypeTable As LibrarySettings.ContentTypeDataTable = taskRunnerCore.LibrarySettingsSet.ContentType
                        Dim libraryColumnTable As LibrarySettings.LibraryColumnDataTable = taskRunnerCore.LibrarySettingsSet.LibraryColumn
                        ' Overwritten from ExportIndex for each pair shown, so this starting value
                        ' never reaches a row.
                        Dim ExportedLibraryCount As Integer = 1
                        For Each rowExportLibraryPair As LibrarySettings.ExportLibraryPairRow In exportLibraryTable.Rows
                            Dim exportLibraryIndex As Integer = rowExportLibraryPair.ExportIndex
                            Dim sourceLibraryName As String = rowExportLibraryPair.SourceName
                            Dim destinationLibraryName As String = rowExportLibraryPair.DestinationName
                            ' Rows.Find looks the name up by the Library table's primary key and
                            ' returns Nothing when the name is absent. A pair with either side
                            ' missing is skipped without writing a row.
                            Dim sourceLibraryRow As LibrarySettings.LibraryRow = DirectCast(libraryTable.Rows.Find(sourceLibraryName), LibrarySettings.LibraryRow)
                            Dim destinationLibraryRow As LibrarySettings.LibraryRow = DirectCast(libraryTable.Rows.Find(destinationLibraryName), LibrarySettings.LibraryRow)
                            If Not sourceLibraryRow Is Nothing AndAlso Not destinationLibraryRow Is Nothing Then
                                ' The title number comes from ExportIndex, not from the loop
                                ' position, so skipped pairs leave gaps: indexes 0 and 2 show as 1
                                ' and 3.
                                ExportedLibraryCount = exportLibraryIndex + 1
                                ' Title row: number and suffix, source name and destination name,
                                ' in bold.
                                loader.AddRow(New Object() {CStr(ExportedLibraryCount) & ComponentBaseName.ExportLibraryTitle, sourceLibraryName, destinationLibraryName}, True)
                                ' Each option row compares one Library flag for both sides as the
                                ' Yes or No text.
                                loader.AddRow(New Object() {ComponentBaseName.ContentApprovalName, SayYesOrNo(sourceLibraryRow.RequiresContentApproval), SayYesOrNo(destinationLibraryRow.RequiresContentApproval)}, False)
                                loader.AddRow(New Object() {ComponentBaseName.CheckOutOptionName, SayYesOrNo(sourceLibraryRow.RequiresCheckOut), SayYesOrNo(destinationLibraryRow.RequiresCheckOut)}, False)
                                loader.AddRow(New Object() {ComponentBaseName.VersionControlOptionName, SayYesOrNo(sourceLibraryRow.EnableVersioning), SayYesOrNo(destinationLibraryRow.EnableVersioning)}, False)
                                loader.AddRow(New Object() {ComponentBaseName.MinorVersionControlOptionName, SayYesOrNo(sourceLibraryRow.EnableMinorVersioning), SayYesOrNo(destinationLibraryRow.EnableMinorVersioning)}, False)
                                ' Both lists are sorted by name, so rows pair up by position in
                                ' name order, not by matching names.
                                Dim contentTypeSourceRows As DataRow() = contentTypeTable.Select(ComponentBaseName.TargetListQueryFilter & Pelvera.Windows.Application.Text.StringFormat.Quotes(sourceLibraryRow.Name), ComponentBaseName.NameFieldName)
                                Dim contentTypeDestinationRows As DataRow() = contentTypeTable.Select(ComponentBaseName.TargetListQueryFilter & Pelvera.Windows.Application.Text.StringFormat.Quotes(destinationLibraryRow.Name), ComponentBaseName.NameFieldName)
                                ' Nothing is written for content types when neither side has any.
                                If contentTypeSourceRows.LongLength > 0 Or contentTypeDestinationRows.LongLength > 0 Then
                                    Dim contentTypeSourceRowCount As Long = contentTypeSourceRows.LongLength
                                    Dim contentTypeDestinationRowCount As Long = contentTypeDestinationRows.LongLength
                                    Dim contentTypeSourceRow, contentTypeDestinationRow As LibrarySettings.ContentTypeRow
                                    Try
                                        ' Header row for the content type block; both value cells
                                        ' show the Name field's caption.
                                        loader.AddRow(New Object() {ComponentBaseName.ContentTypeTitle, ComponentBaseName.NameFieldName, ComponentBaseName.NameFieldName}, True)
                                        Dim contentTypeSource, contentTypeDestination As String
                                        ' The loop runs to the length of the longer list, and the
                                        ' shorter side's cells are left empty. Three source and
                                        ' five destination content types give five rows, the last
                                        ' two with an empty source cell.
                                        For contentTypeCount As Integer = 0 To CInt(Math.Max(contentTypeSourceRowCount, contentTypeDestinationRowCount) - 1)
                                            contentTypeSource = String.Empty
                                            contentTypeSourceRow = Nothing
                                            contentTypeDestination = String.Empty
                                            contentTypeDestinationRow = Nothing
                                            If contentTypeCount < contentTypeSourceRowCount Then
                                                ' Source cell filled only while its list still has
                                                ' rows.
                                                contentTypeSourceRow = DirectCast(contentTypeSourceRows(contentTypeCount), LibrarySettings.ContentTypeRow)
                                            End If
                                            If contentTypeCount < contentTypeDestinationRowCount Then
                                                contentTypeDestinationRow = DirectCast(contentTypeDestinationRows(contentTypeCount), LibrarySettings.ContentTypeRow)
                                            End If
                                            If Not contentTypeSourceRow Is Nothing Then
                                                ' CStr fails on a null Name; the Catch then logs it
                                                ' and writes an error row in bold.
                                                contentTypeSource = CStr(contentTypeSourceRow.Item(ComponentBaseName.NameFieldName))
                                            End If
                                            If Not contentTypeDestinationRow Is Nothing Then
                                                contentTypeDestination = CStr(contentTypeDestinationRow.Item(ComponentBaseName.NameFieldName))
                                            End If
                                            ' Content type rows leave the first cell empty, so
                                            ' they read as indented under the header.
                                            loader.AddRow(New Object() {String.Empty, contentTypeSource, contentTypeDestination}, False)
                                        Next
                                    Catch ex As Exception
                                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.BuildViewForTaskSettingsException, ComponentBaseName.ContentTypeSettingsException, ex.Message)
                                        ' A failure stops the block but keeps the rows already
                                        ' written, followed by this bold row with the message.
                                        loader.AddRow(New Object() {ComponentBaseName.ContentTypeSettingsException, ex.Message}, True)
                                    Finally
                                        contentTypeSourceRow = Nothing
                                        contentTypeDestinationRow = Nothing
                                    End Try
                                End If
                                ' Released before the column block, which runs whether or not
                                ' content types were written.
                                contentTypeSourceRows = Nothing
                                contentTypeDestinationRows = Nothing
                                Dim sourceColumnRows As DataRow()
                                Dim destinationColumnRows As DataRow()
                                'Column 
                                sourceColumnRows = libraryColumnTable.Select(ComponentBaseName.TargetListQueryFilter & Pelvera.Windows.Application.Text.StringFormat.Quotes(sourceLibraryRow.Name), ComponentBaseName.NameFieldName)
                                destinationColumnRows = libraryColumnTable.Select(ComponentBaseName.TargetListQueryFilter & Pelvera.Windows.Application.Text.StringFormat.Quotes(destinationLibraryRow.Name), ComponentBaseName.NameFieldName)
                                ' Columns are paired by position in name order, up to the longer
                                ' list, in the same way as content types.
                                If sourceColumnRows.LongLength > 0 Or destinationColumnRows.LongLength > 0 Then
                                    Dim colSourceCount As Long = sourceColumnRows.LongLength
                                    Dim colDestinationCount As Long = destinationColumnRows.LongLength
                                    Dim sourceColumnRow, destinationColumnRow As LibrarySettings.LibraryColumnRow
                                    Try
                                        ' Header row for the column block; both value cells carry
                                        ' the column-name caption.
                                        loader.AddRow(New Object() {ComponentBaseName.ColumnsHeader, ComponentBaseName.ColumnNameCaption, ComponentBaseName.ColumnNameCaption}, True)
                                        Dim sourceColumnText, destinationColumnText As String
                                        For columnCount As Integer = 0 To CInt(Math.Max(colSourceCount, colDestinationCount) - 1)
                                            sourceColumnText = String.Empty
                                            sourceColumnRow = Nothing
                                            destinationColumnText = String.Empty
                                            destinationColumnRow = Nothing
                                            If columnCount < colSourceCount Then
                                                sourceColumnRow = DirectCast(sourceColumnRows(columnCount), LibrarySettings.LibraryColumnRow)
                                            End If
                                            If columnCount < colDestinationCount Then
                                                destinationColumnRow = DirectCast(destinationColumnRows(columnCount), LibrarySettings.LibraryColumnRow)
                                            End If
                                            If Not sourceColumnRow Is Nothing Then
                                                ' Each cell reads name, separator, column type and
                                                ' suffix.
                                                sourceColumnText = sourceColumnRow.Item(ComponentBaseName.NameFieldName) & ComponentBaseName.ColumnNameTypeSeparator & sourceColumnRow.Item(ComponentBaseName.ColumnTypeColumnName) & ComponentBaseName.ColumnNameTypeSuffix
                                            End If
                                            If Not destinationColumnRow Is Nothing Then
                                                destinationColumnText = destinationColumnRow.Item(ComponentBaseName.NameFieldName) & ComponentBaseName.ColumnNameTypeSeparator & destinationColumnRow.Item(ComponentBaseName.ColumnTypeColumnName) & ComponentBaseName.ColumnNameTypeSuffix
                                            End If
                                            ' Column rows leave the first cell empty, like the
                                            ' content type rows.
                                            loader.AddRow(New Object() {String.Empty, sourceColumnText, destinationColumnText}, False)
                                        Next
                                    Catch ex As Exception
                                        ' Unlike the content type block, a failure here is only
                                        ' logged; no message row is added.
                                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.BuildViewForTaskSettingsException, ComponentBaseName.ColumnSettingsException, ex.Message)
                                    Finally
                                        sourceColumnRow = Nothing
                                        destinationColumnRow = Nothing
                                    End Try
                                End If
                                sourceColumnRows = Nothing
                                destinationColumnRows = Nothing
                            End If
                        Next
                    End If
                Else
                    ' Unlike the statistics page, the not-found row here is bold.
                    loader.AddRow(New Object() {ComponentBaseName.NoTaskResultsFound}, True)
                End If
                ' For the settings save handler this sends all collected rows to the sheet in one
                ' Update.
                loader.OnEndPage()
                Me.processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, 100)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.BuildViewForTaskSettingsException, ex.Message)
            Finally
                taskRunnerCore = Nothing
                ' Runs after any failure too, so the grid's redraw lock is always released.
                loader.OnEnd()
            End Try
        End Sub

        ''' <summary>
        ''' Builds the summary page: run details, then each export pair with its external content
        ''' types and associated fields, then the site mapping. The results sheet in SaveResult is
        ''' filled through this method too.
        ''' </summary>
        Private Sub LoadTaskResults(ByVal loader As IActivityHandler)
            ' Reads three files; the statistics file alone decides between results and the
            ' not-found row.
            Dim taskRunnerCore As TaskRunnerCore = Nothing
            Dim isListTaskReportExists As Boolean = False
            Try
                loader.OnPrepare()
                Try
                    taskRunnerCore = New TaskRunnerCore()
                    Dim listTaskReportPath As String = Me.ActivityLogPath & FileNameBase.ListItemsProcessCount
                    If System.IO.File.Exists(listTaskReportPath) Then
                        taskRunnerCore.ListItemProcessCountSet.ReadXml(listTaskReportPath)
                        isListTaskReportExists = True
                    End If
                    Dim ActiveListsFileName As String = Me.ActivityLogPath & FileNameBase.LibrarySettings
                    If System.IO.File.Exists(ActiveListsFileName) Then
                        taskRunnerCore.LibrarySettingsSet.ReadXml(ActiveListsFileName)
                    End If
                    Dim mappingFileName As String = Me.ActivityLogPath & FileNameBase.SiteMappingFile
                    If System.IO.File.Exists(mappingFileName) Then
                        ' The mapping file is optional. Without it the mapping data set has no
                        ' tables, and the site-mapping block below fails after writing its title.
                        taskRunnerCore.MappingDataSet.ReadXml(mappingFileName)
                    End If
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.BuildViewForTaskResultException, ex.Message)
                    ' A read failure shows as a bold one-value row. Reading continues only if the
                    ' statistics file itself was read.
                    loader.AddRow(New Object() {ex.Message}, True)
                End Try

                If isListTaskReportExists Then
                    Dim listProcessStatisticsTable As ExportProcessResult.ListProcessStatisticsDataTable
                    Dim taskProcessDetailsTable As ExportProcessResult.TaskProcessDetailsDataTable
                    Dim taskProcessDetailsRow As ExportProcessResult.TaskProcessDetailsRow = Nothing

                    listProcessStatisticsTable = taskRunnerCore.ListItemProcessCountSet.ListProcessStatistics
                    taskProcessDetailsTable = taskRunnerCore.ListItemProcessCountSet.TaskProcessDetails
                    taskProcessDetailsRow = Nothing
                    ' The run-details block is written only when TaskProcessDetails holds exactly
                    ' one row.
                    If taskProcessDetailsTable.Rows.Count = 1 Then
                        taskProcessDetailsRow = taskProcessDetailsTable.Rows(0)
                        If Not taskProcessDetailsRow Is Nothing Then
                            ' Read before the metadata check, but only shown when the metadata
                            ' file counts as present.
                            Dim doesContainExtractionError As Boolean = taskProcessDetailsRow.DoesContainExtractionError
                            ' Read but not written to any row on this page.
                            Dim totalTaskError As Integer = taskProcessDetailsRow.TotalTaskErrorCount
                            Dim doesMetadataFileExist As String = String.Empty
                            ' Typed rows throw on reading a null column, so each nullable field is
                            ' checked through its Is...Null method first.
                            If Not taskProcessDetailsRow.IsDoesMetadataFileExistNull Then
                                doesMetadataFileExist = taskProcessDetailsRow.DoesMetadataFileExist
                            End If
                            ' The metadata file counts as present only when the stored text equals
                            ' the Yes text. A null field gives an empty string and so counts as
                            ' absent.
                            Dim isImportFileExists As Boolean = IIf(doesMetadataFileExist = Pelvera.Windows.Application.Text.Yes, True, False)
                            ' Summary block: a bold title, a bold field and value header, then one
                            ' row per field.
                            loader.AddRow(New Object() {ComponentBaseName.SummaryHeader}, True)
                            ' Three values: an empty first cell, then the field caption and the
                            ' value caption.
                            loader.AddRow(New Object() {"", ComponentBaseName.FieldNameColumnCaption, ComponentBaseName.ValueColumnName}, True)
                            ' Null user names show as NotApplicableName.
                            Dim sourceDomainUserName As String = ComponentBaseName.NotApplicableName
                            Dim DestinationDomainUserName As String = ComponentBaseName.NotApplicableName
                            If Not taskProcessDetailsRow.IsSourceDomainUserNameNull Then
                                sourceDomainUserName = taskProcessDetailsRow.SourceDomainUserName
                            End If
                            If Not taskProcessDetailsRow.IsDestinationDomainUserNameNull Then
                                DestinationDomainUserName = taskProcessDetailsRow.DestinationDomainUserName
                            End If
                            ' Field rows leave the first cell empty and put the caption and value
                            ' in the next two cells.
                            loader.AddRow(New Object() {String.Empty, ComponentBaseName.SourceUsernameFieldName, sourceDomainUserName}, False)
                            loader.AddRow(New Object() {String.Empty, ComponentBaseName.DestinationUsernameFieldName, DestinationDomainUserName}, False)
                            ' The batch-file row appears only for the auto-run task type, compared
                            ' by exact equality.
                            If Me.TaskType = ComponentBaseName.AUTORUNTask Then
                                Dim doesBatchFileExist As String = String.Empty
                                If Not taskProcessDetailsRow.IsDoesBatchFileExistNull Then
                                    doesBatchFileExist = taskProcessDetailsRow.DoesBatchFileExist
                                End If
                                ' Shows the stored text as it is; a null field shows an empty
                                ' cell.
                                loader.AddRow(New Object() {String.Empty, ComponentBaseName.BatchFileNameFieldName, doesBatchFileExist}, False)
                            End If
                            ' The metadata row is always written, even when the stored text is
                            ' empty.
                            loader.AddRow(New Object() {String.Empty, ComponentBaseName.ImportMetadataFileFieldName, doesMetadataFileExist}, False)
                            ' The extraction-error and error-log rows are written only when the
                            ' metadata file is present.
                            If isImportFileExists Then
                                ' Reports SomeErrorName or NoErrorName from the extraction-error
                                ' flag.
                                loader.AddRow(New Object() {String.Empty, ComponentBaseName.ExtractionErrorFieldName, IIf(doesContainExtractionError, ComponentBaseName.SomeErrorName, ComponentBaseName.NoErrorName)}, False)
                                If doesContainExtractionError Then
                                    ' Link row: GridViewLoadHandler turns column 2, where the path
                                    ' sits, into the link cell, so double-click or Enter opens the
                                    ' error file. The header flag is ignored for link rows, and
                                    ' the save handlers ignore both flags.
                                    loader.AddRow(New Object() {String.Empty, ComponentBaseName.ErrorLogFieldName, Me.ActivityLogPath & FileNameBase.ErrorFile}, True, True)
                                Else
                                    ' Without extraction errors a plain row names NoErrorFileFound
                                    ' instead of a link.
                                    loader.AddRow(New Object() {String.Empty, ComponentBaseName.ErrorLogFieldName, ComponentBaseName.NoErrorFileFound}, False)
                                End If
                            End If
                            ' Spacer row of one empty value after the summary block.
                            loader.AddRow(New Object() {""}, False)
                        End If
                    End If
                    ' The export pairs are written whether or not the summary block was.
                    If Not taskRunnerCore.LibrarySettingsSet Is Nothing Then
                        Dim exportLibraryTable As LibrarySettings.ExportLibraryPairDataTable = taskRunnerCore.LibrarySettingsSet.ExportLibraryPair
                        Dim exportLibraryCount As Integer = exportLibraryTable.Rows.Count

                        Dim libraryTable As LibrarySettings.LibraryDataTable = taskRunnerCore.LibrarySettingsSet.Library
                        Dim contentTypeTable As LibrarySettings.ContentTypeDataTable = taskRunnerCore.LibrarySettingsSet.ContentType
                        Dim libraryColumnTable As LibrarySettings.LibraryColumnDataTable = taskRunnerCore.LibrarySettingsSet.LibraryColumn
                        Dim associatedFieldTable As LibrarySettings.AssociatedFieldDataTable = taskRunnerCore.LibrarySettingsSet.AssociatedField
                        Dim ListAssociatedGroupTable As LibrarySettings.ExternalContentTypeDataTable = taskRunnerCore.LibrarySettingsSet.ExternalContentType
                        ' Overwritten from ExportIndex for each pair shown, as in
                        ' LoadMigrationSettings.
                        Dim ExportedLibraryCount As Integer = 1

                        ' The title row is written only when at least one export pair exists.
                        If exportLibraryCount > 0 Then
                            ' Four values, one per summary column, so the bold title row has no
                            ' stray cells.
                            loader.AddRow(New Object() {ComponentBaseName.MigrationListTitle, String.Empty, String.Empty, String.Empty}, True)
                        End If

                        For Each rowExportLibraryPair As LibrarySettings.ExportLibraryPairRow In exportLibraryTable.Rows

                            Dim exportLibraryIndex As Integer = rowExportLibraryPair.ExportIndex
                            Dim sourceLibraryName As String = rowExportLibraryPair.SourceName
                            Dim destinationLibraryName As String = rowExportLibraryPair.DestinationName
                            ' Pairs are shown only when both names are found by the Library
                            ' table's primary key; others are skipped without a row.
                            Dim sourceLibraryRow As LibrarySettings.LibraryRow = DirectCast(libraryTable.Rows.Find(sourceLibraryName), LibrarySettings.LibraryRow)
                            Dim destinationLibraryRow As LibrarySettings.LibraryRow = DirectCast(libraryTable.Rows.Find(destinationLibraryName), LibrarySettings.LibraryRow)
                            If Not sourceLibraryRow Is Nothing AndAlso Not destinationLibraryRow Is Nothing Then
                                ExportedLibraryCount = exportLibraryIndex + 1
                                ' Title row per pair: number and suffix, both library names, and
                                ' the pair's remarks.
                                loader.AddRow(New Object() {CStr(ExportedLibraryCount) & ComponentBaseName.ListTitle, sourceLibraryName, destinationLibraryName, rowExportLibraryPair.Remarks}, True)
                                ' External content types and associated fields are keyed by the
                                ' pair's ExportIndex, while content types are keyed by library
                                ' name.
                                Dim sourceListAssociatedGroupRows As DataRow() = ListAssociatedGroupTable.Select(ComponentBaseName.TargetParentQueryFilter & Pelvera.Windows.Application.Text.StringFormat.Quotes(exportLibraryIndex), ComponentBaseName.NameFieldName)
                                ' Destination content types, used only to decide the status of
                                ' each external content type below.
                                Dim contentTypeDestinationRows As DataRow() = contentTypeTable.Select(ComponentBaseName.TargetListQueryFilter & Pelvera.Windows.Application.Text.StringFormat.Quotes(destinationLibraryRow.Name), ComponentBaseName.NameFieldName)
                                ' The header and status rows are written only when the pair has
                                ' external content types.
                                If sourceListAssociatedGroupRows.Length > 0 Then
                                    ' Holds the lowercased destination names for the membership
                                    ' test below.
                                    Dim contentTypeAdded As New List(Of String)
                                    loader.AddRow(New Object() {ComponentBaseName.ContentTypeTitle, ComponentBaseName.WEBTitle}, True)
                                    ' Column header: empty, name, migration status and reason.
                                    loader.AddRow(New Object() {String.Empty, ComponentBaseName.NameFieldName, ComponentBaseName.SiteMigrationStatusTitle, ComponentBaseName.ReasonTitle}, True)
                                    Dim contentTypeDestinationRow As LibrarySettings.ContentTypeRow
                                    ' Destination content type names are lowercased into a list,
                                    ' so the Yes/No check below ignores case.
                                    For Each contentTypeDestinationRow In contentTypeDestinationRows
                                        contentTypeAdded.Add(contentTypeDestinationRow.Name.ToLowerInvariant())
                                    Next

                                    For Each sourceGroupRow As LibrarySettings.ExternalContentTypeRow In sourceListAssociatedGroupRows
                                        Try
                                            ' Yes when a destination content type has the same
                                            ' name ignoring case, for example Invoices against
                                            ' invoices; otherwise the No text.
                                            Dim statusFlag As String = CStr(IIf(contentTypeAdded.Contains(sourceGroupRow.Name.ToLowerInvariant()), Pelvera.Windows.Application.Text.Yes, Pelvera.Windows.Application.Text.No))
                                            Dim sourceType As String = ""
                                            ' Type codes 0, 1 and 2 map to the three site types.
                                            ' Any other code leaves the reason cell empty.
                                            Select Case sourceGroupRow.Type
                                                Case 0
                                                    sourceType = ComponentBaseName.SharePointSiteType
                                                Case 1
                                                    sourceType = ComponentBaseName.YammerSiteType
                                                Case 2
                                                    sourceType = ComponentBaseName.OfficeSiteType
                                            End Select
                                            ' Row: empty first cell, the name, the status text and
                                            ' the site type text.
                                            loader.AddRow(New Object() {String.Empty, sourceGroupRow.Name, statusFlag, sourceType}, False)
                                        Catch ex As Exception
                                            ' A failing row is logged and left out; the other rows
                                            ' of the pair are still written.
                                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.BuildViewForTaskResultException, ex.Message)
                                        End Try
                                    Next
                                End If

                                ' The variable is reused for the associated fields, sorted by
                                ' AssociatedTypeName. Nothing is written when the pair has none.
                                sourceListAssociatedGroupRows = associatedFieldTable.Select(ComponentBaseName.TargetParentQueryFilter & Pelvera.Windows.Application.Text.StringFormat.Quotes(exportLibraryIndex), ComponentBaseName.AssociatedTypeName)
                                ' Associated fields come from the AssociatedField table keyed by
                                ' the same ExportIndex filter.
                                If sourceListAssociatedGroupRows.LongLength > 0 Then
                                    loader.AddRow(New Object() {ComponentBaseName.ColumnsHeader, ComponentBaseName.FieldGroupsTitle}, True)
                                    loader.AddRow(New Object() {String.Empty, ComponentBaseName.ColumnNameCaption, ComponentBaseName.ColumnNameCaption, ComponentBaseName.ReasonTitle}, True)
                                    ' Reset for each field row before use; a row that fails before
                                    ' assignment is logged and skipped.
                                    Dim sourceGroupRequired As Boolean = False
                                    Dim sourceGroupType As ProcessManagement.SourceType = ProcessManagement.SourceType.SharePointSource
                                    Dim destinationGroupName As String
                                    For Each sourceGroupRow As LibrarySettings.AssociatedFieldRow In sourceListAssociatedGroupRows
                                        Try
                                            ' Required adds MandatoryName after the destination
                                            ' text.
                                            sourceGroupRequired = sourceGroupRow.Required
                                            ' The stored SourceType number is converted to the
                                            ' ProcessManagement.SourceType enum; it only chooses
                                            ' which site type constant fills the reason cell.
                                            sourceGroupType = CType(sourceGroupRow.SourceType, ProcessManagement.SourceType)
                                            destinationGroupName = sourceGroupRow.Name
                                            ' A non-empty type is appended as separator, type and
                                            ' closing bracket. Required fields get MandatoryName
                                            ' after that.
                                            If sourceGroupRow.Type <> String.Empty Then
                                                destinationGroupName = destinationGroupName + ComponentBaseName.ColumnNameTypeSeparator + sourceGroupRow.Type + Pelvera.Windows.Application.Text.RightBracket
                                            End If
                                            ' The source cell reads column name, separator, column
                                            ' type and suffix. The destination cell is built
                                            ' above, and the fourth cell takes one of two
                                            ' site-type constants, chosen by whether the source
                                            ' type equals the enum member tested.
                                            loader.AddRow(New Object() {String.Empty, sourceGroupRow.SourceColumnName + ComponentBaseName.ColumnNameTypeSeparator + sourceGroupRow.SourceColumnType + ComponentBaseName.ColumnNameTypeSuffix, destinationGroupName & IIf(sourceGroupRequired, ComponentBaseName.MandatoryName, ""), IIf(sourceGroupType = ProcessManagement.SourceType.SharePointSource, ComponentBaseName.YammerSiteType, ComponentBaseName.OfficeSiteType)}, False)
                                        Catch ex As Exception
                                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.BuildViewForTaskResultException, ex.Message)
                                        End Try
                                    Next
                                End If
                            End If
                        Next
                    End If

                    ' This block runs even when no mapping file was read. Any failure here,
                    ' including a missing mapping table, is logged and keeps the rows already
                    ' added.
                    If Not taskRunnerCore.MappingDataSet Is Nothing Then
                        Try
                            ' DataSet.Tables returns Nothing for an unknown name, so with no
                            ' mapping file the title row below is still written before Rows.Count
                            ' fails.
                            Dim SiteMappingTable As DataTable = taskRunnerCore.MappingDataSet.Tables(FileNameBase.SiteMappingTable)
                            loader.AddRow(New Object() {ComponentBaseName.SiteMappingTitle, String.Empty, String.Empty, String.Empty}, True)
                            ' With an empty table, only the NoSiteMappingFound row follows the
                            ' title.
                            If SiteMappingTable.Rows.Count > 0 Then
                                ' Header row naming the source and destination site columns, with
                                ' empty first and last cells.
                                loader.AddRow(New Object() {String.Empty, ComponentBaseName.SourceSiteColumnName, ComponentBaseName.DestinationSiteColumnName, String.Empty}, True)
                                Dim mappingRow As DataRow
                                For Each mappingRow In SiteMappingTable.Rows
                                    ' Each mapping row writes its source and destination site
                                    ' values read by column name.
                                    loader.AddRow(New Object() {String.Empty, mappingRow.Item(FileNameBase.SourceSiteColumn), mappingRow.Item(FileNameBase.DestinationSiteColumn), String.Empty}, False)
                                Next
                            Else
                                loader.AddRow(New Object() {String.Empty, ComponentBaseName.NoSiteMappingFound, String.Empty, String.Empty}, False)
                            End If
                        Catch ex As Exception
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.BuildViewForTaskResultSiteMappingException, ex.Message)
                        End Try
                    End If
                Else
                    ' The not-found row is bold, as on the settings page.
                    loader.AddRow(New Object() {ComponentBaseName.NoTaskResultsFound}, True)
                End If
                ' For the results save handler this is where the collected rows reach the sheet.
                loader.OnEndPage()
                Me.processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, 100)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.BuildViewForTaskResultException, ex.Message)
            Finally
                taskRunnerCore = Nothing
                ' Always runs, releasing the grid lock or doing nothing for the save handlers.
                loader.OnEnd()
            End Try
        End Sub

        ''' <summary>
        ''' Fills the detailed page, or the detail sheets when loader is a TaskDetailsSaveHandler.
        ''' The four flags are positional in the order error, warning, ignored, success.
        ''' ViewDetailedFilter_CheckedChanged passes its toolbar buttons in that order.
        ''' </summary>
        Private Sub LoadDetailedActivityLog(ByVal loader As IActivityHandler, Optional ByVal showErrorItems As Boolean = True, Optional ByVal showWarningItems As Boolean = True, Optional ByVal showIgnoredItems As Boolean = True, Optional ByVal showSuccessItems As Boolean = True)
            ' All of these start as Nothing. The Finally blocks check for Nothing, so a failure
            ' before any of them is set is safe to clean up.
            Dim cnActivity As OleDbConnection
            Dim cmdRowCount As OleDbCommand
            Dim rowCount As Long
            Dim cmdFilteredResult As OleDbCommand
            Dim drFilteredResult As OleDbDataReader
            ' Becomes True only after the filtered reader has been opened. It is the first
            ' condition of the reading branch below.
            Dim bFilteredResultsBeingRead As Boolean = False
            Dim strPageConnectionString As StringBuilder
            Dim pagedLogReaderRows As Long
            Dim filteredRowCount As Long
            ' The detailed log is opened with the provider constant JetOLEDBProvider, while the
            ' error, ignored and overwritten loaders use ExcelOLDBProvider.
            Dim defaultProvider As String = ComponentBaseName.JetOLEDBProvider
            Dim strSQLByCriteria As String = ""

            Try

                ' Connect to the embedded activity log file, which is a jet db
                strPageConnectionString = New System.Text.StringBuilder(FileInfoFetcher.GenerateConnectionString(Me.ActivityLogPath & FileNameBase.ErrorLog, defaultProvider))
                cnActivity = New OleDbConnection(strPageConnectionString.ToString)
                cnActivity.Open()

                rowCount = 0
                ' One command object is reused for the five counts by changing CommandText before
                ' each ExecuteScalar.
                cmdRowCount = New OleDbCommand
                cmdRowCount.Connection = cnActivity
                'Get the total row count
                cmdRowCount.CommandText = SQLText.GetDetailedCount
                ' This count does not depend on the show flags. It sizes the loader and caps the
                ' rows read, whichever categories are selected. The four counts below only feed
                ' the filter button captions, so each caption shows its category's count even
                ' while that category is hidden.
                rowCount = Convert.ToInt64(cmdRowCount.ExecuteScalar())

                'Modify the error menu item to show the no. of errors
                Dim errorCount As Long = 0
                cmdRowCount.CommandText = SQLText.GetDetailedErrorCount
                ' The error count feeds only the error toggle's caption.
                errorCount = Convert.ToInt64(cmdRowCount.ExecuteScalar())

                'Modify the warning menu item to show the no. of warnings
                Dim warningCount As Long = 0
                cmdRowCount.CommandText = SQLText.GetDetailedWarningCount
                ' The warning count feeds only the warning toggle's caption.
                warningCount = Convert.ToInt64(cmdRowCount.ExecuteScalar())

                'Modify the ignored menu item to show the no. of ignored
                Dim ignoredCount As Long = 0
                cmdRowCount.CommandText = SQLText.GetDetailedIgnoredCount
                ' The ignored count feeds only the ignored toggle's caption.
                ignoredCount = Convert.ToInt64(cmdRowCount.ExecuteScalar())

                'Modify the Success menu item to show the no. of Success
                Dim successCount As Long = 0
                cmdRowCount.CommandText = SQLText.GetDetailedSuccessCount
                ' The success count feeds only the success toggle's caption.
                successCount = Convert.ToInt64(cmdRowCount.ExecuteScalar())

                'Update the main page filter tool strip button text
                Me._detailedErrorActivityFilterToolStripButton.Text = errorCount & ComponentBaseName.SingleErrorTextFilter
                Me._detailedIgnoredActivityFilterToolStripButton.Text = ignoredCount & ComponentBaseName.SingleIgnoredFilterText
                Me._detailedWarningActivityFilterToolStripButton.Text = warningCount & ComponentBaseName.SingleWarningTextFilter
                Me._detailedSuccessActivityFilterToolStripButton.Text = successCount & ComponentBaseName.SingleSuccessTestFilter
                'Create filtered result set

                ' Read the log table into a reader
                Dim strSQLWarnings As String = String.Empty
                Dim strSQLErrors As String = String.Empty
                Dim strSQLIgnored As String = String.Empty
                Dim strSQLSuccess As String = String.Empty

                ' Each flag chooses whether its category's statement joins the union built below.
                If showWarningItems Then
                    strSQLWarnings = SQLText.DisplayDetailActivityWarningLog
                Else
                    strSQLWarnings = ""
                End If

                If showErrorItems Then
                    strSQLErrors = SQLText.DisplayDetailActivitySuitableErrorLog
                Else
                    strSQLErrors = ""
                End If

                If showIgnoredItems Then
                    strSQLIgnored = SQLText.DisplayDetailActivityIgnoredLog
                Else
                    strSQLIgnored = ""
                End If

                If showSuccessItems Then
                    strSQLSuccess = SQLText.DisplayDetailActivitySuccessLog
                Else
                    strSQLSuccess = ""
                End If

                ' The statement starts from SelectAlterUnionSQL. Each enabled category is appended
                ' after UnionSQL, in the fixed order warnings, errors, ignored, success. With all
                ' four flags False, only the base statement runs.
                strSQLByCriteria = SQLText.SelectAlterUnionSQL

                If Not String.IsNullOrEmpty(strSQLWarnings) Then
                    strSQLByCriteria += SQLText.UnionSQL & strSQLWarnings
                End If

                If Not String.IsNullOrEmpty(strSQLErrors) Then
                    strSQLByCriteria += SQLText.UnionSQL & strSQLErrors
                End If

                If Not String.IsNullOrEmpty(strSQLIgnored) Then
                    strSQLByCriteria += SQLText.UnionSQL & strSQLIgnored
                End If

                If Not String.IsNullOrEmpty(strSQLSuccess) Then
                    strSQLByCriteria += SQLText.UnionSQL & strSQLSuccess
                End If

                ' The union text runs as one command on the same connection as the counts.
                cmdFilteredResult = New OleDbCommand(strSQLByCriteria, cnActivity)
                ' The reader stays open past this Try and is read by the loop below; the last
                ' Finally closes it.
                drFilteredResult = cmdFilteredResult.ExecuteReader()
                bFilteredResultsBeingRead = True

            Catch ex As Exception
                ' A failure anywhere above leaves bFilteredResultsBeingRead False. rowCount keeps
                ' whatever was counted before the failure.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.LoadDetailActivityLOgException, FileNameBase.ERRGetListCreationCount, ex.Message)
            Finally
                ' Only the commands are disposed here; the connection and reader stay open for
                ' reading.
                If Not cmdRowCount Is Nothing Then
                    cmdRowCount.Dispose()
                    cmdRowCount = Nothing
                End If
                If Not cmdFilteredResult Is Nothing Then
                    cmdFilteredResult.Dispose()
                    cmdFilteredResult = Nothing
                End If
            End Try

            ' Initialize hides the tips button, but while the button is checked the tips browser
            ' is shown for this load.
            If Me._detailedResolutionTipActivityFilterToolStripButton.Checked Then
                ' Runs on the workbook export as well, because the check reads only the button.
                Me._detailedActivityResolutionTipBrowser.Visible = True
            End If

            ' Rows read so far, either in the current page or in the single grid pass.
            pagedLogReaderRows = 0
            ' The grid pass stops at this count even if the reader has more rows; the paged path
            ' replaces it with each page's size.
            filteredRowCount = rowCount
            Try
                ' Set before OnPrepare. The save handlers page from it, and the grid handler
                ' stores it as its page size.
                loader.TotalRowCount = rowCount

                ' For the grid this clears the rows and locks redraw; the detail save handler does
                ' nothing here.
                loader.OnPrepare()
                ' Cancel is possible only while rows are read. Each row checks IsCancelRequested.
                Me.processStatusUpdater.CanCancel = True

                ' If opening, counting or querying failed above, the failure is only logged and
                ' the page shows the not-found row. A total of zero gives the same row.
                If bFilteredResultsBeingRead And filteredRowCount > 0 And Not drFilteredResult Is Nothing Then

                    ' Only the workbook export takes this branch. Each pass of the outer loop
                    ' below calls OnBeginPage, which creates a new sheet and takes up to 65535
                    ' rows off TotalRowCount. The loop ends when that count is used up, when a
                    ' read fails, or on cancel. The on-screen grid gets a single unpaged pass in
                    ' the Else branch.
                    If TypeOf (loader) Is TaskDetailsSaveHandler Then
                        'List Log
                        While (loader.TotalRowCount > 0 And bFilteredResultsBeingRead)
                            Try
                                ' Creates the next sheet and takes this page's size off the
                                ' remaining count.
                                loader.OnBeginPage()
                                pagedLogReaderRows = 0
                                ' Page size from the handler: 65535 for full pages and the
                                ' remainder for the last.
                                filteredRowCount = loader.PageRowCount
                                While pagedLogReaderRows < filteredRowCount AndAlso drFilteredResult.Read()
                                    ' The three sizes are parsed from the reader; only the
                                    ' compression value is written to the row.
                                    Dim estimatedSizeExported As Double = 0
                                    Dim sizeOfExportedItems As Double = 0
                                    Dim compressionPercentage As Double = 0
                                    If drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName) IsNot DBNull.Value Then
                                        Double.TryParse(drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName), estimatedSizeExported)
                                    End If
                                    If drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName) IsNot DBNull.Value Then
                                        Double.TryParse(drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName), sizeOfExportedItems)
                                    End If
                                    ' A null or unparsable compression value leaves
                                    ' compressionPercentage at 0, and 0 is what the row shows.
                                    If drFilteredResult(ComponentBaseName.CompressionPercentage) IsNot DBNull.Value Then
                                        ' TryParse sets the value to 0 when parsing fails, so a
                                        ' bad compression value shows as 0.
                                        Double.TryParse(drFilteredResult(ComponentBaseName.CompressionPercentage), compressionPercentage)
                                    End If
                                    ' The workbook row has twelve values, without the leading
                                    ' TargetType copy and without the status flag, so rows in the
                                    ' sheet are never coloured. AddRow(DataTable) assigns the
                                    ' values by position, so they must stay in step with the
                                    ' columns of the sheet created from DetailReportColumns.
                                    loader.AddRow(New Object() {IIf(drFilteredResult(ComponentBaseName.SourceColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceTypeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceTypeColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceLibraryColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceLibraryColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationTypeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationTypeColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationPathColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationPathColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName) Is DBNull.Value, ComponentBaseName.DefaultSize, drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName)), compressionPercentage.ToString(DateTimeUtility.DateDecimalValue), IIf(drFilteredResult(ComponentBaseName.ResultColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.ResultColumnName)), IIf(drFilteredResult(ComponentBaseName.RemarksColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.RemarksColumnName)), IIf(drFilteredResult(ComponentBaseName.StartTimeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.StartTimeColumnName))}, False)

                                    'Increment the no of rows sent so far
                                    pagedLogReaderRows += 1
                                    ' The percentage is per page, so it restarts for each sheet.
                                    ' 200 rows read of a 65535-row page rounds to 0.
                                    Me.processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, CInt((pagedLogReaderRows / filteredRowCount) * 100))
                                    If Me.processStatusUpdater.IsCancelRequested Then
                                        Exit While
                                    End If
                                End While 'pagedLogReaderRows < filterRowCount

                                'Exception occurred
                            Catch ex As Exception
                                bFilteredResultsBeingRead = False
                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.LoadDetailActivityLOgException, FileNameBase.ERRQueryingActivity, ex.Message)
                                ' The message box is owned by the status window and uses the
                                ' loader's process text as its caption.
                                System.Windows.Forms.MessageBox.Show(Me.processStatusUpdater.UpdaterUI, ex.Message, loader.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Finally
                                ' This also runs after a failure or a cancel. The rows already
                                ' gathered for this page are still inserted into its sheet, and
                                ' the page connection is closed.
                                loader.OnEndPage()
                            End Try

                            ' Exit While inside the row loop leaves only that loop. Without this
                            ' check a cancelled export would keep opening new sheets, each holding
                            ' one row, until TotalRowCount ran out.
                            If Me.processStatusUpdater.IsCancelRequested Then
                                Exit While
                            End If
                        End While 'loader.TotalRowCount > 0 And bFilteredResultsBeingRead
                    Else
                        ' Grid path: one pass without paging, bounded by the total from
                        ' GetDetailedCount. Progress is measured against that total, so with some
                        ' categories hidden it can stay below 100 until the final update after the
                        ' loop.
                        While pagedLogReaderRows < filteredRowCount AndAlso drFilteredResult.Read()
                            ' Parsed the same way as in the workbook path; only compression
                            ' reaches the row.
                            Dim estimatedSizeExported As Double = 0
                            Dim sizeOfExportedItems As Double = 0
                            Dim compressionPercentage As Double = 0
                            ' Starts at 0, so rows without a status column value are drawn
                            ' normally.
                            Dim rowStatus As Integer
                            If drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName) IsNot DBNull.Value Then
                                Double.TryParse(drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName), estimatedSizeExported)
                            End If
                            If drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName) IsNot DBNull.Value Then
                                Double.TryParse(drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName), sizeOfExportedItems)
                            End If
                            If drFilteredResult(ComponentBaseName.CompressionPercentage) IsNot DBNull.Value Then
                                Double.TryParse(drFilteredResult(ComponentBaseName.CompressionPercentage), compressionPercentage)
                            End If
                            If drFilteredResult(ComponentBaseName.StatusColumnName) IsNot DBNull.Value Then
                                ' A null or unparsable status leaves rowStatus at 0, so the row is
                                ' not flagged as an error.
                                Integer.TryParse(drFilteredResult(ComponentBaseName.StatusColumnName), rowStatus)
                            End If
                            ' The destination value goes into both the first column (TargetType)
                            ' and the GroupBy column. The group-by combo shows one of these and
                            ' hides the other, so either view carries the value. Positions follow
                            ' the thirteen columns added in Initialize. A null source size shows
                            ' DefaultSize and a null destination size shows empty. A status of -5
                            ' is passed as isError, which paints the row red.
                            loader.AddRow(New Object() {IIf(drFilteredResult(ComponentBaseName.DestinationColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceTypeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceTypeColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceLibraryColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceLibraryColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationTypeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationTypeColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationPathColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationPathColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName) Is DBNull.Value, ComponentBaseName.DefaultSize, drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName)), compressionPercentage.ToString(DateTimeUtility.DateDecimalValue), IIf(drFilteredResult(ComponentBaseName.ResultColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.ResultColumnName)), IIf(drFilteredResult(ComponentBaseName.RemarksColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.RemarksColumnName)), IIf(drFilteredResult(ComponentBaseName.StartTimeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.StartTimeColumnName))}, False, False, rowStatus = -5)

                            'Increment the no of rows sent so far
                            pagedLogReaderRows += 1
                            ' Progress is measured against the GetDetailedCount total, which
                            ' includes hidden categories.
                            Me.processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, CInt((pagedLogReaderRows / filteredRowCount) * 100))
                            ' Cancel ends the grid pass; the rows already added stay in the grid.
                            If Me.processStatusUpdater.IsCancelRequested Then
                                Exit While
                            End If
                        End While 'pagedLogReaderRows < filterRowCount
                    End If
                Else
                    ' Two values put the message in the Source cell. In the workbook export no
                    ' sheet is open at this point, so the save handler's AddRow drops the row.
                    loader.AddRow(New Object() {"", ComponentBaseName.NoDetailActivityFound}, False)
                End If

                ' Reported after both paths, so progress ends at 100 even when the grid pass
                ' stopped early.
                Me.processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, 100)
                ' For the grid this releases the redraw lock; the detail save handler does
                ' nothing.
                loader.OnEnd()
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.LoadDetailActivityLOgException, ComponentBaseName.QueryDetailActivityLogFailedException, FileNameBase.QueryingActivity, ex.Message)
                ' Exit Sub still runs the Finally, which closes the reader and the connection.
                Exit Sub
            Finally
                ' OnEnd sits inside the Try and is skipped when an exception is thrown. The window
                ' lock is therefore also released here.
                GridView.LockWindowUpdate(System.IntPtr.Zero)

                ' The reader is closed before the connection that serves it.
                If Not drFilteredResult Is Nothing Then
                    If Not drFilteredResult.IsClosed Then
                        drFilteredResult.Close()
                    End If
                    drFilteredResult = Nothing
                End If

                If Not cnActivity Is Nothing Then
                    ' The connection is closed only if it is not already closed, then disposed in
                    ' every case.
                    If Not cnActivity.State = ConnectionState.Closed Then
                        cnActivity.Close()
                    End If
                    cnActivity.Dispose()
                    cnActivity = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Fills the error page, or the error sheets when loader is a TaskErrorSaveHandler. The
        ''' flags are positional with warnings before errors, the reverse of
        ''' LoadDetailedActivityLog. ViewErroredFilter_CheckedChanged passes the warning button
        ''' first. With both flags False, SelectNothingInErrorLog is used.
        ''' </summary>
        Private Sub LoadErrorsActivityLog(ByVal loader As IActivityHandler, Optional ByVal showWarningItems As Boolean = True, Optional ByVal showErrorItems As Boolean = True)
            ' All start as Nothing, so the Finally checks work when opening fails early.
            Dim cnActivity As OleDbConnection
            Dim cmdRowCount As OleDbCommand
            Dim rowCount As Long
            Dim cmdFilteredResult As OleDbCommand
            Dim drFilteredResult As OleDbDataReader
            Dim bFilteredResultsBeingRead As Boolean = False
            Dim strPageConnectionString As StringBuilder
            Dim strRowSQL As String = ""
            ' The error log is opened with ExcelOLDBProvider and the GetErrorLog file name.
            Dim defaultProvider As String = ComponentBaseName.ExcelOLDBProvider
            Dim pagedLogReaderRows As Long
            Dim filteredRowCount As Long

            Try

                ' Connect to the embedded activity log file, which is a jet db
                strPageConnectionString = New System.Text.StringBuilder(FileInfoFetcher.GenerateConnectionString(Me.ActivityLogPath & FileNameBase.GetErrorLog, defaultProvider))
                cnActivity = New OleDbConnection(strPageConnectionString.ToString)
                cnActivity.Open()

                rowCount = 0
                ' One command serves the three counts, with CommandText changed each time.
                cmdRowCount = New OleDbCommand
                cmdRowCount.Connection = cnActivity
                'Get the total row count
                cmdRowCount.CommandText = SQLText.GetErrorLogCount
                ' This total does not depend on the two flags; it sizes the loader and caps the
                ' rows read. The error and warning counts below only set the toggle captions.
                rowCount = Convert.ToInt64(cmdRowCount.ExecuteScalar())

                'Modify the error menu item to show the no. of errors
                Dim errorCount As Long = 0
                ' The error count sets only the error toggle caption.
                cmdRowCount.CommandText = SQLText.GetErrorLogErrorCount
                errorCount = Convert.ToInt64(cmdRowCount.ExecuteScalar())

                'Modify the warning menu item to show the no. of warnings
                Dim warningCount As Long = 0
                ' The warning count sets only the warning toggle caption.
                cmdRowCount.CommandText = SQLText.GetErrorLogWarningCount
                warningCount = Convert.ToInt64(cmdRowCount.ExecuteScalar())

                'Update the main page filter tool strip button text
                Me._erroredActivityFilterToolStripButton.Text = errorCount & ComponentBaseName.SingleErrorTextFilter
                Me._erroredWarningActivityToolStripButton.Text = warningCount & ComponentBaseName.SingleWarningTextFilter
                'Create filtered result set

                ' Read the error table into a reader
                If showWarningItems And showErrorItems Then
                    ' Both flags on: every error log item.
                    strRowSQL = SQLText.SelectAllErrorLogItems
                ElseIf showWarningItems And Not showErrorItems Then
                    ' Warnings only.
                    strRowSQL = SQLText.SelectWarningErrorLogItems
                ElseIf Not showWarningItems And showErrorItems Then
                    ' Errors only.
                    strRowSQL = SQLText.SelectErrorLogItems
                ElseIf Not showWarningItems And Not showErrorItems Then
                    strRowSQL = SQLText.SelectNothingInErrorLog
                End If
                ' Exactly one of the four statements above is chosen, so strRowSQL is never left
                ' empty.
                cmdFilteredResult = New OleDbCommand(strRowSQL, cnActivity)
                drFilteredResult = cmdFilteredResult.ExecuteReader()
                bFilteredResultsBeingRead = True

            Catch ex As Exception
                ' A failure above leaves bFilteredResultsBeingRead False, so the page shows the
                ' NoErrorLogEntriesFound row and the failure is only logged.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.LoadErrorActivityLogException, FileNameBase.ERRGetListCreationCount, ex.Message)
            Finally
                ' Only the commands are disposed; the reader and the connection live on until the
                ' last Finally.
                If Not cmdRowCount Is Nothing Then
                    cmdRowCount.Dispose()
                    cmdRowCount = Nothing
                End If
                If Not cmdFilteredResult Is Nothing Then
                    cmdFilteredResult.Dispose()
                    cmdFilteredResult = Nothing
                End If
            End Try

            ' Rows read in the current page or in the single grid pass.
            pagedLogReaderRows = 0
            filteredRowCount = rowCount
            Try
                ' The save handler pages from this count; the grid handler treats it as the whole
                ' page.
                loader.TotalRowCount = rowCount

                ' For the grid this clears rows and locks redraw; the error save handler does
                ' nothing here.
                loader.OnPrepare()
                ' Lets the status window offer cancel while rows are being read.
                Me.processStatusUpdater.CanCancel = True

                ' With no reader, or a total of zero, only the not-found row is written.
                If bFilteredResultsBeingRead And filteredRowCount > 0 And Not drFilteredResult Is Nothing Then

                    ' Only TaskErrorSaveHandler takes this branch. Its OnBeginPage creates a sheet
                    ' and takes up to 65535 rows off TotalRowCount, so the outer loop below runs
                    ' once per sheet. It stops when the count is used up, a read fails or the user cancels.
                    If TypeOf (loader) Is TaskErrorSaveHandler Then
                        'List Log
                        While (loader.TotalRowCount > 0 And bFilteredResultsBeingRead)
                            Try
                                ' Creates the next sheet, named from the handler's base name and
                                ' page number, and takes this page off the remaining count.
                                loader.OnBeginPage()
                                pagedLogReaderRows = 0
                                ' Size of the page just opened: 65535 or the remainder.
                                filteredRowCount = loader.PageRowCount
                                While pagedLogReaderRows < filteredRowCount AndAlso drFilteredResult.Read()
                                    ' Both sizes are parsed, but the row below takes the raw
                                    ' values instead.
                                    Dim estimatedSizeExported As Double = 0
                                    Dim sizeOfExportedItems As Double = 0

                                    If drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName) IsNot DBNull.Value Then
                                        Double.TryParse(drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName), estimatedSizeExported)
                                    End If
                                    If drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName) IsNot DBNull.Value Then
                                        Double.TryParse(drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName), sizeOfExportedItems)
                                    End If

                                    ' The workbook row for the error sheets has eleven values,
                                    ' assigned by position to the columns created from
                                    ' ErrorLogReportColumns.
                                    loader.AddRow(New Object() {IIf(drFilteredResult(ComponentBaseName.SourceColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceTypeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceTypeColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceLibraryColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceLibraryColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationTypeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationTypeColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationPathColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationPathColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName) Is DBNull.Value, ComponentBaseName.DefaultSize, drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName)), IIf(drFilteredResult(ComponentBaseName.ResultColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.ResultColumnName)), IIf(drFilteredResult(ComponentBaseName.RemarksColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.RemarksColumnName)), IIf(drFilteredResult(ComponentBaseName.StartTimeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.StartTimeColumnName))}, False, False)
                                    'Increment the no of rows sent so far
                                    pagedLogReaderRows += 1
                                    ' Per-page progress; it restarts for each new sheet.
                                    Me.processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, CInt((pagedLogReaderRows / filteredRowCount) * 100))
                                    If Me.processStatusUpdater.IsCancelRequested Then
                                        ' Clearing the flag ends the outer loop once this page's
                                        ' rows have been inserted in the Finally.
                                        bFilteredResultsBeingRead = False
                                        Exit While
                                    End If
                                End While 'pagedLogReaderRows < filterRowCount

                                'Exception occurred
                            Catch ex As Exception
                                ' A failing page stops paging; the rows read before the failure
                                ' are still inserted by the Finally below.
                                bFilteredResultsBeingRead = False
                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.LoadErrorActivityLogException, FileNameBase.QueryingActivity, ex.Message)
                                System.Windows.Forms.MessageBox.Show(Me.processStatusUpdater.UpdaterUI, ex.Message, loader.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Finally
                                ' This also runs after a failure or a cancel, so the rows gathered
                                ' for this page are still written to its sheet.
                                loader.OnEndPage()
                            End Try
                        End While 'loader.TotalRowCount > 0 And bFilteredResultsBeingRead

                    Else

                        'List Log
                        While pagedLogReaderRows < filteredRowCount AndAlso drFilteredResult.Read()
                            ' Parsed sizes are not written; the row uses the raw values or
                            ' DefaultSize.
                            Dim estimatedSizeExported As Double = 0
                            Dim sizeOfExportedItems As Double = 0

                            If drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName) IsNot DBNull.Value Then
                                Double.TryParse(drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName), estimatedSizeExported)
                            End If
                            If drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName) IsNot DBNull.Value Then
                                Double.TryParse(drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName), sizeOfExportedItems)
                            End If

                            ' Twelve values matching the error grid built in Initialize. The
                            ' destination value again fills both TargetType and GroupBy. This page
                            ' has no compression column.
                            loader.AddRow(New Object() {IIf(drFilteredResult(ComponentBaseName.DestinationColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceTypeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceTypeColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceLibraryColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceLibraryColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationTypeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationTypeColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationPathColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationPathColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName) Is DBNull.Value, ComponentBaseName.DefaultSize, drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName)), IIf(drFilteredResult(ComponentBaseName.ResultColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.ResultColumnName)), IIf(drFilteredResult(ComponentBaseName.RemarksColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.RemarksColumnName)), IIf(drFilteredResult(ComponentBaseName.StartTimeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.StartTimeColumnName))}, False, False)

                            'Increment the no of rows sent so far
                            pagedLogReaderRows += 1
                            ' Progress against the total; it reaches 100 only through the update
                            ' after the branch.
                            Me.processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, CInt((pagedLogReaderRows / filteredRowCount) * 100))
                            ' Exits the grid pass after the current row; the rows already added
                            ' stay.
                            If Me.processStatusUpdater.IsCancelRequested Then
                                Exit While
                            End If
                        End While 'pagedLogReaderRows < filterRowCount

                    End If

                Else
                    ' In the workbook export no sheet has been opened yet, so this row is dropped
                    ' by the save handler's table check.
                    loader.AddRow(New Object() {"", ComponentBaseName.NoErrorLogEntriesFound}, False)
                End If
                ' Reported with the fixed ErroredActivityProcessText, not the loader's process
                ' text.
                Me.processStatusUpdater.OnProcessStatusUpdate(ComponentBaseName.ErroredActivityProcessText, 100)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.LoadErrorActivityLogException, FileNameBase.QueryingActivity, ex.Message)
            Finally

                ' Runs before the reader and connection are closed; for the grid it releases the
                ' redraw lock.
                loader.OnEnd()
                If Not drFilteredResult Is Nothing Then
                    If Not drFilteredResult.IsClosed Then
                        ' The reader is closed before its connection.
                        drFilteredResult.Close()
                    End If
                    drFilteredResult = Nothing
                End If

                If Not cnActivity Is Nothing Then
                    ' The connection is closed only if still open, then disposed in every case.
                    If Not cnActivity.State = ConnectionState.Closed Then
                        cnActivity.Close()
                    End If
                    cnActivity.Dispose()
                    cnActivity = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Writes the ignored-files rows of the activity log. Within this class, only the workbook
        ''' export in SaveResult calls it.
        ''' </summary>
        Private Sub LoadIgnoredFilesActivityLog(ByVal loader As IActivityHandler)
            ' All start as Nothing, so the Finally checks work when opening fails early.
            Dim cnActivity As OleDbConnection
            Dim cmdRowCount As OleDbCommand
            Dim rowCount As Long
            Dim cmdFilteredResult As OleDbCommand
            Dim drFilteredResult As OleDbDataReader
            Dim bFilteredResultsBeingRead As Boolean = False
            Dim strPageConnectionString As StringBuilder
            ' Opens the same ErrorLog file as the detailed loader, but with ExcelOLDBProvider.
            Dim defaultProvider As String = ComponentBaseName.ExcelOLDBProvider
            Dim pagedLogReaderRows As Long
            Dim filteredRowCount As Long

            Try

                ' Connect to the embedded activity log file, which is a jet db
                strPageConnectionString = New System.Text.StringBuilder(FileInfoFetcher.GenerateConnectionString(Me.ActivityLogPath & FileNameBase.ErrorLog, defaultProvider))
                cnActivity = New OleDbConnection(strPageConnectionString.ToString)
                cnActivity.Open()

                rowCount = 0
                cmdRowCount = New OleDbCommand
                cmdRowCount.Connection = cnActivity
                'Get the total row count
                cmdRowCount.CommandText = SQLText.GetIgnoredFilesCount
                rowCount = Convert.ToInt64(cmdRowCount.ExecuteScalar())

                'Create filtered result set

                ' Read the ignored items into a reader
                Dim strRowSQL As String = SQLText.ViewIgnoredItems
                cmdFilteredResult = New OleDbCommand(strRowSQL, cnActivity)
                drFilteredResult = cmdFilteredResult.ExecuteReader()
                bFilteredResultsBeingRead = True

            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.LoadIgnoredFilesActivityLogException, FileNameBase.ERRGetListCreationCount, ex.Message)
            Finally
                ' The commands are disposed here; the reader stays open for the loop.
                If Not cmdRowCount Is Nothing Then
                    cmdRowCount.Dispose()
                    cmdRowCount = Nothing
                End If
                If Not cmdFilteredResult Is Nothing Then
                    cmdFilteredResult.Dispose()
                    cmdFilteredResult = Nothing
                End If
            End Try

            ' Rows read in the current page.
            pagedLogReaderRows = 0
            filteredRowCount = rowCount
            Try
                ' Drives the paging loop: TaskErrorSaveHandler cuts it into sheets, the grid
                ' handler takes it as one page.
                loader.TotalRowCount = rowCount

                ' The ignored save handler does nothing here; a grid handler would clear and lock.
                loader.OnPrepare()
                ' Cancel becomes available only for the reading loop.
                Me.processStatusUpdater.CanCancel = True

                ' The loop below is always paged. With TaskErrorSaveHandler each pass is one
                ' sheet. With GridViewLoadHandler, OnEndPage sets TotalRowCount to 0, so there is
                ' exactly one pass.
                If bFilteredResultsBeingRead And filteredRowCount > 0 And Not drFilteredResult Is Nothing Then

                    'List Log
                    While loader.TotalRowCount > 0 And bFilteredResultsBeingRead
                        Try
                            ' For the save handler this creates the next sheet and takes the page
                            ' off the count.
                            loader.OnBeginPage()
                            pagedLogReaderRows = 0
                            ' Page size: 65535 or the remainder for the save handler, the whole
                            ' total for a grid.
                            filteredRowCount = loader.PageRowCount
                            While pagedLogReaderRows < filteredRowCount AndAlso drFilteredResult.Read()
                                ' Sizes are parsed here, but the row takes the raw values instead.
                                Dim estimatedSizeExported As Double = 0
                                Dim sizeOfExportedItems As Double = 0

                                If drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName) IsNot DBNull.Value Then
                                    Double.TryParse(drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName), estimatedSizeExported)
                                End If
                                If drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName) IsNot DBNull.Value Then
                                    Double.TryParse(drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName), sizeOfExportedItems)
                                End If

                                ' Eleven values in the error-sheet layout; a TaskErrorSaveHandler
                                ' assigns them by position to its sheet's columns.
                                loader.AddRow(New Object() {IIf(drFilteredResult(ComponentBaseName.SourceColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceTypeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceTypeColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceLibraryColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceLibraryColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationTypeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationTypeColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationPathColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationPathColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName) Is DBNull.Value, ComponentBaseName.DefaultSize, drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName)), IIf(drFilteredResult(ComponentBaseName.ResultColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.ResultColumnName)), IIf(drFilteredResult(ComponentBaseName.RemarksColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.RemarksColumnName)), IIf(drFilteredResult(ComponentBaseName.StartTimeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.StartTimeColumnName))}, False, False)

                                'Increment the no of rows sent so far
                                pagedLogReaderRows += 1
                                ' Per-page progress, restarting for each sheet.
                                Me.processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, CInt((pagedLogReaderRows / filteredRowCount) * 100))
                                If Me.processStatusUpdater.IsCancelRequested Then
                                    ' Clearing the flag stops the outer loop after this page is
                                    ' written.
                                    bFilteredResultsBeingRead = False
                                    Exit While
                                End If
                            End While 'pagedLogReaderRows < filterRowCount

                            'Exception occurred
                        Catch ex As Exception
                            ' A failing page stops paging, and the rows gathered so far are still
                            ' inserted by OnEndPage.
                            bFilteredResultsBeingRead = False
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.LoadIgnoredFilesActivityLogException, FileNameBase.QueryingActivity, ex.Message)
                            System.Windows.Forms.MessageBox.Show(Me.processStatusUpdater.UpdaterUI, ex.Message, loader.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally
                            ' Runs after a failure or cancel too, so each opened page is written
                            ' and its connection closed.
                            loader.OnEndPage()
                        End Try
                    End While 'loader.TotalRowCount > 0 And bFilteredResultsBeingRead
                Else
                    ' With no rows, no sheet is opened, so in the workbook this row is dropped and
                    ' no ignored sheet appears.
                    loader.AddRow(New Object() {ComponentBaseName.NoIgnoredFiles}, False)
                End If
                ' Reported with the fixed ignored-files process text.
                Me.processStatusUpdater.OnProcessStatusUpdate(ComponentBaseName.IgnoredFilesActivityLogProcessText, 100)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.LoadIgnoredFilesActivityLogException, FileNameBase.QueryingActivity, ex.Message)
            Finally
                ' The save handler's OnEnd does nothing; the reader and connection are closed
                ' after it.
                loader.OnEnd()
                If Not drFilteredResult Is Nothing Then
                    If Not drFilteredResult.IsClosed Then
                        drFilteredResult.Close()
                    End If
                    drFilteredResult = Nothing
                End If

                If Not cnActivity Is Nothing Then
                    If Not cnActivity.State = ConnectionState.Closed Then
                        ' Closed only if still open, then disposed in every case.
                        cnActivity.Close()
                    End If
                    cnActivity.Dispose()
                    cnActivity = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Writes the overwritten-files rows of the activity log. Within this class, only the
        ''' workbook export in SaveResult calls it.
        ''' </summary>
        Private Sub LoadOverwrittenFilesActivityLog(ByVal loader As IActivityHandler)
            ' All start as Nothing, so the Finally checks work when opening fails early.
            Dim cnActivity As OleDbConnection
            Dim cmdRowCount As OleDbCommand
            Dim rowCount As Long
            Dim cmdFilteredResult As OleDbCommand
            Dim drFilteredResult As OleDbDataReader
            Dim bFilteredResultsBeingRead As Boolean = False
            Dim strPageConnectionString As StringBuilder
            ' Same file and provider as the ignored loader; only the count and row queries differ.
            Dim defaultProvider As String = ComponentBaseName.ExcelOLDBProvider
            Dim pagedLogReaderRows As Long
            Dim filteredRowCount As Long


            Try

                ' Connect to the embedded activity log file, which is a jet db
                strPageConnectionString = New System.Text.StringBuilder(FileInfoFetcher.GenerateConnectionString(Me.ActivityLogPath & FileNameBase.ErrorLog, defaultProvider))
                cnActivity = New OleDbConnection(strPageConnectionString.ToString)
                cnActivity.Open()

                rowCount = 0
                cmdRowCount = New OleDbCommand
                cmdRowCount.Connection = cnActivity
                'Get the total row count
                cmdRowCount.CommandText = SQLText.GetOverwrittenFilesCount
                rowCount = Convert.ToInt64(cmdRowCount.ExecuteScalar())

                'Create filtered result set

                ' Read the overwritten items into a reader
                Dim strRowSQL As String = SQLText.ViewOverwrittenItems
                cmdFilteredResult = New OleDbCommand(strRowSQL, cnActivity)
                drFilteredResult = cmdFilteredResult.ExecuteReader()
                bFilteredResultsBeingRead = True

            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.LoadOverwrittenFilesActivityLogException, FileNameBase.ERRGetListCreationCount, ex.Message)
            Finally
                ' The commands are disposed here; the reader stays open for the loop.
                If Not cmdRowCount Is Nothing Then
                    cmdRowCount.Dispose()
                    cmdRowCount = Nothing
                End If
                If Not cmdFilteredResult Is Nothing Then
                    cmdFilteredResult.Dispose()
                    cmdFilteredResult = Nothing
                End If
            End Try

            pagedLogReaderRows = 0
            filteredRowCount = rowCount
            Try
                ' Drives the paging loop through the handler, as in the ignored loader.
                loader.TotalRowCount = rowCount

                ' The overwritten save handler does nothing here.
                loader.OnPrepare()
                Me.processStatusUpdater.CanCancel = True

                ' Paged exactly like the ignored-files loop: one sheet per pass until
                ' TotalRowCount is used up, a read fails or the user cancels.
                If bFilteredResultsBeingRead And filteredRowCount > 0 And Not drFilteredResult Is Nothing Then

                    'List Log
                    While loader.TotalRowCount > 0 And bFilteredResultsBeingRead
                        Try
                            ' Creates the next sheet from the overwritten base name and takes the
                            ' page off the count.
                            loader.OnBeginPage()
                            pagedLogReaderRows = 0
                            ' Size of the current page.
                            filteredRowCount = loader.PageRowCount
                            While pagedLogReaderRows < filteredRowCount AndAlso drFilteredResult.Read()
                                Dim estimatedSizeExported As Double = 0
                                Dim sizeOfExportedItems As Double = 0

                                If drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName) IsNot DBNull.Value Then
                                    Double.TryParse(drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName), estimatedSizeExported)
                                End If
                                If drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName) IsNot DBNull.Value Then
                                    Double.TryParse(drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName), sizeOfExportedItems)
                                End If

                                ' Eleven values in the error-sheet layout, assigned by position to
                                ' the sheet's columns.
                                loader.AddRow(New Object() {IIf(drFilteredResult(ComponentBaseName.SourceColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceTypeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceTypeColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceLibraryColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.SourceLibraryColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationTypeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationTypeColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationPathColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationPathColumnName)), IIf(drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName) Is DBNull.Value, ComponentBaseName.DefaultSize, drFilteredResult(ComponentBaseName.SourceSizeInMBColumnName)), IIf(drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.DestinationSizeInMBColumnName)), IIf(drFilteredResult(ComponentBaseName.ResultColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.ResultColumnName)), IIf(drFilteredResult(ComponentBaseName.RemarksColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.RemarksColumnName)), IIf(drFilteredResult(ComponentBaseName.StartTimeColumnName) Is DBNull.Value, String.Empty, drFilteredResult(ComponentBaseName.StartTimeColumnName))}, False, False)

                                'Increment the no of rows sent so far
                                pagedLogReaderRows += 1
                                ' Per-page progress, restarting for each sheet.
                                Me.processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, CInt((pagedLogReaderRows / filteredRowCount) * 100))
                                If Me.processStatusUpdater.IsCancelRequested Then
                                    ' Clearing the flag ends paging after this page is written.
                                    bFilteredResultsBeingRead = False
                                    Exit While
                                End If
                            End While 'pagedLogReaderRows < filterRowCount

                            'Exception occurred
                        Catch ex As Exception
                            ' A failing page stops paging; its collected rows are still inserted.
                            bFilteredResultsBeingRead = False
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.LoadOverwrittenFilesActivityLogException, FileNameBase.QueryingActivity, ex.Message)
                            System.Windows.Forms.MessageBox.Show(Me.processStatusUpdater.UpdaterUI, ex.Message, loader.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally
                            ' Inserts the page's rows and closes its connection, after a failure
                            ' or cancel as well.
                            loader.OnEndPage()
                        End Try
                    End While 'loader.TotalRowCount > 0 And bFilteredResultsBeingRead
                Else
                    ' With no rows no sheet is opened, so in the workbook this row is dropped by
                    ' the handler's table check.
                    loader.AddRow(New Object() {ComponentBaseName.NoOverwrittenFiles}, False)
                End If
                ' Reported with the fixed overwritten-files process text.
                Me.processStatusUpdater.OnProcessStatusUpdate(ComponentBaseName.OverwrittenFilesActivityLogProcessText, 100)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.LoadOverwrittenFilesActivityLogException, FileNameBase.QueryingActivity, ex.Message)
            Finally
                ' Runs before the reader and connection are closed.
                loader.OnEnd()
                If Not drFilteredResult Is Nothing Then
                    If Not drFilteredResult.IsClosed Then
                        drFilteredResult.Close()
                    End If
                    drFilteredResult = Nothing
                End If

                If Not cnActivity Is Nothing Then
                    If Not cnActivity.State = ConnectionState.Closed Then
                        cnActivity.Close()
                    End If
                    cnActivity.Dispose()
                    cnActivity = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Only the detailed page's tips button is wired to this handler.
        ''' </summary>
        Private Sub ShowResolutionTip_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The sender is not read; the detailed button's own Checked state decides.
            If Me._detailedResolutionTipActivityFilterToolStripButton.Checked Then
                Me._detailedActivityResolutionTipBrowser.Visible = True
            Else
                Me._detailedActivityResolutionTipBrowser.Visible = False
            End If

        End Sub

        ''' <summary>
        ''' The simple and advanced buttons share this handler. The four detail columns are shown
        ''' only while Advanced is checked.
        ''' </summary>
        Private Sub ResultView_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Column lookups by name throw if a column is missing; the Catch logs that and leaves
            ' the grid as it was.
            Try
                Dim viewGrid As DataGridView = Me._detailedActivityView.ContentView
                ' The column count check keeps the handler from acting before Initialize has built
                ' the columns.
                If Not viewGrid Is Nothing And viewGrid.Columns.Count > 0 Then
                    ' The four detail columns follow the advanced button; TargetType, GroupBy and
                    ' the value columns are not touched.
                    viewGrid.Columns(ComponentBaseName.SourceTypeColumnName).Visible = Me._detailedAdvancedViewActivityFilterToolStripButton.Checked
                    viewGrid.Columns(ComponentBaseName.SourceLibraryColumnName).Visible = Me._detailedAdvancedViewActivityFilterToolStripButton.Checked
                    viewGrid.Columns(ComponentBaseName.DestinationTypeColumnName).Visible = Me._detailedAdvancedViewActivityFilterToolStripButton.Checked
                    viewGrid.Columns(ComponentBaseName.DestinationPathColumnName).Visible = Me._detailedAdvancedViewActivityFilterToolStripButton.Checked
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.TaskResultSizeModificationException, ex.Message)
            End Try


        End Sub

        ''' <summary>
        ''' Index 0 hides the source type, library, destination type and path columns; any other
        ''' index shows them.
        ''' </summary>
        Private Sub ViewFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Any failure, such as a missing column, is only logged.
            Try
                Dim viewGrid As DataGridView = Me._detailedActivityView.ContentView
                ' Index 0 is the compact view; every other index is treated the same way.
                Dim isTaskView As Boolean = Me._detailedActivityViewFilterToolStripCombo.SelectedIndex = 0
                ' Skips when the grid has no columns yet, as when the constructor sets the initial
                ' index.
                If Not viewGrid Is Nothing And viewGrid.Columns.Count > 0 Then
                    If isTaskView Then
                        viewGrid.Columns(ComponentBaseName.SourceTypeColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.SourceLibraryColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.DestinationTypeColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.DestinationPathColumnName).Visible = False
                    Else
                        viewGrid.Columns(ComponentBaseName.SourceTypeColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.SourceLibraryColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.DestinationTypeColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.DestinationPathColumnName).Visible = True
                    End If
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.TaskResultSizeModificationException, ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Same body as ViewFilter_SelectedIndexChanged: it reads the detailed view combo and hides
        ''' the four detail columns at index 0.
        ''' </summary>
        Private Sub ViewFilter_SelectionCommitChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                Dim viewGrid As DataGridView = Me._detailedActivityView.ContentView
                Dim isTaskView As Boolean = Me._detailedActivityViewFilterToolStripCombo.SelectedIndex = 0
                If Not viewGrid Is Nothing And viewGrid.Columns.Count > 0 Then
                    If isTaskView Then
                        viewGrid.Columns(ComponentBaseName.SourceTypeColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.SourceLibraryColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.DestinationTypeColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.DestinationPathColumnName).Visible = False
                    Else
                        viewGrid.Columns(ComponentBaseName.SourceTypeColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.SourceLibraryColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.DestinationTypeColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.DestinationPathColumnName).Visible = True
                    End If
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.TaskResultSizeModificationException, ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Same rule for the error page: index 0 hides the four detail columns, and any other index
        ''' shows them.
        ''' </summary>
        Private Sub ErrorViewFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                ' Uses the error page's grid and its own view combo.
                Dim viewGrid As DataGridView = Me._errorActivityView.ContentView
                Dim isTaskView As Boolean = Me._errorActivityViewFilterToolStripCombo.SelectedIndex = 0
                ' Skips until Initialize has added the error grid's columns.
                If Not viewGrid Is Nothing And viewGrid.Columns.Count > 0 Then
                    If isTaskView Then
                        viewGrid.Columns(ComponentBaseName.SourceTypeColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.SourceLibraryColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.DestinationTypeColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.DestinationPathColumnName).Visible = False
                    Else
                        viewGrid.Columns(ComponentBaseName.SourceTypeColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.SourceLibraryColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.DestinationTypeColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.DestinationPathColumnName).Visible = True
                    End If
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.TaskResultSizeModificationException, ex.Message)
            End Try
        End Sub


        ''' <summary>
        ''' Same body as ErrorViewFilter_SelectedIndexChanged, reading the error view combo.
        ''' </summary>
        Private Sub ErrorViewFilter_SelectionCommitChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                Dim viewGrid As DataGridView = Me._errorActivityView.ContentView
                Dim isTaskView As Boolean = Me._errorActivityViewFilterToolStripCombo.SelectedIndex = 0
                If Not viewGrid Is Nothing And viewGrid.Columns.Count > 0 Then
                    If isTaskView Then
                        viewGrid.Columns(ComponentBaseName.SourceTypeColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.SourceLibraryColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.DestinationTypeColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.DestinationPathColumnName).Visible = False
                    Else
                        viewGrid.Columns(ComponentBaseName.SourceTypeColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.SourceLibraryColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.DestinationTypeColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.DestinationPathColumnName).Visible = True
                    End If
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.TaskResultSizeModificationException, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Combines both combos. The view combo at index 1 shows the four detail columns. The
        ''' group-by combo at index 0 shows GroupBy and sorts by Source; any other index shows
        ''' TargetType and sorts by it.
        ''' </summary>
        Private Sub DetailedFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                Dim viewGrid As DataGridView = Me._detailedActivityView.ContentView
                ' Read from the group-by combo, whichever of the two combos raised the event.
                Dim isTaskView As Boolean = Me._detailedActivityFilterToolStripCombo.SelectedIndex = 0
                ' Read from the view combo; only index 1 counts as the full view here, while
                ' ViewFilter_SelectedIndexChanged treats every nonzero index as full.
                Dim isTaskResultView As Boolean = Me._detailedActivityViewFilterToolStripCombo.SelectedIndex = 1
                ' Skips until the detailed grid has columns, as when the constructor sets the
                ' initial index.
                If Not viewGrid Is Nothing And viewGrid.Columns.Count > 0 Then
                    viewGrid.Columns(ComponentBaseName.SourceTypeColumnName).Visible = isTaskResultView
                    viewGrid.Columns(ComponentBaseName.SourceLibraryColumnName).Visible = isTaskResultView
                    viewGrid.Columns(ComponentBaseName.DestinationTypeColumnName).Visible = isTaskResultView
                    viewGrid.Columns(ComponentBaseName.DestinationPathColumnName).Visible = isTaskResultView
                    If isTaskView Then
                        viewGrid.Columns(ComponentBaseName.TargetTypeColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.GroupByColumnName).Visible = True
                        ' Sorting re-orders the rows already loaded; a reload through a toggle
                        ' rebuilds them in query order.
                        viewGrid.Sort(viewGrid.Columns(ComponentBaseName.SourceColumnName), System.ComponentModel.ListSortDirection.Ascending)
                    Else
                        viewGrid.Columns(ComponentBaseName.TargetTypeColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.GroupByColumnName).Visible = False
                        ' Sorted by the visible TargetType column, which holds the same
                        ' destination value as GroupBy.
                        viewGrid.Sort(viewGrid.Columns(ComponentBaseName.TargetTypeColumnName), System.ComponentModel.ListSortDirection.Ascending)
                    End If

                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.TaskResultDetailedTypeModificaitonException, ex.Message)
            End Try
        End Sub


        ''' <summary>
        ''' Same body as DetailedFilter_SelectedIndexChanged, using ColumnCount for the empty-grid
        ''' check.
        ''' </summary>
        Private Sub DetailedFilter_SelectionCommitChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                Dim viewGrid As DataGridView = Me._detailedActivityView.ContentView
                Dim isTaskView As Boolean = Me._detailedActivityFilterToolStripCombo.SelectedIndex = 0
                Dim isTaskResultView As Boolean = Me._detailedActivityViewFilterToolStripCombo.SelectedIndex = 1
                If Not viewGrid Is Nothing And viewGrid.ColumnCount > 0 Then
                    viewGrid.Columns(ComponentBaseName.SourceTypeColumnName).Visible = isTaskResultView
                    viewGrid.Columns(ComponentBaseName.SourceLibraryColumnName).Visible = isTaskResultView
                    viewGrid.Columns(ComponentBaseName.DestinationTypeColumnName).Visible = isTaskResultView
                    viewGrid.Columns(ComponentBaseName.DestinationPathColumnName).Visible = isTaskResultView
                    If isTaskView Then
                        viewGrid.Columns(ComponentBaseName.TargetTypeColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.GroupByColumnName).Visible = True
                        viewGrid.Sort(viewGrid.Columns(ComponentBaseName.SourceColumnName), System.ComponentModel.ListSortDirection.Ascending)
                    Else
                        viewGrid.Columns(ComponentBaseName.TargetTypeColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.GroupByColumnName).Visible = False
                        viewGrid.Sort(viewGrid.Columns(ComponentBaseName.TargetTypeColumnName), System.ComponentModel.ListSortDirection.Ascending)
                    End If
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.TaskResultDetailedFilterCommitException, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Group-by for the error page: index 0 shows GroupBy and sorts by Source, any other index
        ''' shows TargetType and sorts by it. The four detail columns are left to
        ''' ErrorViewFilter_SelectedIndexChanged.
        ''' </summary>
        Private Sub ErrorFilter_SelectionCommitChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                ' Uses the error page's grid and group-by combo.
                Dim viewGrid As DataGridView = Me._errorActivityView.ContentView
                Dim isTaskView As Boolean = Me._errorActivityFilterToolStripCombo.SelectedIndex = 0
                ' Skips until the error grid's columns exist.
                If Not viewGrid Is Nothing And viewGrid.Columns.Count > 0 Then
                    If isTaskView Then
                        viewGrid.Columns(ComponentBaseName.TargetTypeColumnName).Visible = False
                        viewGrid.Columns(ComponentBaseName.GroupByColumnName).Visible = True
                        ' Index 0 sorts the error rows by Source while showing GroupBy.
                        viewGrid.Sort(viewGrid.Columns(ComponentBaseName.SourceColumnName), System.ComponentModel.ListSortDirection.Ascending)
                    Else
                        viewGrid.Columns(ComponentBaseName.TargetTypeColumnName).Visible = True
                        viewGrid.Columns(ComponentBaseName.GroupByColumnName).Visible = False
                        ' Any other index sorts by TargetType, which is then the visible one.
                        viewGrid.Sort(viewGrid.Columns(ComponentBaseName.TargetTypeColumnName), System.ComponentModel.ListSortDirection.Ascending)
                    End If
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.Error, ComponentBaseName.TaskResultErrorTypeModificationException, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' The first Boolean is the warning button and the second the error button, matching the
        ''' parameter order of LoadErrorsActivityLog.
        ''' </summary>
        Private Sub ViewErroredFilter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            ' A new grid loader each time, so each toggle change clears and refills the error
            ' grid.
            Dim errorLoader As GridViewLoadHandler
            Dim viewGrid As DataGridView = Me._errorActivityView.ContentView
            ' The process text labels the status updates during the reload.
            errorLoader = New GridViewLoadHandler(Me, viewGrid, ComponentBaseName.ErroredActivityProcessText)
            ' Ignored and success toggles also run this handler, but their states are not passed.
            LoadErrorsActivityLog(errorLoader, Me._erroredWarningActivityToolStripButton.Checked, Me._erroredActivityFilterToolStripButton.Checked)
        End Sub
        ''' <summary>
        ''' The arguments follow the parameter order error, warning, ignored, success.
        ''' </summary>
        Private Sub ViewDetailedFilter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            ' A new grid loader each time, so every toggle change clears and refills the detailed
            ' grid.
            Dim errorLoader As GridViewLoadHandler
            Dim viewGrid As DataGridView = Me._detailedActivityView.ContentView
            errorLoader = New GridViewLoadHandler(Me, viewGrid, ComponentBaseName.TaskProcessDetailsProcessText)
            ' The four toggle states are read at the moment of the change, so the reload reflects
            ' every toggle, not only the sender.
            LoadDetailedActivityLog(errorLoader, Me._detailedErrorActivityFilterToolStripButton.Checked, Me._detailedWarningActivityFilterToolStripButton.Checked, Me._detailedIgnoredActivityFilterToolStripButton.Checked, Me._detailedSuccessActivityFilterToolStripButton.Checked)
        End Sub

        ''' <summary>
        ''' Builds the row against the grid's columns, then adds it through Invoke so the add runs
        ''' on the thread that owns the grid. Invoke waits for the add, so rows arrive in call
        ''' order. alignment applies to the whole row, cellAlignment to the first cell only.
        ''' </summary>
        Private Sub AddRow(ByVal contentGridView As DataGridView, ByVal values As Object(), Optional ByVal boldFont As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal cellAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)
            ' The row is built off-grid and only added inside the Invoke.
            Dim row As New DataGridViewRow
            ' CreateCells makes one cell per grid column and fills them in order from values.
            ' Fewer values leave the trailing cells empty.
            row.CreateCells(contentGridView, values)
            If boldFont Then
                ' The bold font is derived from the grid's default cell font.
                row.DefaultCellStyle.Font = New System.Drawing.Font(contentGridView.DefaultCellStyle.Font, System.Drawing.FontStyle.Bold)
            End If
            ' Alignment is set for the whole row first; the first cell's own style then overrides
            ' it.
            row.DefaultCellStyle.Alignment = alignment
            row.Cells(0).Style.Alignment = cellAlignment
            If isError Then
                ' Error rows use a red fore colour for every cell.
                row.DefaultCellStyle.ForeColor = Color.Red
            End If
            ' The delegate's signature selects the Rows.Add overload that takes a DataGridViewRow.
            contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {row})
        End Sub

        ''' <summary>
        ''' row.Tag holds the link column index. LoadLinkRowFile reads it back, and rows without a
        ''' Tag are never opened. Only the link cell is styled.
        ''' </summary>
        Private Sub AddLinkRow(ByVal contentGridView As DataGridView, ByVal values As Object(), ByVal open As Boolean, ByVal linkColumnIndex As Integer)
            ' Like AddRow, the row is built first and added through Invoke.
            Dim row As New DataGridViewRow
            row.CreateCells(contentGridView, values)
            row.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            ' Stored as an Integer; LoadLinkRowFile converts it back with CInt.
            row.Tag = linkColumnIndex
            If open Then
                ' Only the link cell is underlined and coloured, and only when open is True.
                row.Cells(linkColumnIndex).Style.Font = New System.Drawing.Font(contentGridView.DefaultCellStyle.Font, System.Drawing.FontStyle.Underline)
                row.Cells(linkColumnIndex).Style.ForeColor = Color.Blue
            End If
            contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {row})
        End Sub

        ''' <summary>
        ''' Inserts at rowIndex, or appends when the index is at or past the end.
        ''' </summary>
        Private Sub InsertRow(ByVal contentGridView As DataGridView, ByVal values As Object(), Optional ByVal rowIndex As Integer = 0, Optional ByVal boldFont As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)
            Dim row As New DataGridViewRow
            row.CreateCells(contentGridView, values)
            If boldFont Then
                row.DefaultCellStyle.Font = New System.Drawing.Font(contentGridView.DefaultCellStyle.Font, System.Drawing.FontStyle.Bold)
            End If
            row.DefaultCellStyle.Alignment = alignment
            ' An index of 5 on a grid with 3 rows appends the row as the fourth.
            If rowIndex < contentGridView.Rows.Count Then
                ' The delegate matches Rows.Insert's index and row parameters.
                contentGridView.Invoke(New InsertGridViewRowCallBack(AddressOf contentGridView.Rows.Insert), New Object() {rowIndex, row})
            Else
                contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {row})
            End If
        End Sub

        ''' <summary>
        ''' Clears the rows through Invoke, on the thread that owns the grid.
        ''' </summary>
        Private Sub ClearRows(ByVal contentGridView As DataGridView)
            ' The grid's own Invoke runs the clear on the thread that created the grid.
            contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))
        End Sub

        ''' <summary>
        ''' Called through GridViewMethodCallBack from GridViewLoadHandler.OnPrepare. It uses the
        ''' same Fill-then-None sizing as Initialize.
        ''' </summary>
        Private Sub ResizeGridView(ByVal contentGridView As DataGridView)
            ' Same Fill-then-None pass as Initialize, then the shared resizer.
            contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            GridView.ResizeGridView(contentGridView)
        End Sub

        ''' <summary>
        ''' Adds a link column directly on the calling thread, unlike AddColumn, which goes through
        ''' Invoke.
        ''' </summary>
        Private Sub AddLinkColumn(ByVal contentGridView As DataGridView, ByVal name As String, ByVal caption As String, ByVal type As Type)
            Dim link As DataGridViewLinkColumn
            Dim columnIndex As Integer
            link = New DataGridViewLinkColumn
            link.Name = name
            link.HeaderText = caption
            ' Columns.Add returns the new column's index, used to set its ValueType.
            columnIndex = contentGridView.Columns.Add(link)
            contentGridView.Columns(columnIndex).ValueType = type
        End Sub

        ''' <summary>
        ''' The column is added through Invoke, which returns the new index as an Object. ValueType
        ''' is then set on that column.
        ''' </summary>
        Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal name As String, ByVal caption As String, ByVal type As Type)
            Dim columnIndex As Integer
            ' Invoke returns Object, so CInt recovers the index that Columns.Add returned.
            columnIndex = CInt(contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), New Object() {name, caption}))
            ' ValueType decides how the column's cells format and compare their values.
            contentGridView.Columns(columnIndex).ValueType = type
        End Sub

        ''' <summary>
        ''' Handles three link pairs in the settings page. Each known link cancels the browser
        ''' navigation and opens a modal data viewer; any other URL navigates normally.
        ''' </summary>
        Private Sub TaskDetailsBrowser_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)
            ' Built fresh for each link from the TaskSettings file under ActivityLogPath.
            Dim tTaskSettings As Exporting.Model.TaskSettings = Nothing
            Try
                ' Each link has a Show and a Click name, and both names are handled alike.
                If (e.Url.AbsolutePath = ComponentBaseName.ShowLookupFilesLinkName) OrElse (e.Url.AbsolutePath = ComponentBaseName.ClickLookupFilesLinkName) Then
                    ' Cancelling keeps the browser on the current page while the dialog opens.
                    e.Cancel = True
                    Dim dataFileViewerDialog As New Dialogs.DataFileViewerDialog
                    tTaskSettings = Exporting.Model.TaskSettings.CreateInstance(Me.TaskName, Me.TaskType, Me.ActivityLogPath & FileNameBase.TaskSettings)
                    ' Paginate is set before the settings object is handed to the dialog as its
                    ' page reader.
                    tTaskSettings.Paginate = True
                    ' The export items list is the page reader, and the dialog counts its own
                    ' rows.
                    dataFileViewerDialog.DataFilePageReader = tTaskSettings.ExportItems
                    dataFileViewerDialog.PrepareRowCountByItself = True
                    dataFileViewerDialog.ExportItemsMode = True
                    ' The owner window is read late-bound from the settings view through
                    ' CallByName with the property name constant.
                    dataFileViewerDialog.ShowDialog(CType(CallByName(Me._settingsActivityView.View, ComponentBaseName.SettingsViewOwnerPropertyName, CallType.Get), IWin32Window))


                ElseIf (e.Url.AbsolutePath = ComponentBaseName.ShowMetadataFileLinkName) OrElse (e.Url.AbsolutePath = ComponentBaseName.ClickMetadataFileLinkName) Then
                    e.Cancel = True
                    Dim dataFileViewerDialog As New Dialogs.DataFileViewerDialog
                    tTaskSettings = Exporting.Model.TaskSettings.CreateInstance(Me.TaskName, Me.TaskType, Me.ActivityLogPath & FileNameBase.TaskSettings)
                    tTaskSettings.Paginate = True
                    ' The metadata dialog opens only when the file exists; otherwise a warning
                    ' names the missing path.
                    If System.IO.File.Exists(tTaskSettings.Lookup.MetadataFile) Then
                        ' The lookup reader is pointed at the metadata file and sheet before it
                        ' becomes the dialog's reader.
                        tTaskSettings.Lookup.FileName = tTaskSettings.Lookup.MetadataFile
                        tTaskSettings.Lookup.SheetName = tTaskSettings.Lookup.MetadataSheet
                        dataFileViewerDialog.DataFilePageReader = tTaskSettings.Lookup
                        dataFileViewerDialog.PrepareRowCountByItself = True
                        ' Export-items mode is off for the metadata lookup and on for the other
                        ' two links.
                        dataFileViewerDialog.ExportItemsMode = False
                        dataFileViewerDialog.ShowDialog(CType(CallByName(Me._settingsActivityView.View, ComponentBaseName.SettingsViewOwnerPropertyName, CallType.Get), IWin32Window))

                    Else
                        ' The missing path is formatted into LookupFileNotFoundException.
                        System.Windows.Forms.MessageBox.Show(String.Format(ComponentBaseName.LookupFileNotFoundException, tTaskSettings.Lookup.MetadataFile), ComponentBaseName.MetadataFileMessageHeader, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                ElseIf (e.Url.AbsolutePath = ComponentBaseName.ShowBatchFilesLinkName) OrElse (e.Url.AbsolutePath = ComponentBaseName.ClickBatchFilesLinkName) Then
                    e.Cancel = True
                    Dim dataFileViewerDialog As New Dialogs.DataFileViewerDialog
                    tTaskSettings = Exporting.Model.TaskSettings.CreateInstance(Me.TaskName, Me.TaskType, Me.ActivityLogPath & FileNameBase.TaskSettings)
                    tTaskSettings.Paginate = True

                    ' The batch dialog opens only when the batch file exists.
                    If System.IO.File.Exists(tTaskSettings.BatchOptions.BatchFileName) Then
                        ' The batch file's name and sheet are written into Lookup, while the
                        ' dialog reads from ExportItems in export-items mode.
                        tTaskSettings.Lookup.FileName = tTaskSettings.BatchOptions.BatchFileName

                        tTaskSettings.Lookup.SheetName = tTaskSettings.BatchOptions.BatchSheetName
                        dataFileViewerDialog.DataFilePageReader = tTaskSettings.ExportItems
                        dataFileViewerDialog.PrepareRowCountByItself = True
                        dataFileViewerDialog.ExportItemsMode = True
                        dataFileViewerDialog.ShowDialog(CType(CallByName(Me._settingsActivityView.View, ComponentBaseName.SettingsViewOwnerPropertyName, CallType.Get), IWin32Window))

                    Else
                        ' The warning names the missing batch file path.
                        System.Windows.Forms.MessageBox.Show(String.Format(ComponentBaseName.LookupFileNotFoundException, tTaskSettings.BatchOptions.BatchFileName), ComponentBaseName.BatchFileMessageHeader, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            Catch ex As Exception
                ' Failures are logged only; no message is shown.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.TaskDetailBrowserErrorHeader, ComponentBaseName.TaskDetail_Browser_Navigating, ex.Message)
            Finally
                ' Drops the settings object whichever branch ran.
                tTaskSettings = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Writes the workbook: the statistics, results, error, ignored, overwritten and detail
        ''' sheets, then the migration settings. Any failure is logged and shown in a message box,
        ''' and sheets already written stay in the file.
        ''' </summary>
        Private Sub SaveResult(ByVal destinationXlsFileName As String)
            ' Kept open for the whole export; the CREATE statements for the fixed sheets run on
            ' it.
            Dim xlsConnection As OleDbConnection
            Dim xlsConnectionCommand As OleDbCommand
            Try
                ' The status starts at 0 with the saving text and is set to 100 only after every
                ' sheet is written.
                Me.processStatusUpdater.OnProcessStatusUpdate(ComponentBaseName.SavingXLSProcessText, 0)
                If File.Exists(destinationXlsFileName) Then
                    ' An existing file at fileName is deleted first, so the export starts a new
                    ' file rather than adding to an old one.
                    File.Delete(destinationXlsFileName)
                End If

                ' The connection string is the base text followed by fileName and the export
                ' extension.
                Dim xlsConnectionString As StringBuilder = New StringBuilder(ComponentBaseName.ExcelConnectionStringBase)
                xlsConnectionString.Append(destinationXlsFileName)
                xlsConnectionString.Append(ComponentBaseName.ExcelExportFileExtension)
                xlsConnection = New OleDbConnection(xlsConnectionString.ToString)
                ' Opening the connection with this string is what creates or attaches the workbook
                ' the sheets are written into.
                xlsConnection.Open()
                xlsConnectionCommand = New OleDbCommand
                ' One command object runs every CREATE on the shared connection.
                xlsConnectionCommand.Connection = xlsConnection
                ' When the task type contains LibraryOptionsName, the workbook connection is
                ' opened but no sheets are written.
                If Not Me.TaskType.Contains(ComponentBaseName.LibraryOptionsName) Then
                    'This is only allowed if metadata option is not set. i.e. Importing in Document Library
                    xlsConnectionCommand.CommandText = ComponentBaseName.TaskReportTableCreationMessage
                    ' The statistics sheet must exist before TaskStatisticsSaveHandler's OnPrepare
                    ' selects from it.
                    xlsConnectionCommand.ExecuteNonQuery()

                    ' Each fixed sheet is created before its handler runs, because the handler's
                    ' OnPrepare selects from that sheet to get its table.
                    Dim statisticsSheet As New TaskStatisticsSaveHandler(Me, xlsConnectionString.ToString)
                    ' The same loader as the statistics page, so the sheet gets exactly the rows
                    ' the page shows.
                    LoadTaskStatistics(statisticsSheet)
                    ' Each handler is disposed before the next one opens its own connection to the
                    ' same workbook.
                    statisticsSheet.Dispose()


                    xlsConnectionCommand.CommandText = ComponentBaseName.TaskResultsTableCreationMessage
                    ' Creates the results sheet before its handler selects from it.
                    xlsConnectionCommand.ExecuteNonQuery()

                    ' The two-argument constructor targets TaskReportSheet.
                    Dim task As New TaskResultsSaveHandler(Me, xlsConnectionString.ToString)
                    ' The results rows go to the sheet through the same loader that fills the
                    ' summary page.
                    LoadTaskResults(task)
                    task.Dispose()

                    ' The error, ignored, overwritten and detail handlers create their own sheets,
                    ' one per page, so no CREATE is issued for them here.
                    Dim errorSheet As New TaskErrorSaveHandler(Me, xlsConnectionString.ToString)
                    ' Both flags on, so the error sheets hold warnings and errors.
                    LoadErrorsActivityLog(errorSheet, True, True)
                    errorSheet.Dispose()

                    ' ActiveSheetPrefix names the ignored sheets, keeping them apart from the
                    ' error sheets.
                    Dim ignoredSheet As New TaskErrorSaveHandler(Me, xlsConnectionString.ToString, ComponentBaseName.ActiveSheetPrefix)
                    ' The ignored rows are paged into as many sheets as needed.
                    LoadIgnoredFilesActivityLog(ignoredSheet)
                    ignoredSheet.Dispose()

                    ' InactiveSheetPrefix names the overwritten sheets.
                    Dim overwrittenSheet As New TaskErrorSaveHandler(Me, xlsConnectionString.ToString, ComponentBaseName.InactiveSheetPrefix)
                    LoadOverwrittenFilesActivityLog(overwrittenSheet)
                    overwrittenSheet.Dispose()

                    ' The detail handler creates one sheet per 65535 rows.
                    Dim detailsSheet As New TaskDetailsSaveHandler(Me, xlsConnectionString.ToString)
                    ' All four categories on, so the detail sheets hold every log row.
                    LoadDetailedActivityLog(detailsSheet, True, True, True, True)
                    detailsSheet.Dispose()

                    ' The migration settings sheet is created after the detail sheets and filled
                    ' through a TaskResultsSaveHandler that targets MigrationSettingsSheet.
                    xlsConnectionCommand.CommandText = ComponentBaseName.LibrariesOptionsTableCreationMessage
                    xlsConnectionCommand.ExecuteNonQuery()

                    ' The three-argument constructor sends the settings rows to
                    ' MigrationSettingsSheet instead of the results sheet.
                    Dim settingsSheet As New TaskResultsSaveHandler(Me, xlsConnectionString.ToString, ComponentBaseName.MigrationSettingsSheet)
                    LoadMigrationSettings(settingsSheet)
                    settingsSheet.Dispose()
                End If


                ' Skipped when any step throws; the Catch then shows the message instead.
                Me.processStatusUpdater.OnProcessStatusUpdate(ComponentBaseName.SavingXLSProcessText, 100)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.LogWriterHeader, ComponentBaseName.SaveResultException, ComponentBaseName.ExportLogException, ex.Message)
                ' The message box is owned by the status window.
                System.Windows.Forms.MessageBox.Show(Me.processStatusUpdater.UpdaterUI, ex.Message, ComponentBaseName.TaskResultsHeaderText, MessageBoxButtons.OK, MessageBoxIcon.Error)

            Finally
                ' Both objects are Nothing if the failure came before they were created.
                If Not xlsConnectionCommand Is Nothing Then
                    xlsConnectionCommand.Dispose()
                    xlsConnectionCommand = Nothing
                End If

                If Not xlsConnection Is Nothing Then
                    If Not xlsConnection.State = ConnectionState.Closed Then
                        ' The shared connection is closed after every handler has closed its own.
                        xlsConnection.Close()
                    End If
                    xlsConnection.Dispose()
                    xlsConnection = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Runs one CREATE on its own connection. On failure it logs the error, shows a message box
        ''' and returns False, and the sheet creators then return an empty sheet name.
        ''' </summary>
        Private Function CreateSheet(ByVal xlsConnectionString As String, ByVal query As String) As Boolean
            Dim xlsConnection As OleDbConnection
            Dim xlsConnectionCommand As OleDbCommand
            ' Defaults to True and becomes False only in the Catch.
            Dim result As Boolean = True
            Try
                ' Each CREATE sends a 0 update with the sheet-creation text.
                Me.processStatusUpdater.OnProcessStatusUpdate(ComponentBaseName.SavingXLSCreationProcessText, 0)

                ' Each CREATE runs on a new connection that is closed before returning.
                xlsConnection = New OleDbConnection(xlsConnectionString)
                xlsConnection.Open()
                xlsConnectionCommand = New OleDbCommand
                xlsConnectionCommand.Connection = xlsConnection
                ' Both branches run the same query.
                If Me.TaskType = ComponentBaseName.LibraryOptionsName Then
                    xlsConnectionCommand.CommandText = query
                    xlsConnectionCommand.ExecuteNonQuery()
                Else
                    xlsConnectionCommand.CommandText = query
                    xlsConnectionCommand.ExecuteNonQuery()
                End If
                result = True
            Catch ex As Exception
                ' The failing query text is logged with the error.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.LogWriterHeader, ComponentBaseName.CreateSheetQueryException, query, ex.Message)
                System.Windows.Forms.MessageBox.Show(Me.processStatusUpdater.UpdaterUI, ex.Message, ComponentBaseName.CreateSheetHeaderText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' A False result makes the sheet creators return an empty name.
                result = False
            Finally
                If Not xlsConnectionCommand Is Nothing Then
                    xlsConnectionCommand.Dispose()
                    xlsConnectionCommand = Nothing
                End If

                If Not xlsConnection Is Nothing Then
                    ' Closed only if still open, then disposed in every case.
                    If Not xlsConnection.State = ConnectionState.Closed Then
                        xlsConnection.Close()
                    End If
                    xlsConnection.Dispose()
                    xlsConnection = Nothing
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' ItemArray assigns values by position. Each values array must therefore follow the column
        ''' order the sheet had when Fill read it, not the grid's column order. A shorter array, as
        ''' with the one-cell header rows, leaves the remaining columns DBNull. That is why the
        ''' insert parameters of the statistics and results sheets are nullable.
        ''' </summary>
        Private Sub AddRow(ByVal table As DataTable, ByVal values As Object())
            Dim row As DataRow
            ' NewRow gives a row shaped by the table's columns from Fill.
            row = table.NewRow
            ' Throws when values has more items than the table has columns.
            row.ItemArray = values
            ' Added rows are inserted into the sheet only when the handler calls Update at
            ' OnEndPage.
            table.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' DoubleClick carries no button, so the flag set by the preceding MouseUp decides. Only a
        ''' left-button double-click opens the link.
        ''' </summary>
        Private Sub GridView_LinkRow_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
            ' IsLeftButtonUsed is set only by the summary grid's MouseUp.
            If IsLeftButtonUsed Then
                LoadLinkRowFile(DirectCast(sender, DataGridView))
            End If
        End Sub
        ''' <summary>
        ''' Opens the current cell's target when the last recorded mouse-up was the left button.
        ''' </summary>
        Private Sub GridView_CellContent_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            If IsLeftButtonUsed Then
                LoadLinkColumnFile(DirectCast(sender, DataGridView))
            End If
        End Sub
        ''' <summary>
        ''' Same as GridView_CellContent_Click, for the error log layout.
        ''' </summary>
        Private Sub GridView_CellContent_ClickErrorLog(ByVal sender As Object, ByVal e As System.EventArgs)
            If IsLeftButtonUsed Then
                LoadLinkColumnFileInErrorLog(DirectCast(sender, DataGridView))
            End If
        End Sub

        ''' <summary>
        ''' Only Enter with no Alt, Ctrl or Shift opens the current link row and marks the key
        ''' handled.
        ''' </summary>
        Private Sub GridView_LinkRow_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            ' Any modifier with Enter leaves the key to the grid's default handling.
            If e.KeyCode = Keys.Enter And Not e.Alt And Not e.Control And Not e.Shift Then
                LoadLinkRowFile(DirectCast(sender, DataGridView))
                ' Marking it handled keeps the grid from also moving to the next row.
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Set on every MouseUp of the summary grid and read by the DoubleClick handler.
        ''' </summary>
        Private Sub GridView_LinkRow_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            ' Recorded on every MouseUp, so a right-button release before a double-click blocks
            ' the link.
            IsLeftButtonUsed = e.Button = MouseButtons.Left
        End Sub

        ''' <summary>
        ''' Only rows added by AddLinkRow carry a Tag; for any other row nothing happens. A missing
        ''' file gives a message instead of an exception.
        ''' </summary>
        Private Sub LoadLinkRowFile(ByVal contentGridView As DataGridView)
            Dim linkColumnIndex As Integer
            Dim filePath As String
            Dim row As DataGridViewRow = Nothing
            Try
                ' Works on the current row, the one that holds the focus cell.
                row = contentGridView.CurrentRow
                If Not row Is Nothing AndAlso Not row.Tag Is Nothing Then
                    ' The link column index stored by AddLinkRow.
                    linkColumnIndex = CInt(row.Tag)
                    ' CStr of an empty cell gives Nothing, and File.Exists returns False for it,
                    ' so the not-found message is shown.
                    filePath = CStr(row.Cells(linkColumnIndex).Value)
                    ' Process.Start opens the file with the program associated with its type.
                    If System.IO.File.Exists(filePath) Then
                        System.Diagnostics.Process.Start(filePath)
                    Else
                        ' The message shows FileNotExists, the path and a suffix.
                        System.Windows.Forms.MessageBox.Show(ComponentBaseName.FileNotExists & filePath & Pelvera.Windows.Application.Text.ResolutionTipsForNonExistentFileErrorMessageSuffix, ComponentBaseName.FileNotFoundExceptionHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch ex As Exception
                ' Failures are logged only.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.FileOpenErrorHeader, ComponentBaseName.FileOpenException, ex.Message)
            End Try
        End Sub

        Private Sub LoadLinkColumnFile(ByVal contentGridView As DataGridView)
            Dim filePath As String
            Try
                ' Accessing CurrentCell when no cell is current throws; the Catch logs it.
                filePath = CStr(contentGridView.CurrentCell.Value)
                ' Column 2 holds folders, which open only if the directory exists.
                If contentGridView.CurrentCell.ColumnIndex = 2 Then
                    If System.IO.Directory.Exists(filePath) Then
                        System.Diagnostics.Process.Start(filePath)
                    Else
                        System.Windows.Forms.MessageBox.Show(ComponentBaseName.DirectoryNotExists & filePath & Pelvera.Windows.Application.Text.ResolutionTipsForNonExistentFileErrorMessageSuffix, ComponentBaseName.FileNotFoundExceptionHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                ElseIf contentGridView.CurrentCell.ColumnIndex = 3 Or contentGridView.CurrentCell.ColumnIndex = 4 Then
                    If System.IO.File.Exists(filePath) Then
                        System.Diagnostics.Process.Start(filePath)
                    ElseIf filePath.StartsWith(Pelvera.Windows.Application.Text.No) Then
                        System.Windows.Forms.MessageBox.Show(filePath, ComponentBaseName.FileNotFoundExceptionHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        ' Any other missing file shows FileNotExists, the path and a suffix.
                        System.Windows.Forms.MessageBox.Show(ComponentBaseName.FileNotExists & filePath & Pelvera.Windows.Application.Text.ResolutionTipsForNonExistentFileErrorMessageSuffix, ComponentBaseName.FileNotFoundExceptionHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.FileOpenErrorHeader, ComponentBaseName.FileOpenException, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Same rules as LoadLinkColumnFile: folders in column 2, files in columns 3 and 4, other
        ''' columns ignored.
        ''' </summary>
        Private Sub LoadLinkColumnFileInErrorLog(ByVal contentGridView As DataGridView)
            Dim filePath As String
            Try
                ' Throws when no cell is current; the Catch logs it.
                filePath = CStr(contentGridView.CurrentCell.Value)
                If contentGridView.CurrentCell.ColumnIndex = 2 Then
                    If System.IO.Directory.Exists(filePath) Then
                        System.Diagnostics.Process.Start(filePath)
                    Else
                        System.Windows.Forms.MessageBox.Show(ComponentBaseName.DirectoryNotExists & filePath & Pelvera.Windows.Application.Text.ResolutionTipsForNonExistentFileErrorMessageSuffix, ComponentBaseName.FileNotFoundExceptionHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                ElseIf contentGridView.CurrentCell.ColumnIndex = 3 Or contentGridView.CurrentCell.ColumnIndex = 4 Then
                    If System.IO.File.Exists(filePath) Then
                        System.Diagnostics.Process.Start(filePath)
                    ElseIf filePath.StartsWith(Pelvera.Windows.Application.Text.No) Then
                        System.Windows.Forms.MessageBox.Show(filePath, ComponentBaseName.FileNotFoundExceptionHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        System.Windows.Forms.MessageBox.Show(ComponentBaseName.FileNotExists & filePath & Pelvera.Windows.Application.Text.ResolutionTipsForNonExistentFileErrorMessageSuffix, ComponentBaseName.FileNotFoundExceptionHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.FileOpenErrorHeader, ComponentBaseName.FileOpenException, ex.Message)
            End Try
        End Sub
#End Region

#Region "Private Delegates"

        Private Delegate Sub GeneralMethodCallBack()
        ''' <summary>
        ''' Used by GridViewLoadHandler.OnPrepare to run ResizeGridView through the grid's Invoke.
        ''' </summary>
        Private Delegate Sub GridViewMethodCallBack(ByVal contentGridView As DataGridView)
        ''' <summary>
        ''' Each delegate must match the signature of the grid collection method it wraps:
        ''' Rows.Add(row) returns the index, Rows.Insert takes an index and a row, Rows.Clear takes
        ''' nothing, and Columns.Add(name, header) returns the index.
        ''' </summary>
        Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer
        ''' <summary>
        ''' Matches Rows.Insert(index, row) for InsertRow.
        ''' </summary>
        Private Delegate Sub InsertGridViewRowCallBack(ByVal rowIndex As Integer, ByVal row As DataGridViewRow)
        ''' <summary>
        ''' Matches Rows.Clear for ClearRows.
        ''' </summary>
        Private Delegate Sub ClearGridCallBack()
        ''' <summary>
        ''' Matches Columns.Add(name, header) for AddColumn.
        ''' </summary>
        Private Delegate Function AddGridViewColumnCallBack(ByVal name As String, ByVal caption As String) As Integer

#End Region

#Region "Activity Handlers "

        'General purpose GridView Loader

        Private Class GridViewLoadHandler
            Implements IActivityHandler
            ''' <summary>
            ''' Loader that writes into an on-screen grid. TotalRowCount and PageRowCount share one
            ''' field, so a page is the whole result, and OnEndPage ends any paging loop by setting
            ''' it to zero.
            ''' </summary>
            Private _viewer As TaskValidationActivityViewer
            ''' <summary>
            ''' Shared by TotalRowCount and PageRowCount. OnEndPage sets it to 0.
            ''' </summary>
            Private _rowCount As Long
            ''' <summary>
            ''' Passed in by the caller and returned by ProcessText for the status updates.
            ''' </summary>
            Private _processText As String
            ''' <summary>
            ''' The grid every call of this handler writes to.
            ''' </summary>
            Private _contentGridView As DataGridView = Nothing

            ''' <summary>
            ''' Stores the viewer, grid and process text; no rows are touched until OnPrepare.
            ''' </summary>
            Sub New(ByVal viewer As TaskValidationActivityViewer, ByVal contentGridView As DataGridView, ByVal processText As String)
                _viewer = viewer
                _contentGridView = contentGridView
                _processText = processText
            End Sub

            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False) Implements IActivityHandler.AddRow
                ' isError is ignored for link rows.
                If isLinkRow Then
                    ' Link rows always use column 2 as the link cell; LoadTaskResults places the
                    ' error file path there.
                    _viewer.AddLinkRow(_contentGridView, values, True, 2)
                Else
                    ' isHeader becomes the bold flag; both alignments are TopLeft.
                    _viewer.AddRow(_contentGridView, values, isHeader, isError, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                End If
            End Sub

            ''' <summary>
            ''' The grid is one page, so there is nothing to open.
            ''' </summary>
            Public Sub OnBeginPage() Implements IActivityHandler.OnBeginPage
            End Sub

            Public Sub OnEnd() Implements IActivityHandler.OnEnd
                'Allow the GridView to be re-rendered
                GridView.LockWindowUpdate(System.IntPtr.Zero)
            End Sub

            ''' <summary>
            ''' Setting the count to 0 ends the paged loop after one pass.
            ''' </summary>
            Public Sub OnEndPage() Implements IActivityHandler.OnEndPage
                _rowCount = 0
            End Sub

            ''' <summary>
            ''' Each load starts by locking redraw, clearing rows and resizing.
            ''' </summary>
            Public Sub OnPrepare() Implements IActivityHandler.OnPrepare
                'Prevent automatic renders
                GridView.LockWindowUpdate(_contentGridView.Handle)
                ' OnPrepare clears the grid, so each load replaces the rows. The resize runs
                ' through Invoke, on the grid's own thread.
                _viewer.ClearRows(_contentGridView)
                ' The resize runs through the grid's Invoke, on the thread that owns the grid.
                _contentGridView.Invoke(New GridViewMethodCallBack(AddressOf _viewer.ResizeGridView), New Object() {_contentGridView})
            End Sub

            Public ReadOnly Property ProcessText As String Implements IActivityHandler.ProcessText
                Get
                    ' Used as the status text and as the caption of error boxes during the load.
                    Return _processText
                End Get
            End Property

            ''' <summary>
            ''' The loaders set it once; on the grid it also serves as the page size.
            ''' </summary>
            Public Property TotalRowCount As Long Implements IActivityHandler.TotalRowCount
                Get
                    Return _rowCount
                End Get
                Set(ByVal value As Long)
                    _rowCount = value
                End Set
            End Property

            ''' <summary>
            ''' Same field as TotalRowCount, so the one page holds the whole result.
            ''' </summary>
            Public ReadOnly Property PageRowCount As Long Implements IActivityHandler.PageRowCount
                Get
                    Return _rowCount
                End Get
            End Property

        End Class

        Private Class TaskStatisticsSaveHandler
            Implements IActivityHandler
            Implements IDisposable

            ''' <summary>
            ''' Writes the statistics rows into the statistics sheet, which SaveResult has created
            ''' beforehand. Rows are collected in a DataTable and sent in one Update at OnEndPage,
            ''' without paging.
            ''' </summary>
            Private _viewer As TaskValidationActivityViewer
            ''' <summary>
            ''' The connection string of the workbook; OnPrepare opens its own connection with it.
            ''' </summary>
            Private xlsConnectionString As String

            ''' <summary>
            ''' Opened by OnPrepare and closed by Dispose.
            ''' </summary>
            Private xlsConnection As OleDbConnection
            ''' <summary>
            ''' Its SELECT fills the table and its InsertCommand writes the added rows.
            ''' </summary>
            Private taskStatisticsAdapter As OleDbDataAdapter
            ''' <summary>
            ''' Holds the one table named by TaskStatisticsSheet.
            ''' </summary>
            Private taskStatisticsSet As DataSet
            ''' <summary>
            ''' Rows are collected here and inserted at OnEndPage.
            ''' </summary>
            Private taskStatisticsTable As DataTable
            ''' <summary>
            ''' Only stores the viewer and connection string; OnPrepare does the setup.
            ''' </summary>
            Sub New(ByVal viewer As TaskValidationActivityViewer, ByVal xlsConnectionString As String)
                _viewer = viewer
                Me.xlsConnectionString = xlsConnectionString

            End Sub

            ''' <summary>
            ''' Rows are dropped when OnPrepare failed to build the table. Header, link and error
            ''' flags have no effect on the sheet.
            ''' </summary>
            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False) Implements IActivityHandler.AddRow
                ' Rows arriving before OnPrepare built the table are dropped.
                If Not taskStatisticsTable Is Nothing Then
                    _viewer.AddRow(taskStatisticsTable, values)
                End If
            End Sub

            ''' <summary>
            ''' Turns the marquee off if a caller pages; the statistics loader calls only OnEndPage.
            ''' </summary>
            Public Sub OnBeginPage() Implements IActivityHandler.OnBeginPage
                _viewer.processStatusUpdater.MarqueeStyle = False
            End Sub

            ''' <summary>
            ''' Nothing to release here; Dispose does the cleanup.
            ''' </summary>
            Public Sub OnEnd() Implements IActivityHandler.OnEnd
            End Sub

            Public Sub OnEndPage() Implements IActivityHandler.OnEndPage
                ' Reports the sheet as done before the insert runs.
                _viewer.processStatusUpdater.OnProcessStatusUpdate(ComponentBaseName.SavingSheetText, 100)
                ' Marquee on while the rows are inserted.
                _viewer.processStatusUpdater.MarqueeStyle = True
                ' Update sends each added row through InsertCommand, and the DataSet table name
                ' must be the one used in Fill.
                taskStatisticsAdapter.Update(taskStatisticsSet, ComponentBaseName.TaskStatisticsSheet)
            End Sub

            ''' <summary>
            ''' Fill on the freshly created sheet gives the table its columns, which
            ''' AddRow(DataTable) fills by position.
            ''' </summary>
            Public Sub OnPrepare() Implements IActivityHandler.OnPrepare
                ' The handler opens its own connection; the sheet was created earlier on
                ' SaveResult's connection.
                xlsConnection = New OleDbConnection(xlsConnectionString)
                xlsConnection.Open()
                ' Selecting from the new sheet gives the table its column names.
                taskStatisticsAdapter = New OleDbDataAdapter(SQLText.SelectTaskStaticsSheet, xlsConnection)
                taskStatisticsSet = New DataSet
                ' Fill names the DataSet table TaskStatisticsSheet, the name OnEndPage passes to
                ' Update.
                taskStatisticsAdapter.Fill(taskStatisticsSet, ComponentBaseName.TaskStatisticsSheet)
                taskStatisticsTable = taskStatisticsSet.Tables(0)
                ' Parameters below bind by source column name to the table's Name and Value
                ' columns.
                taskStatisticsAdapter.InsertCommand = New OleDbCommand(SQLText.InsertTaskStaticsSheetString, xlsConnection)
                ' Both parameters are nullable because header rows carry only a first value, so
                ' their second column stays DBNull.
                taskStatisticsAdapter.InsertCommand.Parameters.Add(ComponentBaseName.NameParameterName, OleDbType.VarChar, 1024, ComponentBaseName.NameColumnName).IsNullable = True
                taskStatisticsAdapter.InsertCommand.Parameters.Add(ComponentBaseName.ValueParameterName, OleDbType.VarChar, 1024, ComponentBaseName.ValueColumnName).IsNullable = True

            End Sub

            Public ReadOnly Property ProcessText As String Implements IActivityHandler.ProcessText
                Get
                    ' Fixed text for the statistics save step, used for status updates and message
                    ' captions.
                    Return ComponentBaseName.TaskStatisticSaveProcessText
                End Get
            End Property

            Private disposedValue As Boolean = False        ' To detect redundant calls

            ' IDisposable
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                ' Each member is disposed only once, guarded by disposedValue.
                If Not Me.disposedValue Then
                    If disposing Then
                        ' The adapter is disposed before its connection is closed.
                        If Not taskStatisticsAdapter Is Nothing Then
                            taskStatisticsAdapter.Dispose()
                            taskStatisticsAdapter = Nothing
                        End If

                        If Not xlsConnection Is Nothing Then
                            If Not xlsConnection.State = ConnectionState.Closed Then
                                xlsConnection.Close()
                            End If
                            xlsConnection.Dispose()
                            xlsConnection = Nothing
                        End If
                        If Not taskStatisticsTable Is Nothing Then
                            taskStatisticsTable.Dispose()
                            taskStatisticsTable = Nothing
                        End If
                        If Not taskStatisticsSet Is Nothing Then
                            taskStatisticsSet.Dispose()
                            taskStatisticsSet = Nothing
                        End If
                    End If
                End If
                ' Set even when disposing is False.
                Me.disposedValue = True
            End Sub


#Region " IDisposable Support "
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
                Dispose(True)
                ' No finalizer work is left after Dispose(True).
                GC.SuppressFinalize(Me)
            End Sub
#End Region
            ''' <summary>
            ''' Always reads 0, and assignments are ignored; the statistics loader never reads it.
            ''' </summary>
            Public Property TotalRowCount As Long Implements IActivityHandler.TotalRowCount
                Get

                End Get
                Set(ByVal value As Long)

                End Set
            End Property

            ''' <summary>
            ''' Always 0; the statistics loader never pages.
            ''' </summary>
            Public ReadOnly Property PageRowCount As Long Implements IActivityHandler.PageRowCount
                Get

                End Get
            End Property

        End Class

        Private Class TaskResultsSaveHandler
            Implements IActivityHandler
            Implements IDisposable

            ''' <summary>
            ''' Writes the results rows, or the migration settings rows when built with
            ''' MigrationSettingsSheet, into a sheet that already exists. Like the statistics
            ''' handler, it collects rows and inserts them in one Update at OnEndPage.
            ''' </summary>
            Private disposedValue As Boolean = False        ' To detect redundant calls
            ''' <summary>
            ''' The viewer is kept for its AddRow(DataTable) and status updater.
            ''' </summary>
            Private _viewer As TaskValidationActivityViewer
            Private xlsConnectionString As String
            ''' <summary>
            ''' Which workbook sheet is read and inserted into: TaskReportSheet by default, or the
            ''' name given to the second constructor.
            ''' </summary>
            Private _sheetBaseName As String
            Private xlsConnection As OleDbConnection
            ''' <summary>
            ''' Its SELECT fills the table and its InsertCommand writes the rows.
            ''' </summary>
            Private taskResultAdapter As OleDbDataAdapter
            Private taskResultSet As DataSet
            Private taskResultTable As DataTable

            ''' <summary>
            ''' Targets TaskReportSheet, which SaveResult has created before this handler runs.
            ''' </summary>
            Sub New(ByVal viewer As TaskValidationActivityViewer, ByVal xlsConnectionString As String)
                _viewer = viewer
                Me.xlsConnectionString = xlsConnectionString
                _sheetBaseName = ComponentBaseName.TaskReportSheet
            End Sub

            ''' <summary>
            ''' SaveResult uses this constructor to target MigrationSettingsSheet.
            ''' </summary>
            Sub New(ByVal viewer As TaskValidationActivityViewer, ByVal xlsConnectionString As String, ByVal sheetBaseName As String)
                _viewer = viewer
                Me.xlsConnectionString = xlsConnectionString
                _sheetBaseName = sheetBaseName
            End Sub

            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False) Implements IActivityHandler.AddRow
                ' Rows that arrive before OnPrepare are dropped.
                If Not taskResultTable Is Nothing Then
                    _viewer.AddRow(taskResultTable, values)
                End If
            End Sub

            ''' <summary>
            ''' Turns the marquee off if a caller pages; the results and settings loaders call only
            ''' OnEndPage.
            ''' </summary>
            Public Sub OnBeginPage() Implements IActivityHandler.OnBeginPage
                _viewer.processStatusUpdater.MarqueeStyle = False
            End Sub

            ''' <summary>
            ''' Nothing to release here; Dispose does the cleanup.
            ''' </summary>
            Public Sub OnEnd() Implements IActivityHandler.OnEnd
            End Sub

            Public Sub OnEndPage() Implements IActivityHandler.OnEndPage
                ' Reports completion before the insert runs.
                _viewer.processStatusUpdater.OnProcessStatusUpdate(ComponentBaseName.BuildViewForTaskResultProcessText, 100)
                ' Marquee on during the insert.
                _viewer.processStatusUpdater.MarqueeStyle = True
                ' The DataSet table is always named TaskResultSheet, whichever workbook sheet
                ' _sheetBaseName selects; Fill and Update must use the same name.
                taskResultAdapter.Update(taskResultSet, ComponentBaseName.TaskResultSheet)

            End Sub

            Public Sub OnPrepare() Implements IActivityHandler.OnPrepare
                ' The handler's own connection to the workbook.
                xlsConnection = New OleDbConnection(xlsConnectionString)
                xlsConnection.Open()

                ' The SELECT on the named sheet gives the table its columns.
                taskResultAdapter = New OleDbDataAdapter(SQLText.SelectFROMPrefix + _sheetBaseName + SQLText.SelectSuffix, xlsConnection)
                taskResultSet = New DataSet
                ' The DataSet table is named TaskResultSheet, as Update expects.
                taskResultAdapter.Fill(taskResultSet, ComponentBaseName.TaskResultSheet)
                taskResultTable = taskResultSet.Tables(0)
                ' Four nullable columns, Name, Source, Destination and Remarks. Header and section
                ' rows with fewer values leave the rest DBNull.
                taskResultAdapter.InsertCommand = New OleDbCommand(SQLText.InsertName + _sheetBaseName + ComponentBaseName.TaskResultInsertCommand, xlsConnection)
                ' Each parameter reads a DataTable column by name, so the sheet's column names
                ' must match these constants.
                taskResultAdapter.InsertCommand.Parameters.Add(ComponentBaseName.NameParameterName, OleDbType.VarChar, 1024, ComponentBaseName.NameColumnName).IsNullable = True
                taskResultAdapter.InsertCommand.Parameters.Add(ComponentBaseName.SourceParameterName, OleDbType.VarChar, 1024, ComponentBaseName.SourceColumnName).IsNullable = True
                taskResultAdapter.InsertCommand.Parameters.Add(ComponentBaseName.DestinationParameterName, OleDbType.VarChar, 1024, ComponentBaseName.DestinationColumnName).IsNullable = True
                taskResultAdapter.InsertCommand.Parameters.Add(ComponentBaseName.RemarksParameterName, OleDbType.VarChar, 1024, ComponentBaseName.RemarksColumnName).IsNullable = True
            End Sub

            Public ReadOnly Property ProcessText As String Implements IActivityHandler.ProcessText
                Get
                    ' Fixed text for both the results and the settings sheet.
                    Return ComponentBaseName.TaskResultSaveProcessText
                End Get
            End Property

            ' IDisposable
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        ' The adapter is disposed before its connection.
                        If Not taskResultAdapter Is Nothing Then
                            taskResultAdapter.Dispose()
                            taskResultAdapter = Nothing
                        End If

                        If Not xlsConnection Is Nothing Then
                            If Not xlsConnection.State = ConnectionState.Closed Then
                                xlsConnection.Close()
                            End If
                            xlsConnection.Dispose()
                            xlsConnection = Nothing
                        End If
                        If Not taskResultTable Is Nothing Then
                            taskResultTable.Dispose()
                            taskResultTable = Nothing
                        End If
                        If Not taskResultSet Is Nothing Then
                            taskResultSet.Dispose()
                            taskResultSet = Nothing
                        End If
                    End If
                End If
                ' Set even when disposing is False.
                Me.disposedValue = True
            End Sub


#Region " IDisposable Support "
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region


            ''' <summary>
            ''' Always reads 0, and assignments are ignored; the results loaders never read it.
            ''' </summary>
            Public Property TotalRowCount As Long Implements IActivityHandler.TotalRowCount
                Get

                End Get
                Set(ByVal value As Long)

                End Set
            End Property

            ''' <summary>
            ''' Always 0; the results loaders never page.
            ''' </summary>
            Public ReadOnly Property PageRowCount As Long Implements IActivityHandler.PageRowCount
                Get

                End Get
            End Property
        End Class

        Private Class TaskDetailsSaveHandler
            Implements IActivityHandler
            Implements IDisposable

            ''' <summary>
            ''' Writes the detailed log into one or more sheets. Each OnBeginPage creates a new
            ''' sheet for up to 65535 rows, and each OnEndPage inserts that page's rows and closes
            ''' the page's connection. OnPrepare and OnEnd do nothing.
            ''' </summary>
            Private disposedValue As Boolean = False        ' To detect redundant calls
            ''' <summary>
            ''' Needed for CreateSheet, AddRow(DataTable) and the status updater.
            ''' </summary>
            Private _viewer As TaskValidationActivityViewer
            ''' <summary>
            ''' The workbook connection string, used for each page's CREATE and connection.
            ''' </summary>
            Private xlsConnectionString As String
            Private connection As OleDbConnection
            ''' <summary>
            ''' The connection of the current page, opened in OnBeginPage and closed in OnEndPage.
            ''' </summary>
            Private xlsConnection As OleDbConnection
            Private rowCountCommand As OleDbCommand
            Private sheetCreateCommand As OleDbCommand
            ''' <summary>
            ''' Rows still to be written. The loader sets it, and each OnBeginPage takes one page
            ''' off it.
            ''' </summary>
            Private rowCount As Long
            ''' <summary>
            ''' The adapter of the current page, replaced by each OnBeginPage.
            ''' </summary>
            Private activityFileResultAdapter As OleDbDataAdapter
            Private activityFileResultSet As DataSet
            ''' <summary>
            ''' The current page's rows; AddRow writes here.
            ''' </summary>
            Private activityFileResultTable As DataTable
            ''' <summary>
            ''' Name of the current page's sheet.
            ''' </summary>
            Private sheetName As String
            ''' <summary>
            ''' Numbers the sheets: 0 uses the base name alone.
            ''' </summary>
            Private sheetNumber As Integer = 0
            ''' <summary>
            ''' Starts at 0, since rowCount is still 0 when field initializers run; OnBeginPage sets
            ''' the real page size.
            ''' </summary>
            Private maxRowCount As Integer = CInt(rowCount)
            ''' <summary>
            ''' Only stores the viewer and connection string; sheets are made per page.
            ''' </summary>
            Sub New(ByVal viewer As TaskValidationActivityViewer, ByVal xlsConnectionString As String)
                _viewer = viewer
                Me.xlsConnectionString = xlsConnectionString
            End Sub

            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False) Implements IActivityHandler.AddRow
                ' Rows arriving before the first OnBeginPage, such as the not-found row, are
                ' dropped.
                If Not activityFileResultTable Is Nothing Then
                    _viewer.AddRow(activityFileResultTable, values)
                End If
            End Sub


            Public Sub OnBeginPage() Implements IActivityHandler.OnBeginPage
                ' Splits the remaining row count into sheets of at most 65535 rows and takes that
                ' page off TotalRowCount. When TotalRowCount reaches zero, the paging loop in
                ' LoadDetailedActivityLog ends. For 140000 rows the pages hold 65535, 65535 and
                ' 8930 rows, and TotalRowCount is then 0.
                If rowCount >= 65535 Then
                    maxRowCount = 65535
                    rowCount -= 65535
                Else
                    maxRowCount = CInt(rowCount)
                    rowCount = 0
                End If
                ' The marquee runs while the sheet is created and its table filled.
                _viewer.processStatusUpdater.MarqueeStyle = True
                ' Every page gets its own new sheet and its own connection, and OnEndPage closes
                ' that connection again. The sheet must exist before the SELECT below fills the
                ' DataSet from it. CreateResultSheet returns an empty name when the CREATE fails.
                sheetName = CreateResultSheet(xlsConnectionString, sheetNumber)
                ' The next page gets the next number.
                sheetNumber += 1
                ' A fresh connection for this page, closed in OnEndPage.
                xlsConnection = New OleDbConnection(xlsConnectionString)
                xlsConnection.Open()

                ' The SELECT on the new sheet gives the table its columns.
                activityFileResultAdapter = New OleDbDataAdapter(SQLText.SelectFROMPrefix + sheetName + SQLText.SelectSuffix, xlsConnection)
                activityFileResultSet = New DataSet
                ' The DataSet table is named TaskDataSheet, the name Update uses.
                activityFileResultAdapter.Fill(activityFileResultSet, ComponentBaseName.TaskDataSheet)
                activityFileResultTable = activityFileResultSet.Tables(0)
                ' The INSERT text is the prefix, the sheet name and the column list constant.
                activityFileResultAdapter.InsertCommand = New OleDbCommand(SQLText.InsertName + sheetName + ComponentBaseName.DetailReportInsertColumns, xlsConnection)
                ' Parameters bind to DataTable columns by source column name. Their order follows
                ' the INSERT text built from DetailReportInsertColumns, not the order of the
                ' values array.
                activityFileResultAdapter.InsertCommand.Parameters.Add(ComponentBaseName.SourceParameterName, OleDbType.VarChar, 1024, ComponentBaseName.SourceColumnName)
                activityFileResultAdapter.InsertCommand.Parameters.Add(ComponentBaseName.SourceTypeParameterName, OleDbType.VarChar, 1024, ComponentBaseName.SourceTypeColumnCaption)
                activityFileResultAdapter.InsertCommand.Parameters.Add(ComponentBaseName.DetailReportAdditionalData, OleDbType.VarChar, 1024, ComponentBaseName.SourceLibraryColumnCaption)
                activityFileResultAdapter.InsertCommand.Parameters.Add(ComponentBaseName.DestinationParameterName, OleDbType.VarChar, 1024, ComponentBaseName.DestinationColumnName)
                activityFileResultAdapter.InsertCommand.Parameters.Add(ComponentBaseName.DestinationTypeParameterName, OleDbType.VarChar, 1024, ComponentBaseName.DestinationTypeColumnCaption)
                activityFileResultAdapter.InsertCommand.Parameters.Add(ComponentBaseName.DestinationPathParameterName, OleDbType.VarChar, 1024, ComponentBaseName.DestinationPathColumnCaption)
                ' Size parameters bind to the sheet's size column names, which differ from the
                ' log's column names.
                activityFileResultAdapter.InsertCommand.Parameters.Add(ComponentBaseName.SourceSizeParameterName, OleDbType.VarChar, 1024).SourceColumn = ComponentBaseName.SourceSizeSheetColumnName
                activityFileResultAdapter.InsertCommand.Parameters.Add(ComponentBaseName.DestinationSizeParameterName, OleDbType.VarChar, 1024).SourceColumn = ComponentBaseName.DestinationSizeSheetColumnName
                ' Compression binds as Double and start time as Date.
                activityFileResultAdapter.InsertCommand.Parameters.Add(ComponentBaseName.CompressionParameterName, OleDbType.Double).SourceColumn = ComponentBaseName.CompressionPercentage
                activityFileResultAdapter.InsertCommand.Parameters.Add(ComponentBaseName.RemarksParameterName, OleDbType.VarChar, 1024).SourceColumn = ComponentBaseName.RemarksColumnName
                activityFileResultAdapter.InsertCommand.Parameters.Add(ComponentBaseName.ResultParameterName, OleDbType.VarChar, 1024).SourceColumn = ComponentBaseName.ResultColumnName
                activityFileResultAdapter.InsertCommand.Parameters.Add(ComponentBaseName.StartTimeParameterName, OleDbType.Date).SourceColumn = ComponentBaseName.StartTimeColumnName
                ' Marquee off, so per-row progress can show.
                _viewer.processStatusUpdater.MarqueeStyle = False
            End Sub

            ''' <summary>
            ''' Nothing to finish; each page was written at its own OnEndPage.
            ''' </summary>
            Public Sub OnEnd() Implements IActivityHandler.OnEnd
            End Sub

            Public Sub OnEndPage() Implements IActivityHandler.OnEndPage
                ' Reports the page as saved before its rows are inserted.
                _viewer.processStatusUpdater.OnProcessStatusUpdate(ComponentBaseName.SavingSheetText, 100)

                _viewer.processStatusUpdater.MarqueeStyle = True
                ' Inserts every row added to this page's table.
                activityFileResultAdapter.Update(activityFileResultSet, ComponentBaseName.TaskDataSheet)

                ' The page connection is closed here, so the next OnBeginPage opens a fresh one.
                If Not xlsConnection Is Nothing Then
                    If Not xlsConnection.State = ConnectionState.Closed Then
                        xlsConnection.Close()
                    End If
                    xlsConnection.Dispose()
                    xlsConnection = Nothing
                End If
            End Sub

            ''' <summary>
            ''' Nothing to do: sheets are created per page in OnBeginPage.
            ''' </summary>
            Public Sub OnPrepare() Implements IActivityHandler.OnPrepare
            End Sub

            Public ReadOnly Property ProcessText As String Implements IActivityHandler.ProcessText
                Get

                End Get
            End Property

            ' IDisposable
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                ' Releases whatever the last page left open.
                If Not Me.disposedValue Then
                    If disposing Then
                        If Not xlsConnection Is Nothing Then
                            If Not xlsConnection.State = ConnectionState.Closed Then
                                xlsConnection.Close()
                            End If

                            xlsConnection.Dispose()
                            xlsConnection = Nothing
                        End If
                        If Not activityFileResultAdapter Is Nothing Then
                            activityFileResultAdapter.Dispose()
                            activityFileResultAdapter = Nothing
                        End If
                        If Not activityFileResultTable Is Nothing Then
                            activityFileResultTable.Dispose()
                            activityFileResultTable = Nothing
                        End If
                        If Not activityFileResultSet Is Nothing Then
                            activityFileResultSet.Dispose()
                            activityFileResultSet = Nothing
                        End If
                    End If
                End If
                ' Set even when disposing is False.
                Me.disposedValue = True
            End Sub


#Region " IDisposable Support "
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region

            ''' <summary>
            ''' Builds the sheet's name and runs its CREATE through the viewer's CreateSheet.
            ''' </summary>
            Private Function CreateResultSheet(ByVal xlsConnectionString As String, ByVal sheetNumber As Integer) As String
                Dim strSheetName As String
                Try
                    ' Sheet 0 takes the bare DetailReportSheet name, and later sheets append their
                    ' number. Three pages give base, base1 and base2.
                    strSheetName = ComponentBaseName.DetailReportSheet & IIf(sheetNumber = 0, "", sheetNumber)
                    ' The CREATE text is the prefix, the sheet name and the DetailReportColumns
                    ' list.
                    Dim query As String = ComponentBaseName.TaskCreateSheetPrefix & strSheetName & ComponentBaseName.DetailReportColumns
                    If Not _viewer.CreateSheet(xlsConnectionString, query) Then
                        ' An empty name is returned when the CREATE failed.
                        strSheetName = ""
                    End If
                Catch ex As Exception
                    ' Only logged; the name built so far is returned.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.LogWriterHeader, ComponentBaseName.CreateSheetException, ex.Message)
                End Try
                Return strSheetName
            End Function


#Region "IActivityHandler "

            Public Property TotalRowCount As Long Implements IActivityHandler.TotalRowCount
                Get
                    ' Remaining rows; the paging loop runs while this is above 0.
                    Return rowCount
                End Get
                Set(ByVal value As Long)
                    ' Set once by the loader before paging starts.
                    rowCount = value
                End Set
            End Property

            Public ReadOnly Property PageRowCount As Long Implements IActivityHandler.PageRowCount
                Get
                    ' Size of the current page, set in OnBeginPage.
                    Return maxRowCount
                End Get
            End Property
#End Region
        End Class

        Private Class TaskErrorSaveHandler
            Implements IActivityHandler
            Implements IDisposable
            ''' <summary>
            ''' Same paging as TaskDetailsSaveHandler, but for the error layout, which has no
            ''' compression column. _sheetBaseName selects whether the sheets hold errors, ignored
            ''' files or overwritten files.
            ''' </summary>
            Private disposedValue As Boolean = False        ' To detect redundant calls
            ''' <summary>
            ''' Needed for CreateSheet, AddRow(DataTable) and the status updater.
            ''' </summary>
            Private _viewer As TaskValidationActivityViewer
            ''' <summary>
            ''' The workbook connection string for each page's CREATE and connection.
            ''' </summary>
            Private _xlsConnectionString As String
            ''' <summary>
            ''' This default applies when the two-argument constructor is used, as for the error
            ''' sheets in SaveResult.
            ''' </summary>
            Private _sheetBaseName As String = ComponentBaseName.ErrorReportSheet
            Private connection As OleDbConnection
            ''' <summary>
            ''' The current page's connection, opened in OnBeginPage and closed in OnEndPage.
            ''' </summary>
            Private xlsConnection As OleDbConnection
            Private rowCountCommand As OleDbCommand
            Private sheetCreateCommand As OleDbCommand
            ''' <summary>
            ''' Rows still to be written, reduced by each OnBeginPage.
            ''' </summary>
            Private rowCount As Long

            Private connectionStringBuilder As System.Text.StringBuilder
            ''' <summary>
            ''' The current page's adapter, replaced by each OnBeginPage.
            ''' </summary>
            Private activityErrorsAdapter As OleDbDataAdapter
            Private activityErrorsSet As DataSet
            ''' <summary>
            ''' The current page's rows; AddRow writes here.
            ''' </summary>
            Private activityErrorsTable As DataTable
            ''' <summary>
            ''' Name of the current page's sheet.
            ''' </summary>
            Private sheetName As String
            ''' <summary>
            ''' Numbers the sheets: 0 uses the base name alone.
            ''' </summary>
            Private sheetNumber As Integer = 0
            ''' <summary>
            ''' Starts at 0 because rowCount is 0 when initializers run; OnBeginPage sets the real
            ''' size.
            ''' </summary>
            Private maxRowCount As Integer = CInt(rowCount)
            ''' <summary>
            ''' Uses the default error sheet base name.
            ''' </summary>
            Sub New(ByVal viewer As TaskValidationActivityViewer, ByVal xlsConnectionString As String)
                _viewer = viewer
                _xlsConnectionString = xlsConnectionString
            End Sub
            ''' <summary>
            ''' SaveResult passes the ignored or overwritten base name here.
            ''' </summary>
            Sub New(ByVal viewer As TaskValidationActivityViewer, ByVal xlsConnectionString As String, ByVal sheetBaseName As String)
                _viewer = viewer
                _xlsConnectionString = xlsConnectionString
                _sheetBaseName = sheetBaseName
            End Sub
            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False) Implements IActivityHandler.AddRow
                ' Rows added before the first OnBeginPage are dropped.
                If Not activityErrorsTable Is Nothing Then
                    _viewer.AddRow(activityErrorsTable, values)
                End If
            End Sub
            Public Sub OnBeginPage() Implements IActivityHandler.OnBeginPage
                ' Same paging as TaskDetailsSaveHandler. A sheet holds at most 65535 rows, and the
                ' rest stays in TotalRowCount for the next page. For 70000 rows the pages hold
                ' 65535 and 4465. This handler also backs the ignored and overwritten sheets, each
                ' with its own base name.
                If rowCount >= 65535 Then
                    maxRowCount = 65535
                    rowCount -= 65535
                Else
                    maxRowCount = CInt(rowCount)
                    rowCount = 0
                End If
                ' Marquee on while the sheet is created.
                _viewer.processStatusUpdater.MarqueeStyle = True
                ' An empty name comes back if the CREATE failed.
                sheetName = CreateErrorSheet(_xlsConnectionString, sheetNumber)
                ' The next page gets the next number.
                sheetNumber = sheetNumber + 1
                ' A fresh connection for this page.
                xlsConnection = New OleDbConnection(_xlsConnectionString)
                xlsConnection.Open()

                ' The SELECT on the new sheet gives the table its columns.
                activityErrorsAdapter = New OleDbDataAdapter(SQLText.SelectFROMPrefix + sheetName + SQLText.SelectSuffix, xlsConnection)
                activityErrorsSet = New DataSet
                ' The DataSet table is named ErrorDataSheet, which Update uses.
                activityErrorsAdapter.Fill(activityErrorsSet, ComponentBaseName.ErrorDataSheet)
                activityErrorsTable = activityErrorsSet.Tables(0)
                ' The INSERT text is the prefix, the sheet name and the error column list.
                activityErrorsAdapter.InsertCommand = New OleDbCommand(SQLText.InsertName + sheetName + ComponentBaseName.ErrorLogReportInsertColumns, xlsConnection)
                ' Eleven parameters, bound by source column name; there is no compression
                ' parameter.
                activityErrorsAdapter.InsertCommand.Parameters.Add(ComponentBaseName.SourceParameterName, OleDbType.VarChar, 1024, ComponentBaseName.SourceColumnName)
                activityErrorsAdapter.InsertCommand.Parameters.Add(ComponentBaseName.SourceTypeParameterName, OleDbType.VarChar, 1024, ComponentBaseName.SourceTypeColumnCaption)
                activityErrorsAdapter.InsertCommand.Parameters.Add(ComponentBaseName.ErrorReportAdditionalData, OleDbType.VarChar, 1024, ComponentBaseName.SourceLibraryColumnCaption)
                activityErrorsAdapter.InsertCommand.Parameters.Add(ComponentBaseName.DestinationParameterName, OleDbType.VarChar, 1024, ComponentBaseName.DestinationColumnName)
                activityErrorsAdapter.InsertCommand.Parameters.Add(ComponentBaseName.DestinationTypeParameterName, OleDbType.VarChar, 1024, ComponentBaseName.DestinationTypeColumnCaption)
                activityErrorsAdapter.InsertCommand.Parameters.Add(ComponentBaseName.DestinationPathParameterName, OleDbType.VarChar, 1024, ComponentBaseName.DestinationPathColumnCaption)
                ' Size parameters bind to the sheet's size column names.
                activityErrorsAdapter.InsertCommand.Parameters.Add(ComponentBaseName.SourceSizeParameterName, OleDbType.VarChar, 1024).SourceColumn = ComponentBaseName.SourceSizeSheetColumnName
                activityErrorsAdapter.InsertCommand.Parameters.Add(ComponentBaseName.DestinationSizeParameterName, OleDbType.VarChar, 1024).SourceColumn = ComponentBaseName.DestinationSizeSheetColumnName
                activityErrorsAdapter.InsertCommand.Parameters.Add(ComponentBaseName.RemarksParameterName, OleDbType.VarChar, 1024).SourceColumn = ComponentBaseName.RemarksColumnName
                activityErrorsAdapter.InsertCommand.Parameters.Add(ComponentBaseName.ResultParameterName, OleDbType.VarChar, 1024).SourceColumn = ComponentBaseName.ResultColumnName
                activityErrorsAdapter.InsertCommand.Parameters.Add(ComponentBaseName.StartTimeParameterName, OleDbType.Date).SourceColumn = ComponentBaseName.StartTimeColumnName
                ' Marquee off for per-row progress.
                _viewer.processStatusUpdater.MarqueeStyle = False
            End Sub
            ''' <summary>
            ''' Nothing to finish; each page was written at its own OnEndPage.
            ''' </summary>
            Public Sub OnEnd() Implements IActivityHandler.OnEnd
            End Sub
            ''' <summary>
            ''' Inserts this page's rows and closes the page connection; the next OnBeginPage opens
            ''' a new sheet and connection.
            ''' </summary>
            Public Sub OnEndPage() Implements IActivityHandler.OnEndPage
                ' Reports the page as saved before inserting.
                _viewer.processStatusUpdater.OnProcessStatusUpdate(ComponentBaseName.SavingSheetText, 100)

                _viewer.processStatusUpdater.MarqueeStyle = True
                ' Inserts every row of this page's table.
                activityErrorsAdapter.Update(activityErrorsSet, ComponentBaseName.ErrorDataSheet)


                If Not xlsConnection Is Nothing Then
                    If Not xlsConnection.State = ConnectionState.Closed Then
                        xlsConnection.Close()
                    End If
                    xlsConnection.Dispose()
                    xlsConnection = Nothing
                End If
            End Sub
            ''' <summary>
            ''' Nothing to do: sheets are created per page.
            ''' </summary>
            Public Sub OnPrepare() Implements IActivityHandler.OnPrepare
            End Sub

            Public ReadOnly Property PageRowCount As Long Implements IActivityHandler.PageRowCount
                Get
                    ' Size of the current page.
                    Return maxRowCount
                End Get
            End Property

            Public ReadOnly Property ProcessText As String Implements IActivityHandler.ProcessText
                Get
                    ' Fixed text for the error, ignored and overwritten sheets alike.
                    Return ComponentBaseName.TaskTaskErrorSaveProcessText
                End Get
            End Property

            Public Property TotalRowCount As Long Implements IActivityHandler.TotalRowCount
                Get
                    ' Remaining rows; paging continues while this is above 0.
                    Return rowCount
                End Get
                Set(ByVal value As Long)
                    ' Set once by the loader before paging starts.
                    rowCount = value
                End Set
            End Property

            ' IDisposable
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                ' Releases whatever the last page left open.
                If Not Me.disposedValue Then
                    If disposing Then

                        If Not activityErrorsAdapter Is Nothing Then
                            activityErrorsAdapter.Dispose()
                            activityErrorsAdapter = Nothing
                        End If
                        If Not activityErrorsTable Is Nothing Then
                            activityErrorsTable.Dispose()
                            activityErrorsTable = Nothing
                        End If
                        If Not activityErrorsSet Is Nothing Then
                            activityErrorsSet.Dispose()
                            activityErrorsSet = Nothing
                        End If
                        If Not xlsConnection Is Nothing Then
                            If Not xlsConnection.State = ConnectionState.Closed Then
                                xlsConnection.Close()
                            End If
                            xlsConnection.Dispose()
                            xlsConnection = Nothing
                        End If
                    End If
                End If
                ' Set even when disposing is False.
                Me.disposedValue = True
            End Sub
#Region " IDisposable Support "
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region
            ''' <summary>
            ''' Builds the sheet's name from the base name and page number and runs its CREATE.
            ''' </summary>
            Private Function CreateErrorSheet(ByVal xlsConnectionString As String, ByVal sheetNumber As Integer) As String
                Dim strSheetName As String
                Try
                    ' Page 0 uses the base name alone, and later pages append their number: base,
                    ' base1 and base2 for three pages. The separate base names passed in by
                    ' SaveResult keep the error, ignored and overwritten sheets apart in one
                    ' workbook.
                    strSheetName = _sheetBaseName & IIf(sheetNumber = 0, "", sheetNumber)
                    ' The CREATE text is the prefix, the sheet name and the ErrorLogReportColumns
                    ' list.
                    Dim query As String = ComponentBaseName.TaskCreateSheetPrefix & strSheetName & ComponentBaseName.ErrorLogReportColumns
                    If Not _viewer.CreateSheet(xlsConnectionString, query) Then
                        ' An empty name is returned when the CREATE failed.
                        strSheetName = ""
                    End If
                Catch ex As Exception
                    ' Only logged; the name built so far is returned.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentBaseName.LogWriterHeader, ComponentBaseName.CreateSheetException, ex.Message)
                End Try
                Return strSheetName
            End Function
        End Class

#End Region

        ''' <summary>
        ''' This is the sink all loaders write to. A paged loader sets TotalRowCount and calls
        ''' OnPrepare once. Then, for each page, it calls OnBeginPage, AddRow up to PageRowCount
        ''' times and OnEndPage. It calls OnEnd last. The statistics, settings and results loaders
        ''' skip OnBeginPage and call OnEndPage once. The grid path of the detailed and error
        ''' loaders calls neither OnBeginPage nor OnEndPage.
        ''' </summary>
        Private Interface IActivityHandler

            ''' <summary>
            ''' Called once before any rows. The grid clears and locks here; the statistics and
            ''' results handlers build their tables.
            ''' </summary>
            Sub OnPrepare()
            ''' <summary>
            ''' Starts a page. The detail and error save handlers create a new sheet here.
            ''' </summary>
            Sub OnBeginPage()
            ''' <summary>
            ''' Ends a page. The save handlers insert the page's rows here; the grid resets its
            ''' count.
            ''' </summary>
            Sub OnEndPage()
            ''' <summary>
            ''' Called last, also after a failure. The grid releases its redraw lock here.
            ''' </summary>
            Sub OnEnd()
            ''' <summary>
            ''' isHeader makes a grid row bold, isLinkRow makes it a link row, and isError paints it
            ''' red. The save handlers ignore all three flags.
            ''' </summary>
            Sub AddRow(ByVal values As Object(), Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False)
            ''' <summary>
            ''' Text used for status updates and error captions during the load.
            ''' </summary>
            ReadOnly Property ProcessText As String
            ''' <summary>
            ''' Rows the current page may hold.
            ''' </summary>
            ReadOnly Property PageRowCount As Long
            ''' <summary>
            ''' Rows still to be written; the paged loops run while it is above 0.
            ''' </summary>
            Property TotalRowCount As Long
        End Interface
    End Class
End Namespace
