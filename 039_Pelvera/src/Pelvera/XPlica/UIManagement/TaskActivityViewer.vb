' Builds the pages of a viewer that shows a task's activity: statistics, summary, detailed and
' error logs, the X301 detailed and error reports, settings and resolution tips. The constructor
' creates each page view and takes the grids, browsers, combo boxes, buttons and labels out of the
' filterable pages through IFilterableActivityPageView. It stores them in fields and attaches this
' class's event handlers to them. Grids with link rows share the key and mouse handlers, and each
' filterable page sends all of its status buttons to one shared handler. Finally it adds every
' page field to the page list in a fixed order and turns on serialization and log-folder opening.
Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis
Imports System.Security.Permissions
Imports System.Windows.Interop
Imports PelveraTaskScheduler
Imports Pelvera.Windows.UI.Forms.StateManagement

Namespace Pelvera.XPlica.UIManagement
    Partial Public Class TaskActivityViewer
        Inherits TaskActivityViewerBase
        ''' <summary>
        ''' Starts False; the constructor never changes it.
        ''' </summary>
        Private IsLeftButtonUsed As Boolean = False
        ''' <summary>
        ''' Page views of the viewer. Each one is declared through the advanced page interface, even
        ''' where the object behind it is a filterable or browser page. All eleven page fields are
        ''' appended to the page list at the end of the constructor.
        ''' </summary>
        Private _taskStatisticsView As Controls.IAdvancedActivityPageView
        Private _migrationSettingsActivityView As Controls.IAdvancedActivityPageView
        Private _summaryActivityView As Controls.IAdvancedActivityPageView
        Private _detailedActivityView As Controls.IAdvancedActivityPageView

        ''' <summary>
        ''' Page views for the X301 detailed and error reports. Their grids react to cell content
        ''' clicks rather than to a double click on a row.
        ''' </summary>
        Private _detailedActivityViewForX301 As Controls.IAdvancedActivityPageView
        Private _errorActivityViewForX301 As Controls.IAdvancedActivityPageView
        Private _ignoredActivityView As Controls.IAdvancedActivityPageView
        Private _overwrittenActivityView As Controls.IAdvancedActivityPageView
        Private _errorActivityView As Controls.IAdvancedActivityPageView
        Private _settingsActivityView As Controls.IAdvancedActivityPageView
        Private _resolutionActivityView As Controls.IAdvancedActivityPageView
        ''' <summary>
        ''' Toolbar controls taken from the filterable pages by casting. Each cast fixes the
        ''' concrete type the page must expose: a different control type makes DirectCast throw
        ''' InvalidCastException while the viewer is being built.
        ''' </summary>
        Private _detailedActivityFilterToolStripCombo As ToolStripComboBox
        Private _ignoredActivityFilterToopStripCombo As ToolStripComboBox
        Private _overwrittenActivityFilterToolStripCombo As ToolStripComboBox
        Private _errorActivityFilterToolStripCombo As ToolStripComboBox
        Private _errorActivityGroupByLabel As ToolStripLabel
        Private _detailedActivityGroupByLabel As ToolStripLabel
        Private _detailedActivityViewByLabel As ToolStripLabel
        Private _errorActivityViewByLabel As ToolStripLabel
        Private _detailedActivityViewFilterToolStripCombo As ToolStripComboBox
        Private _errorActivityViewFilterToolStripCombo As ToolStripComboBox
        ''' <summary>
        ''' Status and view toggle buttons of the detailed page (first group) and the error page
        ''' (second group). The four status buttons of each page share one CheckedChanged handler,
        ''' which receives the clicked button as sender.
        ''' </summary>
        Private _detailedErrorActivityFilterToolStripButton As ToolStripButton
        Private _detailedWarningActivityFilterToolStripButton As ToolStripButton
        Private _detailedIgnoredActivityFilterToolStripButton As ToolStripButton
        Private _detailedSuccessActivityFilterToolStripButton As ToolStripButton
        Private _detailedSimpleViewActivityFilterToolStripButton As ToolStripButton
        Private _detailedAdvancedViewActivityFilterToolStripButton As ToolStripButton
        Private _detailedResolutionTipActivityFilterToolStripButton As ToolStripButton
        Private _erroredActivityFilterToolStripButton As ToolStripButton
        Private _erroredWarningActivityToolStripButton As ToolStripButton
        Private _erroredIgnoredActivityToolStripButton As ToolStripButton
        Private _erroredSuccessActivityFilterToolStripButton As ToolStripButton
        Private _erroredSimpleViewActivityFilterToolStripButton As ToolStripButton
        Private _erroredAdvancedViewActivityFilterToolStripButton As ToolStripButton
        Private _erroredResolutionTipActivityFilterToolStripButton As ToolStripButton
        Private _ignoredStatusFilterToolStrip As ToolStrip
        ''' <summary>
        ''' Resolution tip browsers and toggles. Some are typed as CheckBox and one as
        ''' ToolStripButton, so code that reads them must match each declared type.
        ''' </summary>
        Private _errorActivityResolutionTipBrowser As System.Windows.Forms.WebBrowser
        Private _ignoredActivityResolutionTipBrowser As System.Windows.Forms.WebBrowser
        Private _detailedActivityResolutionTipBrowser As System.Windows.Forms.WebBrowser
        Private _detailedActivityResolutionTipCheckBox As System.Windows.Forms.CheckBox
        Private _errorActivityResolutionTipCheckBox As System.Windows.Forms.CheckBox
        Private _ignoredActivityResolutionTipCheckBox As System.Windows.Forms.ToolStripButton
        Private _summaryActivityGridView As System.Windows.Forms.DataGridView

        ''' <summary>
        ''' Grid controls behind the X301 report pages. The constructor reads them from the pages'
        ''' ContentView right after each page is created, so they refer to the grid each page owns.
        ''' </summary>
        Private _detailedActivityGridViewForX301 As System.Windows.Forms.DataGridView
        Private _errorActivitylogGridViewForX301 As System.Windows.Forms.DataGridView


        ''' <summary>
        ''' Grid controls behind the detailed and error pages. Both share the GridView_Icon_ToolTip
        ''' cell formatting handler.
        ''' </summary>
        Private _detailedActivityGridVew As System.Windows.Forms.DataGridView
        Private _errorActivityGridView As System.Windows.Forms.DataGridView
        ''' <summary>
        ''' Icon produced by ResizeIcon. The constructor fills it before it builds any page.
        ''' </summary>
        Private _icon As System.Drawing.Icon
        ''' <summary>
        ''' Shared across all instances. Every constructor call overwrites it, so it holds the task
        ''' type of the viewer built most recently, not of any particular instance.
        ''' </summary>
        Private Shared pTaskType As String = String.Empty
        ''' <summary>
        ''' Sets the task identity first and then builds every page. Handlers are attached before
        ''' the combo selections are set, so those handlers run during construction.
        ''' </summary>
        Sub New(ByVal taskName As String, ByVal taskType As String)
            ' The task name and type go into base properties; the task type is also copied to the
            ' shared field below.
            MyBase.TaskName = taskName

            MyBase.TaskType = taskType

            pTaskType = taskType

            ' Builds the icon before any page exists, so ResizeIcon cannot rely on the page
            ' fields.
            Me._icon = ResizeIcon()

            ' Starts with an empty page list; the Add calls at the end fill it.
            Me._taskActivityPages = New List(Of Controls.IActivityPageView)()
            Me._taskStatisticsView = New Controls.AdvancedActivityPageView(My.Resources.TaskStatistic)
            Me._taskStatisticsView.Description = My.Resources.TaskStatisticDescription
            Me._taskStatisticsView.BannerText = My.Resources.TaskStatisticBanner


            Me._summaryActivityView = New Controls.AdvancedActivityPageView(My.Resources.SummaryActivityCaption)
            Me._summaryActivityView.Description = My.Resources.SummaryActivityDescription
            Me._summaryActivityView.BannerText = My.Resources.SummaryActivityBanner
            'Global Change For Footer 
            Me._summaryActivityView.FooterText = My.Resources.SummaryActivityFooterText

            ' The summary grid opens a linked row on a double click. It shares the KeyDown and
            ' MouseUp handlers with both X301 report grids, so changes to those handlers affect
            ' all three grids.
            Me._summaryActivityGridView = Me._summaryActivityView.ContentView
            AddHandler Me._summaryActivityGridView.DoubleClick, New EventHandler(AddressOf Me.GridView_LinkRow_DoubleClick)
            AddHandler Me._summaryActivityGridView.KeyDown, New KeyEventHandler(AddressOf Me.GridView_LinkRow_KeyDown)
            AddHandler Me._summaryActivityGridView.MouseUp, New MouseEventHandler(AddressOf Me.GridView_LinkRow_MouseUp)

            ' Created as a filterable page even though the field has the advanced interface type.
            ' The casts to IFilterableActivityPageView further down depend on this concrete type.
            Me._detailedActivityView = New Controls.FilterableActivityPageView(My.Resources.DetailedActivityCaption)
            Me._detailedActivityView.Description = My.Resources.DetailedActivityDescription
            Me._detailedActivityView.BannerText = My.Resources.DetailedActivityBanner
            Me._detailedActivityGridVew = Me._detailedActivityView.ContentView
            ' Cell formatting is where icons and tooltips are applied. The handler therefore runs
            ' each time a cell is painted, not once per row.
            AddHandler Me._detailedActivityGridVew.CellFormatting,
            New DataGridViewCellFormattingEventHandler(AddressOf Me.GridView_Icon_ToolTip)

            'Detailed Activity for X-301
            Me._detailedActivityViewForX301 = New Controls.AdvancedActivityPageView(My.Resources.DetailedReportName)
            Me._detailedActivityViewForX301.Description = My.Resources.DetailedActivityDescription
            Me._detailedActivityViewForX301.BannerText = My.Resources.DetailedActivityBanner
            Me._detailedActivityGridViewForX301 = Me._detailedActivityViewForX301.ContentView
            ' The detailed X301 grid handles cell content clicks with GridView_CellContent_Click.
            ' The error X301 grid below uses GridView_CellContent_ClickErrorLog instead, so link
            ' cells in the two reports lead to different actions.
            AddHandler Me._detailedActivityGridViewForX301.CellContentClick, New DataGridViewCellEventHandler(AddressOf Me.GridView_CellContent_Click)
            AddHandler Me._detailedActivityGridViewForX301.KeyDown, New KeyEventHandler(AddressOf Me.GridView_LinkRow_KeyDown)
            AddHandler Me._detailedActivityGridViewForX301.MouseUp, New MouseEventHandler(AddressOf Me.GridView_LinkRow_MouseUp)

            'Error Report for X-301
            Me._errorActivityViewForX301 = New Controls.AdvancedActivityPageView(My.Resources.ErrorReportName)
            Me._errorActivityViewForX301.Description = My.Resources.ErroredActivityWarningDescription
            Me._errorActivityViewForX301.BannerText = My.Resources.ErrorReportBanner
            Me._errorActivitylogGridViewForX301 = Me._errorActivityViewForX301.ContentView
            AddHandler Me._errorActivitylogGridViewForX301.CellContentClick, New DataGridViewCellEventHandler(AddressOf Me.GridView_CellContent_ClickErrorLog)
            AddHandler Me._errorActivitylogGridViewForX301.KeyDown, New KeyEventHandler(AddressOf Me.GridView_LinkRow_KeyDown)
            AddHandler Me._errorActivitylogGridViewForX301.MouseUp, New MouseEventHandler(AddressOf Me.GridView_LinkRow_MouseUp)


            ' The detailed page exposes its resolution tip browser and the button that shows it.
            ' The button's CheckedChanged event drives ShowResolutionTip_CheckedChanged.
            Me._detailedActivityResolutionTipBrowser = DirectCast(DirectCast(Me._detailedActivityView, Controls.IFilterableActivityPageView).ResolutionTipBrowserControl, System.Windows.Forms.WebBrowser)
            Me._detailedResolutionTipActivityFilterToolStripButton = DirectCast(DirectCast(Me._detailedActivityView, Controls.IFilterableActivityPageView).ShowResolutionTipControl, ToolStripButton)
            AddHandler Me._detailedResolutionTipActivityFilterToolStripButton.CheckedChanged, New EventHandler(AddressOf Me.ShowResolutionTip_CheckedChanged)

            Me._detailedActivityViewFilterToolStripCombo = DirectCast(DirectCast(Me._detailedActivityView, Controls.IFilterableActivityPageView).ViewFilterControl, ToolStripComboBox)
            Me._detailedActivityFilterToolStripCombo = DirectCast(DirectCast(Me._detailedActivityView, Controls.IFilterableActivityPageView).FilterControl, ToolStripComboBox)
            ' The handler is attached before SelectedIndex is set. Moving the selection from -1 to
            ' 0 then raises SelectedIndexChanged, so DetailedFilter_SelectedIndexChanged runs
            ' here, while the simple/advanced buttons and the status buttons below are still
            ' unassigned. The combo must already hold at least one item, or setting index 0 throws
            ' ArgumentOutOfRangeException.
            AddHandler Me._detailedActivityFilterToolStripCombo.SelectedIndexChanged, New EventHandler(AddressOf Me.DetailedFilter_SelectedIndexChanged)
            Me._detailedActivityFilterToolStripCombo.SelectedIndex = 0
            Me._detailedSimpleViewActivityFilterToolStripButton = DirectCast(DirectCast(Me._detailedActivityView, Controls.IFilterableActivityPageView).SimpleViewControl, ToolStripButton)
            Me._detailedAdvancedViewActivityFilterToolStripButton = DirectCast(DirectCast(Me._detailedActivityView, Controls.IFilterableActivityPageView).AdvancedViewControl, ToolStripButton)
            ' The simple and advanced view buttons share ResultView_CheckedChanged. Toggling
            ' either one reaches the same handler, which receives the button as sender.
            AddHandler Me._detailedSimpleViewActivityFilterToolStripButton.CheckedChanged, New EventHandler(AddressOf Me.ResultView_CheckedChanged)
            AddHandler Me._detailedAdvancedViewActivityFilterToolStripButton.CheckedChanged, New EventHandler(AddressOf Me.ResultView_CheckedChanged)

            Me._detailedActivityViewByLabel = DirectCast(DirectCast(Me._detailedActivityView, Controls.IFilterableActivityPageView).ViewByControl, ToolStripLabel)
            Me._detailedActivityViewFilterToolStripCombo = DirectCast(DirectCast(Me._detailedActivityView, Controls.IFilterableActivityPageView).ViewFilterControl, ToolStripComboBox)
            ' Same order as the filter combo: ViewFilter_SelectedIndexChanged fires when index 0
            ' is selected, before the detailed status buttons are wired further down.
            AddHandler Me._detailedActivityViewFilterToolStripCombo.SelectedIndexChanged, New EventHandler(AddressOf Me.ViewFilter_SelectedIndexChanged)
            Me._detailedActivityViewFilterToolStripCombo.SelectedIndex = 0

            ' The error page is built the same way as the detailed page and shares its
            ' CellFormatting handler. Its toolbar controls are looked up through the same
            ' filterable interface.
            Me._errorActivityView = New Controls.FilterableActivityPageView(My.Resources.ErrorActivityCaption)
            Me._errorActivityView.Description = My.Resources.ErroredActivityWarningDescription
            Me._errorActivityView.BannerText = My.Resources.ErroredActivityBanner
            Me._errorActivityGridView = Me._errorActivityView.ContentView
            AddHandler Me._errorActivityGridView.CellFormatting,
            New DataGridViewCellFormattingEventHandler(AddressOf Me.GridView_Icon_ToolTip)

            Me._errorActivityResolutionTipBrowser = DirectCast(DirectCast(Me._errorActivityView, Controls.IFilterableActivityPageView).ResolutionTipBrowserControl, System.Windows.Forms.WebBrowser)
            Me._erroredResolutionTipActivityFilterToolStripButton = DirectCast(DirectCast(Me._errorActivityView, Controls.IFilterableActivityPageView).ShowResolutionTipControl, ToolStripButton)
            Me._errorActivityGroupByLabel = DirectCast(DirectCast(Me._errorActivityView, Controls.IFilterableActivityPageView).GroupByControl, ToolStripLabel)
            Me._errorActivityFilterToolStripCombo = DirectCast(DirectCast(Me._errorActivityView, Controls.IFilterableActivityPageView).FilterControl, ToolStripComboBox)
            ' The filter combo feeds ErrorFilter_SelectionCommitChanged through
            ' SelectedIndexChanged. Setting index 0 right after invokes it during construction,
            ' before the error status buttons are assigned.
            AddHandler Me._errorActivityFilterToolStripCombo.SelectedIndexChanged, New EventHandler(AddressOf Me.ErrorFilter_SelectionCommitChanged)
            Me._errorActivityFilterToolStripCombo.SelectedIndex = 0
            Me._erroredActivityFilterToolStripButton = DirectCast(DirectCast(Me._errorActivityView, Controls.IFilterableActivityPageView).ErrorControl, ToolStripButton)
            ' Error, warning, success and ignored buttons all go to
            ' ViewErroredFilter_CheckedChanged. Every checked-state change on any of the four
            ' re-enters that single handler.
            AddHandler Me._erroredActivityFilterToolStripButton.CheckedChanged, New EventHandler(AddressOf Me.ViewErroredFilter_CheckedChanged)
            Me._erroredWarningActivityToolStripButton = DirectCast(DirectCast(Me._errorActivityView, Controls.IFilterableActivityPageView).WarningControl, ToolStripButton)
            AddHandler Me._erroredWarningActivityToolStripButton.CheckedChanged, New EventHandler(AddressOf Me.ViewErroredFilter_CheckedChanged)
            Me._erroredSuccessActivityFilterToolStripButton = DirectCast(DirectCast(Me._errorActivityView, Controls.IFilterableActivityPageView).SuccessControl, ToolStripButton)
            AddHandler Me._erroredSuccessActivityFilterToolStripButton.CheckedChanged, New EventHandler(AddressOf Me.ViewErroredFilter_CheckedChanged)
            Me._erroredIgnoredActivityToolStripButton = DirectCast(DirectCast(Me._errorActivityView, Controls.IFilterableActivityPageView).IgnoredControl, ToolStripButton)
            AddHandler Me._erroredIgnoredActivityToolStripButton.CheckedChanged, New EventHandler(AddressOf Me.ViewErroredFilter_CheckedChanged)
            Me._errorActivityViewFilterToolStripCombo = DirectCast(DirectCast(Me._errorActivityView, Controls.IFilterableActivityPageView).ViewFilterControl, ToolStripComboBox)
            ' Selecting index 0 runs ErrorViewFilter_SelectedIndexChanged. At that point all four
            ' error status buttons are already assigned.
            AddHandler Me._errorActivityViewFilterToolStripCombo.SelectedIndexChanged, New EventHandler(AddressOf Me.ErrorViewFilter_SelectedIndexChanged)
            Me._errorActivityViewFilterToolStripCombo.SelectedIndex = 0


            ' The detailed page's status buttons are wired only after the error page is complete.
            ' Their shared handler ViewDetailedFilter_CheckedChanged therefore cannot fire during
            ' the earlier combo selections.
            Me._detailedErrorActivityFilterToolStripButton = DirectCast(DirectCast(Me._detailedActivityView, Controls.IFilterableActivityPageView).ErrorControl, ToolStripButton)
            AddHandler Me._detailedErrorActivityFilterToolStripButton.CheckedChanged, New EventHandler(AddressOf Me.ViewDetailedFilter_CheckedChanged)
            Me._detailedWarningActivityFilterToolStripButton = DirectCast(DirectCast(Me._detailedActivityView, Controls.IFilterableActivityPageView).WarningControl, ToolStripButton)
            AddHandler Me._detailedWarningActivityFilterToolStripButton.CheckedChanged, New EventHandler(AddressOf Me.ViewDetailedFilter_CheckedChanged)
            Me._detailedIgnoredActivityFilterToolStripButton = DirectCast(DirectCast(Me._detailedActivityView, Controls.IFilterableActivityPageView).IgnoredControl, ToolStripButton)
            AddHandler Me._detailedIgnoredActivityFilterToolStripButton.CheckedChanged, New EventHandler(AddressOf Me.ViewDetailedFilter_CheckedChanged)
            Me._detailedSuccessActivityFilterToolStripButton = DirectCast(DirectCast(Me._detailedActivityView, Controls.IFilterableActivityPageView).SuccessControl, ToolStripButton)
            AddHandler Me._detailedSuccessActivityFilterToolStripButton.CheckedChanged, New EventHandler(AddressOf Me.ViewDetailedFilter_CheckedChanged)
            Me._detailedActivityGroupByLabel = DirectCast(DirectCast(Me._detailedActivityView, Controls.IFilterableActivityPageView).GroupByControl, ToolStripLabel)

            ' Settings are shown in a browser page. Navigating fires before the browser loads a
            ' target, so TaskDetailsBrowser_Navigating sees every link or address change and can
            ' cancel it through the event arguments.
            Me._settingsActivityView = New Controls.ActivityPageBrowserView(My.Resources.TaskSettings)
            Me._settingsActivityView.Description = My.Resources.TaskSettingsDescription
            Me._settingsActivityView.BannerText = My.Resources.TaskSettingsBanner
            AddHandler DirectCast(Me._settingsActivityView.ContentView, System.Windows.Forms.WebBrowser).Navigating, New System.Windows.Forms.WebBrowserNavigatingEventHandler(AddressOf Me.TaskDetailsBrowser_Navigating)

            ' Resolution tips get their own browser page. No handler is attached to its browser
            ' here.
            Me._resolutionActivityView = New Controls.ActivityPageBrowserView(My.Resources.ResolutionTipActivityCaption)
            Me._resolutionActivityView.Description = ""

            Me._resolutionActivityView.BannerText = My.Resources.ResolutionTipActivityBanner

            ' List keeps insertion order, so any code that walks the page list meets statistics
            ' first and the resolution page last. The position of each Add decides where each page
            ' sits in that sequence.
            Me._taskActivityPages.Add(Me._taskStatisticsView)
            Me._taskActivityPages.Add(Me._summaryActivityView)
            Me._taskActivityPages.Add(Me._errorActivityView)
            Me._taskActivityPages.Add(Me._ignoredActivityView)
            Me._taskActivityPages.Add(Me._overwrittenActivityView)
            Me._taskActivityPages.Add(Me._detailedActivityView)
            Me._taskActivityPages.Add(Me._detailedActivityViewForX301)
            Me._taskActivityPages.Add(Me._errorActivityViewForX301)
            Me._taskActivityPages.Add(Me._migrationSettingsActivityView)
            Me._taskActivityPages.Add(Me._settingsActivityView)
            Me._taskActivityPages.Add(Me._resolutionActivityView)
            ' Both flags are set only after the page list is complete.
            Me.CanSerialize = True
            Me.CanOpenLogFolder = True
        End Sub
    End Class
End Namespace
