' Builds a multi-page export task for activity logs. The constructor creates eleven pages (grid,
' toolbar-grid and browser pages), stores their grids, toolbars and tip browsers in fields, and
' wires their events to handlers defined elsewhere in the class. Initialize is later called with a
' page title and rebuilds that page's grid columns from empty, choosing column types and which
' toolbar pieces stay visible. Pages are matched by their Strings2 title, so those titles act as
' keys shared by the constructor, the Pages list and Initialize. Setting a SelectedIndex or a
' Checked value in either method raises change events, which can run sorting, visibility or export
' handlers.
Imports AppHost
Imports ExportWizard
Imports GridControls

Namespace ActivityLogExport
Partial Public Class ActivityLogReport
    Inherits ExportTaskBase

    ''' <summary>
    ''' Shared, so there is one value for all instances of the class. Each constructor call
    ''' overwrites it with its newTaskType, so it holds the type of the most recently constructed
    ''' report, not necessarily this instance's TaskType.
    ''' </summary>
    Private Shared CurrentTaskType As String = String.Empty
    Private isLoading As Boolean = False

    ''' <summary>
    ''' Sets the task identity first, then builds the pages in a fixed order. Each control field is
    ''' assigned before its handler is attached, and each handler is attached before its combo's
    ''' SelectedIndex is set. Pages is a new list, so two instances do not share pages, although
    ''' they do share CurrentTaskType.
    ''' </summary>
    Public Sub New(ByVal newTaskName As String, ByVal newTaskType As String)
        TaskName = newTaskName
        TaskType = newTaskType
        CurrentTaskType = newTaskType
        TaskIcon = CreateIcon()
        Pages = New List(Of ActivityPage)()

        ' GridPage, ToolbarGridPage and BrowserPage objects are each cast to ActivityPage for
        ' Description and ContentView. CType throws InvalidCastException if a page or its
        ' ContentView is not of the cast type, so changing a page's class must keep these casts
        ' valid.
        overviewPage = New GridPage(Strings2.OverviewPageTitle())
        CType(overviewPage, ActivityPage).Description = Strings2.OverviewPageDescription()
        overviewPage.BannerText = Strings2.OverviewPageBanner()

        tasksPage = New GridPage(Strings2.TasksPageTitle())
        CType(tasksPage, ActivityPage).Description = Strings2.TasksPageDescription()
        tasksPage.BannerText = Strings2.TasksPageBanner()
        tasksPage.FooterText = Strings2.TasksPageFooter()
        ' Grid_KeyDown and Grid_MouseUp are also attached to the sources and targets grids. Those
        ' handlers have to tell the grids apart from their sender.
        tasksGrid = CType(CType(tasksPage, ActivityPage).ContentView, DataGridView)
        AddHandler tasksGrid.DoubleClick, AddressOf TasksGrid_DoubleClick
        AddHandler tasksGrid.KeyDown, AddressOf Grid_KeyDown
        AddHandler tasksGrid.MouseUp, AddressOf Grid_MouseUp

        settingsPage = New GridPage(Strings2.SettingsPageTitle())
        CType(settingsPage, ActivityPage).Description = Strings2.SettingsPageDescription()
        settingsPage.BannerText = Strings2.SettingsPageBanner()

        activityPage = New ToolbarGridPage(Strings2.ActivityPageTitle())
        CType(activityPage, ActivityPage).Description = Strings2.ActivityPageDescription()
        activityPage.BannerText = Strings2.ActivityPageBanner()
        activityGrid = CType(CType(activityPage, ActivityPage).ContentView, DataGridView)
        ' Grid_CellFormatting is shared by the activity and summary grids. After Initialize, their
        ' columns match except that only the activity grid has a Duration column, so the
        ' formatting code has to cope with that column being absent.
        AddHandler activityGrid.CellFormatting, AddressOf Grid_CellFormatting

        sourcesPage = New GridPage(Strings2.SourcesPageTitle())
        CType(sourcesPage, ActivityPage).Description = Strings2.ActivityPageDescription()
        sourcesPage.BannerText = Strings2.ActivityPageBanner()
        sourcesGrid = CType(CType(sourcesPage, ActivityPage).ContentView, DataGridView)
        ' CellContentClick fires for clicks on cell content, such as the View, Edit and Delete
        ' link columns that Initialize adds to this grid and to the targets grid.
        AddHandler sourcesGrid.CellContentClick, AddressOf SourcesGrid_CellContentClick
        AddHandler sourcesGrid.KeyDown, AddressOf Grid_KeyDown
        AddHandler sourcesGrid.MouseUp, AddressOf Grid_MouseUp

        targetsPage = New GridPage(Strings2.TargetsPageTitle())
        CType(targetsPage, ActivityPage).Description = Strings2.ResultsPageDescription()
        targetsPage.BannerText = Strings2.TargetsPageBanner()
        targetsGrid = CType(CType(targetsPage, ActivityPage).ContentView, DataGridView)
        AddHandler targetsGrid.CellContentClick, AddressOf TargetsGrid_CellContentClick
        AddHandler targetsGrid.KeyDown, AddressOf Grid_KeyDown
        AddHandler targetsGrid.MouseUp, AddressOf Grid_MouseUp

        ' The tip browser and its toggle come from the toolbar part of the activity page. Changing
        ' the toggle's Checked state runs UpdateDetailsVisibility.
        activityTipBrowser = CType(CType(activityPage, ToolbarPage).ResolutionTipBrowserControl, WebBrowser)
        activityShowTipButton = CType(CType(activityPage, ToolbarPage).ShowResolutionTipControl, ToolStripButton)
        AddHandler activityShowTipButton.CheckedChanged, AddressOf UpdateDetailsVisibility
        activityViewFilterCombo = CType(CType(activityPage, ToolbarPage).ViewFilterControl, ToolStripComboBox)
        activityFilterCombo = CType(CType(activityPage, ToolbarPage).FilterControl, ToolStripComboBox)
        ' The handler is attached before SelectedIndex is set to 0, so the assignment can run
        ' ApplyColumnSortAndVisibility during construction. The combo must already hold at least
        ' one item, otherwise setting index 0 throws ArgumentOutOfRangeException.
        AddHandler activityFilterCombo.SelectedIndexChanged, AddressOf ApplyColumnSortAndVisibility
        activityFilterCombo.SelectedIndex = 0
        activitySimpleViewButton = CType(CType(activityPage, ToolbarPage).SimpleViewControl, ToolStripButton)
        activityAdvancedViewButton = CType(CType(activityPage, ToolbarPage).AdvancedViewControl, ToolStripButton)
        ' Simple and advanced view share SetOptionalColumnsVisible. If both buttons change state
        ' in one action, the handler runs once for each button.
        AddHandler activitySimpleViewButton.CheckedChanged, AddressOf SetOptionalColumnsVisible
        AddHandler activityAdvancedViewButton.CheckedChanged, AddressOf SetOptionalColumnsVisible
        activityViewByLabel = CType(CType(activityPage, ToolbarPage).ViewByControl, ToolStripLabel)
        activityViewFilterCombo = CType(CType(activityPage, ToolbarPage).ViewFilterControl, ToolStripComboBox)
        ' ApplyPrimaryColumnVisibility is attached before the index is set to 0, so it can run
        ' right away during construction.
        AddHandler activityViewFilterCombo.SelectedIndexChanged, AddressOf ApplyPrimaryColumnVisibility
        activityViewFilterCombo.SelectedIndex = 0

        summaryPage = New ToolbarGridPage(Strings2.SummaryPageTitle())
        CType(summaryPage, ActivityPage).Description = Strings2.ResultsPageDescription()
        summaryPage.BannerText = Strings2.SummaryPageBanner()
        summaryGrid = CType(CType(summaryPage, ActivityPage).ContentView, DataGridView)
        AddHandler summaryGrid.CellFormatting, AddressOf Grid_CellFormatting
        summaryTipBrowser = CType(CType(summaryPage, ToolbarPage).ResolutionTipBrowserControl, WebBrowser)
        summaryShowTipButton = CType(CType(summaryPage, ToolbarPage).ShowResolutionTipControl, ToolStripButton)
        summaryGroupByLabel = CType(CType(summaryPage, ToolbarPage).GroupByControl, ToolStripLabel)
        summaryFilterCombo = CType(CType(summaryPage, ToolbarPage).FilterControl, ToolStripComboBox)
        ' Changing the group-by selection on the summary page runs ApplySortByGroupSelection.
        ' Initialize also reads this index to choose between the group-name and account-name
        ' columns.
        AddHandler summaryFilterCombo.SelectedIndexChanged, AddressOf ApplySortByGroupSelection
        summaryFilterCombo.SelectedIndex = 0
        summaryErrorButton = CType(CType(summaryPage, ToolbarPage).ErrorControl, ToolStripButton)
        ' All four summary severity buttons (error, warning, success, ignored) route
        ' CheckedChanged to RunPrimaryExport, so each toggle runs it once. The activity page's
        ' four buttons below go to RunSecondaryExport instead.
        AddHandler summaryErrorButton.CheckedChanged, AddressOf RunPrimaryExport
        summaryWarningButton = CType(CType(summaryPage, ToolbarPage).WarningControl, ToolStripButton)
        AddHandler summaryWarningButton.CheckedChanged, AddressOf RunPrimaryExport
        summarySuccessButton = CType(CType(summaryPage, ToolbarPage).SuccessControl, ToolStripButton)
        AddHandler summarySuccessButton.CheckedChanged, AddressOf RunPrimaryExport
        summaryIgnoredButton = CType(CType(summaryPage, ToolbarPage).IgnoredControl, ToolStripButton)
        AddHandler summaryIgnoredButton.CheckedChanged, AddressOf RunPrimaryExport
        summaryViewFilterCombo = CType(CType(summaryPage, ToolbarPage).ViewFilterControl, ToolStripComboBox)
        ' ApplyTertiaryColumnVisibility runs when Initialize sets this combo's index to 1 on the
        ' summary page, which happens after that page's columns exist.
        AddHandler summaryViewFilterCombo.SelectedIndexChanged, AddressOf ApplyTertiaryColumnVisibility
        summaryFilterCombo.SelectedIndex = 0

        ' Initialize never changes these four buttons' Checked state, so their state carries over
        ' between rebuilds of the activity page.
        activityErrorButton = CType(CType(activityPage, ToolbarPage).ErrorControl, ToolStripButton)
        AddHandler activityErrorButton.CheckedChanged, AddressOf RunSecondaryExport
        activityWarningButton = CType(CType(activityPage, ToolbarPage).WarningControl, ToolStripButton)
        AddHandler activityWarningButton.CheckedChanged, AddressOf RunSecondaryExport
        activityIgnoredButton = CType(CType(activityPage, ToolbarPage).IgnoredControl, ToolStripButton)
        AddHandler activityIgnoredButton.CheckedChanged, AddressOf RunSecondaryExport
        activitySuccessButton = CType(CType(activityPage, ToolbarPage).SuccessControl, ToolStripButton)
        AddHandler activitySuccessButton.CheckedChanged, AddressOf RunSecondaryExport
        ' Initialize reads activityGroupByLabel only to show it alongside the filter combo.
        activityGroupByLabel = CType(CType(activityPage, ToolbarPage).GroupByControl, ToolStripLabel)

        historyPage = New ToolbarGridPage(Strings2.HistoryPageTitle())
        CType(historyPage, ActivityPage).Description = Strings2.HistoryPageDescription()
        historyPage.BannerText = Strings2.HistoryPageBanner()
        ' Initialize uses the history page's status strip, tip button and tip browser only to hide
        ' them.
        historyStatusStrip = CType(CType(historyPage, ToolbarPage).StatusControl, ToolStrip)
        historyTipBrowser = CType(CType(historyPage, ToolbarPage).ResolutionTipBrowserControl, WebBrowser)
        historyShowTipButton = CType(CType(historyPage, ToolbarPage).ShowResolutionTipControl, ToolStripButton)

        schedulePage = New GridPage(Strings2.SchedulePageTitle())
        CType(schedulePage, ActivityPage).Description = Strings2.SchedulePageDescription()
        schedulePage.BannerText = Strings2.SchedulePageBanner()

        helpPage = New BrowserPage(Strings2.HelpPageTitle())
        CType(helpPage, ActivityPage).Description = Strings2.HelpPageDescription()
        helpPage.BannerText = Strings2.HelpPageBanner()
        ' Navigation in the help browser goes through HelpBrowser_Navigating. Initialize blanks
        ' this browser's DocumentText when the help page is built.
        AddHandler CType(CType(helpPage, ActivityPage).ContentView, WebBrowser).Navigating, AddressOf HelpBrowser_Navigating

        aboutPage = New BrowserPage(Strings2.AboutPageTitle())
        ' The About page gets an empty description and has no case in Initialize, so only the base
        ' initialization runs for it.
        CType(aboutPage, ActivityPage).Description = ""
        aboutPage.BannerText = Strings2.AboutPageBanner()

        ' Pages holds each page once, in this order. Initialize finds pages by title rather than
        ' by position, so reordering these calls does not change which columns a page gets.
        Pages.Add(overviewPage)
        Pages.Add(tasksPage)
        Pages.Add(summaryPage)
        Pages.Add(historyPage)
        Pages.Add(schedulePage)
        Pages.Add(activityPage)
        Pages.Add(sourcesPage)
        Pages.Add(targetsPage)
        Pages.Add(settingsPage)
        Pages.Add(helpPage)
        Pages.Add(aboutPage)

        ' Both calls run last, after Pages is filled and every handler is attached.
        ShowLicense(True)
        CheckAndHideOUConfig(True)

    End Sub

    ''' <summary>
    ''' Runs the base initialization, then rebuilds the page whose title equals pageViewName. Select
    ''' Case compares against each Strings2 title in turn and takes the first match, so the titles
    ''' must be distinct. A name that matches no case, such as the About title, gets only the base
    ''' step. Columns are cleared first, so calling Initialize again for the same page does not add
    ''' duplicate columns. Each grid case wraps its rebuild in LockWindowUpdate, called first with
    ''' the grid handle and then with IntPtr.Zero, and a new case should keep that pairing.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal pageViewName As String)
        MyBase.Initialize(pageViewName)
        Select Case pageViewName
            Case Strings2.OverviewPageTitle()
                Dim contentView As DataGridView = CType(CType(overviewPage, ActivityPage).ContentView, DataGridView)
                ' Locks the grid before rows and columns are cleared; the matching call with
                ' IntPtr.Zero at the end of the case releases it.
                GridHelper.LockWindowUpdate(contentView.Handle)
                contentView.Rows.Clear()
                contentView.Columns.Clear()

                ' Each column gets the same string as its name and header, so the Columns(name)
                ' lookups below find it.
                contentView.Columns.Add(Strings2.ColumnHeader(), Strings2.ColumnHeader())
                contentView.Columns.Add(Strings2.ColumnDescription(), Strings2.ColumnDescription())
                ' Sorting is turned off so rows stay in the order they are added.
                contentView.Columns(Strings2.ColumnHeader()).SortMode = DataGridViewColumnSortMode.NotSortable
                contentView.Columns(Strings2.ColumnDescription()).SortMode = DataGridViewColumnSortMode.NotSortable

                ' Setting Fill sizes the columns to the grid's width, and switching to None right
                ' after keeps those widths as fixed starting sizes instead of refitting them on
                ' every resize.
                contentView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                contentView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                GridHelper.ApplyLayout(contentView)
                ' The Window color makes the empty area below the rows match the cell background.
                contentView.BackgroundColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Window)
                GridHelper.LockWindowUpdate(IntPtr.Zero)
            Case Strings2.SettingsPageTitle()
                Dim contentView As DataGridView = CType(CType(settingsPage, ActivityPage).ContentView, DataGridView)
                GridHelper.LockWindowUpdate(contentView.Handle)
                contentView.Rows.Clear()
                contentView.Columns.Clear()

                ' The settings grid uses the same layout steps as the overview grid, with three
                ' fixed, non-sortable columns.
                contentView.Columns.Add(Strings2.ColumnHeader(), Strings2.ColumnHeader())
                contentView.Columns.Add(Strings2.ColumnAction(), Strings2.ColumnAction())
                contentView.Columns.Add(Strings2.ColumnReport(), Strings2.ColumnReport())
                contentView.Columns(Strings2.ColumnHeader()).SortMode = DataGridViewColumnSortMode.NotSortable
                contentView.Columns(Strings2.ColumnAction()).SortMode = DataGridViewColumnSortMode.NotSortable
                contentView.Columns(Strings2.ColumnReport()).SortMode = DataGridViewColumnSortMode.NotSortable

                contentView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                contentView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                GridHelper.ApplyLayout(contentView)
                contentView.BackgroundColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Window)
                GridHelper.LockWindowUpdate(IntPtr.Zero)
            Case Strings2.TasksPageTitle()
                Dim contentView As DataGridView = CType(CType(tasksPage, ActivityPage).ContentView, DataGridView)
                GridHelper.LockWindowUpdate(contentView.Handle)
                contentView.Rows.Clear()
                contentView.Columns.Clear()

                ' The tasks grid adds a Status column to the settings layout. All four columns
                ' stay unsortable so rows keep their insertion order.
                contentView.Columns.Add(Strings2.ColumnHeader(), Strings2.ColumnHeader())
                contentView.Columns.Add(Strings2.ColumnAction(), Strings2.ColumnAction())
                contentView.Columns.Add(Strings2.ColumnReport(), Strings2.ColumnReport())
                contentView.Columns.Add(Strings2.ColumnStatus(), Strings2.ColumnStatus())
                contentView.Columns(Strings2.ColumnHeader()).SortMode = DataGridViewColumnSortMode.NotSortable
                contentView.Columns(Strings2.ColumnAction()).SortMode = DataGridViewColumnSortMode.NotSortable
                contentView.Columns(Strings2.ColumnReport()).SortMode = DataGridViewColumnSortMode.NotSortable
                contentView.Columns(Strings2.ColumnStatus()).SortMode = DataGridViewColumnSortMode.NotSortable

                contentView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                contentView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                GridHelper.ApplyLayout(contentView)
                contentView.BackgroundColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Window)
                GridHelper.LockWindowUpdate(IntPtr.Zero)
            Case Strings2.SummaryPageTitle()
                Dim contentView As DataGridView = CType(CType(summaryPage, ActivityPage).ContentView, DataGridView)
                GridHelper.LockWindowUpdate(contentView.Handle)
                contentView.Rows.Clear()
                contentView.Columns.Clear()

                ' AddDataColumn takes a name, a description, a value type and a flag. The flag is
                ' True only for the Result column, which is the one column typed as Icon.
                ' ItemCount and Size are typed as Double and Date as DateTime.
                AddDataColumn(contentView, Strings2.ColumnGroupName(), Strings2.NameColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnAction(), Strings2.ActionColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnUser(), Strings2.UserColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnComputer(), Strings2.ComputerColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnAccountName(), Strings2.NameColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnSource(), Strings2.SourceColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnTarget(), Strings2.TargetColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnItemCount(), Strings2.ItemCountColumnDescription(), GetType(Double), False)
                AddDataColumn(contentView, Strings2.ColumnSize(), Strings2.SizeColumnDescription(), GetType(Double), False)
                AddDataColumn(contentView, Strings2.ColumnType(), Strings2.ColumnType(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnStatus(), Strings2.ColumnStatus(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnResult(), Strings2.ResultColumnDescription(), GetType(System.Drawing.Icon), True)
                AddDataColumn(contentView, Strings2.ColumnDate(), Strings2.DateColumnDescription(), GetType(DateTime), False)

                summaryFilterCombo.Visible = True
                summaryGroupByLabel.Visible = True
                ' Filter index 0 shows account names. With index 0, GroupName is hidden and
                ' AccountName shown; with index 1 or any other index, the reverse holds, so
                ' exactly one of the two columns is visible.
                Dim showAccountName As Boolean = summaryFilterCombo.SelectedIndex = 0
                If showAccountName Then
                    contentView.Columns(Strings2.ColumnGroupName()).Visible = False
                    contentView.Columns(Strings2.ColumnAccountName()).Visible = True
                Else
                    contentView.Columns(Strings2.ColumnGroupName()).Visible = True
                    contentView.Columns(Strings2.ColumnAccountName()).Visible = False
                End If
                ' Hiding these controls does not change any button's Checked state, so
                ' RunPrimaryExport is not raised here.
                summaryTipBrowser.Visible = False
                summaryShowTipButton.Visible = False
                summaryIgnoredButton.Visible = False
                summarySuccessButton.Visible = False
                ' Setting index 1 after the columns exist means ApplyTertiaryColumnVisibility, if
                ' the index changes, works on the new columns. The combo needs at least two items.
                summaryViewFilterCombo.SelectedIndex = 1
                GridHelper.LockWindowUpdate(IntPtr.Zero)
            Case Strings2.ActivityPageTitle()
                Dim contentView As DataGridView = CType(CType(activityPage, ActivityPage).ContentView, DataGridView)
                GridHelper.LockWindowUpdate(contentView.Handle)
                contentView.Rows.Clear()
                contentView.Columns.Clear()

                AddDataColumn(contentView, Strings2.ColumnGroupName(), Strings2.NameColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnAction(), Strings2.ActionColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnUser(), Strings2.UserColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnComputer(), Strings2.ComputerColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnAccountName(), Strings2.NameColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnSource(), Strings2.SourceColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnTarget(), Strings2.TargetColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnItemCount(), Strings2.ItemCountColumnDescription(), GetType(Double), False)
                AddDataColumn(contentView, Strings2.ColumnSize(), Strings2.SizeColumnDescription(), GetType(Double), False)
                ' The activity grid matches the summary grid column for column, except for this
                ' Duration column inserted after Size.
                AddDataColumn(contentView, Strings2.ColumnDuration(), Strings2.DurationColumnDescription(), GetType(Double), False)
                AddDataColumn(contentView, Strings2.ColumnType(), Strings2.ColumnType(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnStatus(), Strings2.ColumnStatus(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnResult(), Strings2.ResultColumnDescription(), GetType(System.Drawing.Icon), True)
                AddDataColumn(contentView, Strings2.ColumnDate(), Strings2.DateColumnDescription(), GetType(DateTime), False)

                activityFilterCombo.Visible = True
                activityGroupByLabel.Visible = True
                ' The index is read before the reset to 0 below. For example, if it was 1,
                ' GroupName is shown and AccountName hidden first; the reset then raises
                ' SelectedIndexChanged and runs ApplyColumnSortAndVisibility. If it was already 0,
                ' no event fires.
                Dim showAccountName As Boolean = activityFilterCombo.SelectedIndex = 0
                If showAccountName Then
                    contentView.Columns(Strings2.ColumnGroupName()).Visible = False
                    contentView.Columns(Strings2.ColumnAccountName()).Visible = True
                Else
                    contentView.Columns(Strings2.ColumnGroupName()).Visible = True
                    contentView.Columns(Strings2.ColumnAccountName()).Visible = False
                End If
                ' Each rebuild resets both combos. The view filter's move to index 1 raises
                ' ApplyPrimaryColumnVisibility when the index changes.
                activityFilterCombo.SelectedIndex = 0
                activityViewFilterCombo.SelectedIndex = 1
                activityShowTipButton.Visible = False
                ' The tip browser follows the toggle's Checked state even though the toggle itself
                ' is hidden. Its DocumentText is cleared so no earlier tip remains.
                activityTipBrowser.Visible = activityShowTipButton.Checked
                activityTipBrowser.DocumentText = Nothing
                ' BringToFront puts the grid above the sibling controls on the page.
                contentView.BringToFront()
                GridHelper.LockWindowUpdate(IntPtr.Zero)
            Case Strings2.SourcesPageTitle()
                Dim contentView As DataGridView = CType(CType(sourcesPage, ActivityPage).ContentView, DataGridView)
                GridHelper.LockWindowUpdate(contentView.Handle)
                contentView.Rows.Clear()
                contentView.Columns.Clear()

                AddDataColumn(contentView, Strings2.ColumnAction(), Strings2.ActionColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnReport(), Strings2.NameColumnDescription(), GetType(String), False)
                ' View, Edit and Delete are link columns, and clicks on them reach
                ' SourcesGrid_CellContentClick. The Report column uses the name description.
                AddLinkColumn(contentView, Strings2.ColumnView(), Strings2.ViewColumnDescription(), GetType(String))
                AddLinkColumn(contentView, Strings2.ColumnEdit(), Strings2.EditColumnDescription(), GetType(String))
                AddLinkColumn(contentView, Strings2.ColumnDelete(), Strings2.DeleteColumnDescription(), GetType(String))
                AddDataColumn(contentView, Strings2.ColumnDate(), Strings2.DateColumnDescription(), GetType(DateTime), False)
                AddDataColumn(contentView, Strings2.ColumnType(), Strings2.ColumnType(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnStatus(), Strings2.ColumnStatus(), GetType(String), False)

                contentView.BringToFront()
                ' Unlike the overview, settings and tasks grids, this grid is left in Fill mode,
                ' so its columns keep stretching with the grid.
                contentView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                GridHelper.LockWindowUpdate(IntPtr.Zero)
            Case Strings2.TargetsPageTitle()
                Dim contentView As DataGridView = CType(CType(targetsPage, ActivityPage).ContentView, DataGridView)
                GridHelper.LockWindowUpdate(contentView.Handle)
                contentView.Rows.Clear()
                contentView.Columns.Clear()

                AddDataColumn(contentView, Strings2.ColumnAction(), Strings2.ActionColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnReport(), Strings2.NameColumnDescription(), GetType(String), False)
                ' The targets grid uses the same columns as the sources grid; its link clicks
                ' reach TargetsGrid_CellContentClick instead.
                AddLinkColumn(contentView, Strings2.ColumnView(), Strings2.ViewColumnDescription(), GetType(String))
                AddLinkColumn(contentView, Strings2.ColumnEdit(), Strings2.EditColumnDescription(), GetType(String))
                AddLinkColumn(contentView, Strings2.ColumnDelete(), Strings2.DeleteColumnDescription(), GetType(String))
                AddDataColumn(contentView, Strings2.ColumnDate(), Strings2.DateColumnDescription(), GetType(DateTime), False)
                AddDataColumn(contentView, Strings2.ColumnType(), Strings2.ColumnType(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnStatus(), Strings2.ColumnStatus(), GetType(String), False)

                contentView.BringToFront()
                contentView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                GridHelper.LockWindowUpdate(IntPtr.Zero)
            Case Strings2.HistoryPageTitle()
                Dim contentView As DataGridView = CType(CType(historyPage, ActivityPage).ContentView, DataGridView)
                GridHelper.LockWindowUpdate(contentView.Handle)
                contentView.Rows.Clear()
                contentView.Columns.Clear()

                ' The history grid has no Result icon or Duration column, and GroupName follows
                ' Computer rather than leading the list.
                AddDataColumn(contentView, Strings2.ColumnAction(), Strings2.ActionColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnUser(), Strings2.UserColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnComputer(), Strings2.ComputerColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnGroupName(), Strings2.NameColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnSource(), Strings2.SourceColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnTarget(), Strings2.TargetColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnItemCount(), Strings2.ItemCountColumnDescription(), GetType(Double), False)
                AddDataColumn(contentView, Strings2.ColumnSize(), Strings2.SizeColumnDescription(), GetType(Double), False)
                AddDataColumn(contentView, Strings2.ColumnType(), Strings2.ColumnType(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnStatus(), Strings2.ColumnStatus(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnDate(), Strings2.DateColumnDescription(), GetType(DateTime), False)

                ' These three toolbar parts are hidden on every rebuild of the history page.
                historyStatusStrip.Visible = False
                historyShowTipButton.Visible = False
                historyTipBrowser.Visible = False
                GridHelper.LockWindowUpdate(IntPtr.Zero)
            Case Strings2.SchedulePageTitle()
                Dim contentView As DataGridView = CType(CType(schedulePage, ActivityPage).ContentView, DataGridView)
                GridHelper.LockWindowUpdate(contentView.Handle)
                contentView.Rows.Clear()
                contentView.Columns.Clear()

                ' The schedule grid uses the same columns in the same order as the history grid
                ' but changes no toolbar controls.
                AddDataColumn(contentView, Strings2.ColumnAction(), Strings2.ActionColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnUser(), Strings2.UserColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnComputer(), Strings2.ComputerColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnGroupName(), Strings2.NameColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnSource(), Strings2.SourceColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnTarget(), Strings2.TargetColumnDescription(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnItemCount(), Strings2.ItemCountColumnDescription(), GetType(Double), False)
                AddDataColumn(contentView, Strings2.ColumnSize(), Strings2.SizeColumnDescription(), GetType(Double), False)
                AddDataColumn(contentView, Strings2.ColumnType(), Strings2.ColumnType(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnStatus(), Strings2.ColumnStatus(), GetType(String), False)
                AddDataColumn(contentView, Strings2.ColumnDate(), Strings2.DateColumnDescription(), GetType(DateTime), False)

                GridHelper.LockWindowUpdate(IntPtr.Zero)
            Case Strings2.HelpPageTitle()
                Dim resultsContentView As System.Windows.Forms.WebBrowser = CType(CType(helpPage, ActivityPage).ContentView, System.Windows.Forms.WebBrowser)
                ' Setting DocumentText to an empty string blanks the help browser. This case
                ' rebuilds no grid, so it makes no LockWindowUpdate calls.
                resultsContentView.DocumentText = ""
        End Select
    End Sub
End Class
End Namespace
