' Builds a task activity viewer with six pages: task statistics, summary, errored activity,
' detailed (conflict) activity, task settings and resolution tips. The constructor creates each
' page view, takes the grid, filter combo and filter buttons out of the two filterable pages,
' wires their events, and adds all pages to the base class's page list. Initialize rebuilds a
' page's grid columns or clears its browser, and Load then fills that page through the matching
' loader; both methods choose the page by its name constant. Delete-profiles and
' folder-rename-from-file task types get a reduced column set and no site/list filter combo.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Pelvera.DMS
Imports Pelvera.DMS.Activity
Imports Pelvera.DMS.Controls

Namespace Pelvera.Dockit.UIManagement
    Partial Public Class TaskActivityViewer
        Inherits TaskActivityViewerBase

        ''' <summary>
        ''' Left button
        ''' </summary>
        Private IsLeftButtonUsed As Boolean = False

        ''' <summary>
        ''' Task statistics page
        ''' </summary>
        Private _taskStatisticsView As IAdvancedActivityPageView

        ''' <summary>
        ''' Summary activity page
        ''' </summary>
        Private _summaryActivityView As IAdvancedActivityPageView

        ''' <summary>
        ''' Detailed activity page
        ''' </summary>
        Private _detailedActivityView As IAdvancedActivityPageView

        ''' <summary>
        ''' Errored activity page
        ''' </summary>
        Private _errorActivityView As IAdvancedActivityPageView

        ''' <summary>
        ''' Settings page
        ''' </summary>
        Private _settingsActivityView As IActivityPageView

        ''' <summary>
        ''' Resolution tips page
        ''' </summary>
        Private _resolutionActivityView As IActivityPageView

        ''' <summary>
        ''' Error column filter checkbox
        ''' </summary>
        Private _errorActivityFilterCheckbox As CheckBox

        ''' <summary>
        ''' Detailed column filter checkbox
        ''' </summary>
        Private _detailedActivityFilterCheckbox As CheckBox

        ''' <summary>
        ''' Summary activity grid view
        ''' </summary>
        Private _summaryActivityGridView As DataGridView

        ''' <summary>
        ''' Detailed activity grid view
        ''' </summary>
        Private _detailedActivityGridView As DataGridView

        ''' <summary>
        ''' Error activity grid view
        ''' </summary>
        Private _errorActivityGridView As DataGridView

        ''' <summary>
        ''' Info Icon
        ''' </summary>
        Private _infoIcon As System.Drawing.Icon

        ''' <summary>
        ''' Details page filter
        ''' </summary>
        Private _detailedActivityFilterCombo As ToolStripComboBox

        ''' <summary>
        ''' Ignored page filter
        ''' </summary>
        Private _ignoredActivityFilterCombo As ToolStripComboBox

        ''' <summary>
        ''' Overwritten page filter
        ''' </summary>
        Private _overwrittenActivityFilterCombo As ToolStripComboBox

        ''' <summary>
        ''' Error page filter
        ''' </summary>
        Private _errorActivityFilterCombo As ToolStripComboBox

        ''' <summary>
        ''' Error filter button of the details tab
        ''' </summary>
        Private _detailedErrorActivityFilterCheckbox As ToolStripButton

        ''' <summary>
        ''' Warning filter button of the details tab
        ''' </summary>
        Private _detailedWarningActivityFilterCheckbox As ToolStripButton

        ''' <summary>
        ''' Ignored filter button of the details tab
        ''' </summary>
        Private _detailedIgnoredActivityFilterCheckbox As ToolStripButton

        ''' <summary>
        ''' Success filter button of the details tab
        ''' </summary>
        Private _detailedSuccessActivityFilterCheckbox As ToolStripButton

        ''' <summary>
        ''' Error filter button of the error tab
        ''' </summary>
        Private _erroredActivityFilterCheckbox As ToolStripButton

        ''' <summary>
        ''' Warning filter button of the error tab
        ''' </summary>
        Private _erroredWarningActivityFilterCheckbox As ToolStripButton

        ''' <summary>
        ''' Ignored filter button of the error tab
        ''' </summary>
        Private _erroredIgnoredActivityFilterCheckbox As ToolStripButton

        ''' <summary>
        ''' Success filter button of the error tab
        ''' </summary>
        Private _erroredSuccessActivityFilterCheckbox As ToolStripButton

        ''' <summary>
        ''' Error filter button of the ignored tab
        ''' </summary>
        Private _ignoredErrorActivityFilterCheckbox As ToolStripButton

        ''' <summary>
        ''' Warning filter button of the ignored tab
        ''' </summary>
        Private _ignoredWarningActivityFilterCheckbox As ToolStripButton

        ''' <summary>
        ''' Ignored filter button of the ignored tab
        ''' </summary>
        Private _ignoredActivityFilterCheckbox As ToolStripButton

        ''' <summary>
        ''' Success filter button of the ignored tab
        ''' </summary>
        Private _ignoredSuccessActivityFilterCheckbox As ToolStripButton

        ''' <summary>
        ''' TaskActivityViewer
        ''' </summary>
        ''' <param name="taskName">Task Name</param>
        ''' <param name="taskType">Task Type</param>
        Public Sub New(ByVal taskName As String, ByVal taskType As String)
            ' The name and type are stored on the base first, because Initialize later branches on
            ' TaskType to decide which columns each grid gets.
            MyBase.TaskName = taskName
            MyBase.TaskType = taskType

            ' A new list is created for each viewer, and the six pages are appended to it at the
            ' end of this constructor in a fixed order.
            MyBase._taskActivityPages = New List(Of Pelvera.DocKIT.Controls.IActivityPageView)

            'Task statistics tab
            _taskStatisticsView = New AdvancedActivityPageView(Dialogs.constTaskStatistics)

            ' Description is set through a cast to IActivityPageView, while BannerText is set
            ' directly on the advanced page interface; the same pattern repeats for the other
            ' advanced pages below.
            CType(_taskStatisticsView, Pelvera.DocKIT.Controls.IActivityPageView).Description = Dialogs.constTaskStatisticsDescription
            _taskStatisticsView.BannerText = Dialogs.constTaskStatisticsBannerText

            'Summary tab
            _summaryActivityView = New AdvancedActivityPageView(Dialogs.constSummary)

            ' The icon is produced once here, in the constructor, before any grid formatting
            ' handlers are attached.
            _infoIcon = ResizeIcon()
            'detailed filters
            _detailedActivityView = New FilterableActivityPageView(Dialogs.constConflict, taskType)
            CType(_detailedActivityView, Pelvera.DocKIT.Controls.IActivityPageView).Description = Dialogs.constConflictDescription
            _detailedActivityView.BannerText = Dialogs.constConflictBannerText
            ' ContentView is cast to DataGridView with CType, which throws InvalidCastException if
            ' the page's content is some other control type.
            _detailedActivityGridView = CType(CType(_detailedActivityView, Pelvera.DocKIT.Controls.IActivityPageView).ContentView, DataGridView)
            ' The detailed and errored grids share GridView_Icon_ToolTip as their CellFormatting
            ' handler.
            AddHandler _detailedActivityGridView.CellFormatting, AddressOf GridView_Icon_ToolTip

            _detailedActivityFilterCombo = CType(CType(_detailedActivityView, Pelvera.DocKIT.Controls.IFilterableActivityPageView).FilterControl, ToolStripComboBox)
            AddHandler _detailedActivityFilterCombo.SelectedIndexChanged, AddressOf DetailedFilter_SelectionCommitChanged
            ' This is set after the handler is attached, so if the combo was not already at index
            ' 0, SelectedIndexChanged fires and DetailedFilter_SelectionCommitChanged runs during
            ' construction. Index 0 is also the state Initialize reads to show the List column and
            ' hide the Site column.
            _detailedActivityFilterCombo.SelectedIndex = 0

            ' All four detailed-page buttons share ViewDetailedFilter_CheckedChanged, so one
            ' handler reacts to a toggle on any of them.
            _detailedErrorActivityFilterCheckbox = CType(CType(_detailedActivityView, Pelvera.DocKIT.Controls.IFilterableActivityPageView).ErrorControl, ToolStripButton)
            AddHandler _detailedErrorActivityFilterCheckbox.CheckedChanged, AddressOf ViewDetailedFilter_CheckedChanged

            _detailedWarningActivityFilterCheckbox = CType(CType(_detailedActivityView, Pelvera.DocKIT.Controls.IFilterableActivityPageView).WarningControl, ToolStripButton)
            AddHandler _detailedWarningActivityFilterCheckbox.CheckedChanged, AddressOf ViewDetailedFilter_CheckedChanged

            _detailedSuccessActivityFilterCheckbox = CType(CType(_detailedActivityView, Pelvera.DocKIT.Controls.IFilterableActivityPageView).SuccessControl, ToolStripButton)
            AddHandler _detailedSuccessActivityFilterCheckbox.CheckedChanged, AddressOf ViewDetailedFilter_CheckedChanged

            _detailedIgnoredActivityFilterCheckbox = CType(CType(_detailedActivityView, Pelvera.DocKIT.Controls.IFilterableActivityPageView).IgnoredControl, ToolStripButton)
            AddHandler _detailedIgnoredActivityFilterCheckbox.CheckedChanged, AddressOf ViewDetailedFilter_CheckedChanged

            'Error filters
            _errorActivityView = New FilterableActivityPageView(Dialogs.constErrored, taskType)
            ' The errored page is set up the same way as the detailed page, but its grid, combo
            ' and buttons are wired to their own errored-page handlers.
            CType(_errorActivityView, Pelvera.DocKIT.Controls.IActivityPageView).Description = Dialogs.constErroredDescription
            _errorActivityView.BannerText = Dialogs.constErroredBannerText
            _errorActivityGridView = CType(CType(_errorActivityView, Pelvera.DocKIT.Controls.IActivityPageView).ContentView, DataGridView)
            AddHandler _errorActivityGridView.CellFormatting, AddressOf GridView_Icon_ToolTip
            _errorActivityFilterCombo = CType(CType(_errorActivityView, Pelvera.DocKIT.Controls.IFilterableActivityPageView).FilterControl, ToolStripComboBox)
            AddHandler _errorActivityFilterCombo.SelectedIndexChanged, AddressOf ErrorFilter_SelectionCommitChanged
            ' As with the detailed combo, the index is set after the handler is attached, so this
            ' can raise ErrorFilter_SelectionCommitChanged during construction; index 0 later
            ' means List visible and Site hidden.
            _errorActivityFilterCombo.SelectedIndex = 0

            ' The four errored-page buttons share ViewErroredFilter_CheckedChanged, separate from
            ' the detailed page's handler.
            _erroredActivityFilterCheckbox = CType(CType(_errorActivityView, Pelvera.DocKIT.Controls.IFilterableActivityPageView).ErrorControl, ToolStripButton)
            AddHandler _erroredActivityFilterCheckbox.CheckedChanged, AddressOf ViewErroredFilter_CheckedChanged

            _erroredWarningActivityFilterCheckbox = CType(CType(_errorActivityView, Pelvera.DocKIT.Controls.IFilterableActivityPageView).WarningControl, ToolStripButton)
            AddHandler _erroredWarningActivityFilterCheckbox.CheckedChanged, AddressOf ViewErroredFilter_CheckedChanged

            _erroredIgnoredActivityFilterCheckbox = CType(CType(_errorActivityView, Pelvera.DocKIT.Controls.IFilterableActivityPageView).IgnoredControl, ToolStripButton)
            AddHandler _erroredIgnoredActivityFilterCheckbox.CheckedChanged, AddressOf ViewErroredFilter_CheckedChanged

            _erroredSuccessActivityFilterCheckbox = CType(CType(_errorActivityView, Pelvera.DocKIT.Controls.IFilterableActivityPageView).SuccessControl, ToolStripButton)
            AddHandler _erroredSuccessActivityFilterCheckbox.CheckedChanged, AddressOf ViewErroredFilter_CheckedChanged

            'Settings page
            _settingsActivityView = New ActivityPageBrowserView(Dialogs.constTaskSettings)
            _settingsActivityView.Description = Dialogs.constTaskSettingsDescription
            ' Only the settings browser's Navigating event is hooked; the resolution tips browser
            ' gets no handler in this constructor.
            AddHandler CType(_settingsActivityView.ContentView, WebBrowser).Navigating, AddressOf TaskDetailsBrowser_Navigating

            'Resolution tips page
            _resolutionActivityView = New ActivityPageBrowserView(Dialogs.constResolutionTips)
            ' The resolution tips page has an empty description, unlike every other page.
            _resolutionActivityView.Description = String.Empty

            ' Pages are added in the order statistics, summary, errored, detailed, settings,
            ' resolution tips. This differs from the order in which they were created, where the
            ' detailed page came before the errored page.
            MyBase._taskActivityPages.Add(_taskStatisticsView)
            MyBase._taskActivityPages.Add(_summaryActivityView)
            MyBase._taskActivityPages.Add(_errorActivityView)
            MyBase._taskActivityPages.Add(_detailedActivityView)
            MyBase._taskActivityPages.Add(_settingsActivityView)
            MyBase._taskActivityPages.Add(_resolutionActivityView)

            ' Both capabilities are turned on for every viewer built by this constructor; the
            ' Serialize override below is the code that acts on the first one.
            MyBase.CanSerialize = True
            MyBase.CanOpenLogFolder = True
        End Sub

        ''' <summary>
        ''' On initialization of Task Activity Viewer
        ''' </summary>
        ''' <param name="pageViewName">Page view name</param>
        Public Overrides Sub Initialize(pageViewName As String)
            ' Base initialization always runs first, and the page name then selects which view to
            ' reset. Names that match no case get only the base initialization.
            MyBase.Initialize(pageViewName)
            Select Case pageViewName
                Case Dialogs.constTaskStatistics
                    Dim txtTaskStatisticsOutputGridView As DataGridView = CType(_taskStatisticsView.ContentView, DataGridView)
                    ' The LockWindowUpdate call with the grid's handle is paired with the
                    ' IntPtr.Zero call at the end of this case, and the rows and columns are
                    ' cleared and rebuilt between the two. Any new path added inside the case must
                    ' still reach the releasing call.
                    GridView.LockWindowUpdate(txtTaskStatisticsOutputGridView.Handle)
                    txtTaskStatisticsOutputGridView.Rows.Clear()
                    txtTaskStatisticsOutputGridView.Columns.Clear()

                    ' Columns.Add takes the column name first and the header text second, and
                    ' later lookups such as Columns(Dialogs.constStatus) use that name.
                    txtTaskStatisticsOutputGridView.Columns.Add(Dialogs.constStatus, Dialogs.constStatus)

                    ' For delete-profiles and folder-rename-from-file tasks, the Objects column is
                    ' left out and the third column holds Permissions instead of Files. For
                    ' example, a delete-profiles task gets Status, Permissions, Versions and
                    ' Locations, while any other task type gets Status, Objects, Files, Versions
                    ' and Locations.
                    If Not TaskType = Dialogs.constDeleteProfilesTaskType And Not TaskType = Dialogs.constFolderRenameFromFileTaskType Then
                        txtTaskStatisticsOutputGridView.Columns.Add(Dialogs.constObjects, Dialogs.constObjectCount)
                    End If

                    If Not TaskType = Dialogs.constDeleteProfilesTaskType And Not TaskType = Dialogs.constFolderRenameFromFileTaskType Then
                        txtTaskStatisticsOutputGridView.Columns.Add(Dialogs.constFiles, Dialogs.constFiles)
                    Else
                        txtTaskStatisticsOutputGridView.Columns.Add(Dialogs.constPermissions, Dialogs.constPermissions)
                    End If
                    txtTaskStatisticsOutputGridView.Columns.Add(Dialogs.constVersions, Dialogs.constVersions)
                    txtTaskStatisticsOutputGridView.Columns.Add(Dialogs.constLocations, Dialogs.constLocations)

                    txtTaskStatisticsOutputGridView.Columns(Dialogs.constStatus).SortMode = DataGridViewColumnSortMode.NotSortable
                    ' This uses the same test as the column's creation, because for the two
                    ' excluded task types Columns(name) finds no Objects column to configure.
                    If Not TaskType = Dialogs.constDeleteProfilesTaskType And Not TaskType = Dialogs.constFolderRenameFromFileTaskType Then
                        txtTaskStatisticsOutputGridView.Columns(Dialogs.constObjects).SortMode = DataGridViewColumnSortMode.NotSortable
                    End If
                    ' Switching to Fill and straight back to None spreads the columns across the
                    ' grid width once, then keeps those widths fixed instead of refilling them on
                    ' later resizes.
                    txtTaskStatisticsOutputGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    txtTaskStatisticsOutputGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    GridView.ResizeGridView(txtTaskStatisticsOutputGridView)

                    ' CellSelect lets the user select individual statistics cells instead of whole
                    ' rows.
                    txtTaskStatisticsOutputGridView.SelectionMode = DataGridViewSelectionMode.CellSelect

                    txtTaskStatisticsOutputGridView.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
                    GridView.LockWindowUpdate(IntPtr.Zero)
                Case Dialogs.constSummary
                    'Load task summery
                    Dim txtTaskSummaryOutputGridView As DataGridView = CType(_summaryActivityView.ContentView,  _
                                                                                 DataGridView)

                    ' This uses the same lock and release pairing as the statistics grid, around a
                    ' full clear and rebuild of the summary columns.
                    GridView.LockWindowUpdate(txtTaskSummaryOutputGridView.Handle)
                    txtTaskSummaryOutputGridView.Rows.Clear()
                    txtTaskSummaryOutputGridView.Columns.Clear()
                    txtTaskSummaryOutputGridView.Columns.Add(Dialogs.constSiteCollection, Dialogs.constSiteCollection)
                    txtTaskSummaryOutputGridView.Columns.Add(Dialogs.constWeb, Dialogs.constWeb)
                    txtTaskSummaryOutputGridView.Columns.Add(Dialogs.constLibrary, Dialogs.constLibrary)

                    ' Sorting is turned off on all three summary columns, so clicking a header
                    ' never reorders the rows.
                    txtTaskSummaryOutputGridView.Columns(Dialogs.constSiteCollection).SortMode = DataGridViewColumnSortMode.NotSortable
                    txtTaskSummaryOutputGridView.Columns(Dialogs.constWeb).SortMode = _
                    DataGridViewColumnSortMode.NotSortable
                    txtTaskSummaryOutputGridView.Columns(Dialogs.constLibrary).SortMode = DataGridViewColumnSortMode.NotSortable

                    ' This is the same Fill-then-None sequence as the statistics grid, so the
                    ' three summary columns get fill widths once and then stay fixed.
                    txtTaskSummaryOutputGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    txtTaskSummaryOutputGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

                    GridView.ResizeGridView(txtTaskSummaryOutputGridView)

                    txtTaskSummaryOutputGridView.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
                    GridView.LockWindowUpdate(IntPtr.Zero)
                Case Dialogs.constErrored
                    Dim txtTaskErroredActivityGridView As DataGridView = CType(_errorActivityView.ContentView,  _
                                                                               DataGridView)

                    ' The errored grid is locked, emptied and rebuilt from scratch each time
                    ' Initialize runs for this page, so no rows or columns from an earlier run
                    ' survive.
                    GridView.LockWindowUpdate(txtTaskErroredActivityGridView.Handle)
                    txtTaskErroredActivityGridView.Rows.Clear()
                    txtTaskErroredActivityGridView.Columns.Clear()

                    ' Other task types get Site, Objects and List columns plus a visible filter
                    ' combo. The two excluded types get only the List column, and the combo is
                    ' hidden.
                    If Not TaskType = Dialogs.constDeleteProfilesTaskType And Not TaskType = Dialogs.constFolderRenameFromFileTaskType Then
                        AddColumn(txtTaskErroredActivityGridView, Dialogs.constSite, Dialogs.constSiteLabel, GetType(String),  _
                                  False)
                        AddColumn(txtTaskErroredActivityGridView, Dialogs.constObjects, Dialogs.constObjectsLabel, GetType(String), False)
                        ' Site and List both use constSiteLabel as their header, and only one of
                        ' them is visible at a time, so the header text is the same whichever
                        ' column the filter shows.
                        AddColumn(txtTaskErroredActivityGridView, Dialogs.constList, Dialogs.constSiteLabel, GetType(String),  _
                                  False)
                        _errorActivityFilterCombo.Visible = True
                        ' Combo index 0 shows List and hides Site; any other index shows Site and
                        ' hides List. The choice comes from the combo's current index, so a
                        ' rebuild keeps whichever filter is currently selected.
                        If _errorActivityFilterCombo.SelectedIndex = 0 Then
                            txtTaskErroredActivityGridView.Columns(Dialogs.constSite).Visible = False
                            txtTaskErroredActivityGridView.Columns(Dialogs.constList).Visible = True
                        Else
                            txtTaskErroredActivityGridView.Columns(Dialogs.constSite).Visible = True
                            txtTaskErroredActivityGridView.Columns(Dialogs.constList).Visible = False
                        End If
                    Else
                        _errorActivityFilterCombo.Visible = False
                        AddColumn(txtTaskErroredActivityGridView, Dialogs.constList, Dialogs.constSiteLabel, GetType(String), False)
                    End If
                    ' The columns from here on are shared by both branches. The note icon column
                    ' is the only one typed as Icon and the only one added with True as the last
                    ' argument, and the note column is typed as Date.
                    AddColumn(txtTaskErroredActivityGridView, Dialogs.constElementSourcePath, Dialogs.constElementSourcePathLabel, _
                              GetType(String), False)
                    AddColumn(txtTaskErroredActivityGridView, Dialogs.constFileName, Dialogs.constFileName, GetType(String), False)
                    AddColumn(txtTaskErroredActivityGridView, Dialogs.constLibrary, Dialogs.constLibrary, GetType(String), False)
                    AddColumn(txtTaskErroredActivityGridView, Dialogs.constNoteIconColumn, Dialogs.constIconColumnToolTip, _
                              GetType(System.Drawing.Icon), True)
                    AddColumn(txtTaskErroredActivityGridView, Dialogs.constNoteColumn, Dialogs.constNoteLabel, GetType(Date), False)

                    ' This releases the lock taken at the start of the errored case; unlike the
                    ' detailed page, this grid's AutoSizeColumnsMode is not changed here.
                    GridView.LockWindowUpdate(IntPtr.Zero)
                Case Dialogs.constConflict
                    Dim txtTaskDetailedActivityGridView As DataGridView = CType(_detailedActivityView.ContentView,  _
                                                                                DataGridView)

                    ' The detailed grid follows the same lock, clear and rebuild pattern as the
                    ' errored grid, with the same task-type split for the Site, Objects and List
                    ' columns.
                    GridView.LockWindowUpdate(txtTaskDetailedActivityGridView.Handle)
                    txtTaskDetailedActivityGridView.Rows.Clear()
                    txtTaskDetailedActivityGridView.Columns.Clear()

                    If Not TaskType = Dialogs.constDeleteProfilesTaskType And Not TaskType = Dialogs.constFolderRenameFromFileTaskType Then
                        AddColumn(txtTaskDetailedActivityGridView, Dialogs.constSite, Dialogs.constSiteLabel, GetType(String),  _
                                  False)
                        AddColumn(txtTaskDetailedActivityGridView, Dialogs.constObjects, Dialogs.constObjectsLabel, GetType(String), False)
                        AddColumn(txtTaskDetailedActivityGridView, Dialogs.constList, Dialogs.constSiteLabel, GetType(String),  _
                                  False)
                        _detailedActivityFilterCombo.Visible = True

                        ' This applies the same index rule as the errored page: index 0 shows List
                        ' and hides Site, and any other index does the reverse.
                        If _detailedActivityFilterCombo.SelectedIndex = 0 Then
                            txtTaskDetailedActivityGridView.Columns(Dialogs.constSite).Visible = False
                            txtTaskDetailedActivityGridView.Columns(Dialogs.constList).Visible = True
                        Else
                            txtTaskDetailedActivityGridView.Columns(Dialogs.constSite).Visible = True
                            txtTaskDetailedActivityGridView.Columns(Dialogs.constList).Visible = False
                        End If
                    Else 'else hide filter combo
                        ' For the two excluded task types, the detailed combo is hidden and only
                        ' the List column is added, matching the errored page.
                        _detailedActivityFilterCombo.Visible = False
                        AddColumn(txtTaskDetailedActivityGridView, Dialogs.constList, Dialogs.constSiteLabel, GetType(String), False)
                    End If
                    AddColumn(txtTaskDetailedActivityGridView, Dialogs.constElementSourcePath, Dialogs.constElementSourcePathLabel, _
                              GetType(String), False)
                    ' FileSize is the one column this page has that the errored page lacks, and it
                    ' is typed Double.
                    AddColumn(txtTaskDetailedActivityGridView, Dialogs.constFileSize, Dialogs.constFileSizeLabel, GetType(Double), False)
                    AddColumn(txtTaskDetailedActivityGridView, Dialogs.constFileName, Dialogs.constFileName, GetType(String), False)
                    AddColumn(txtTaskDetailedActivityGridView, Dialogs.constLibrary, Dialogs.constLibrary, GetType(String), False)
                    AddColumn(txtTaskDetailedActivityGridView, Dialogs.constNoteIconColumn, Dialogs.constIconColumnToolTip, _
                              GetType(System.Drawing.Icon), True)
                    AddColumn(txtTaskDetailedActivityGridView, Dialogs.constNoteColumn, Dialogs.constNoteLabel, GetType(Date), False)

                    ' This is left at Fill, unlike the statistics and summary grids, so the
                    ' detailed columns keep stretching to the grid's width as it resizes.
                    txtTaskDetailedActivityGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

                    GridView.LockWindowUpdate(IntPtr.Zero)
                Case Dialogs.constTaskSettings
                    Dim taskDetailsBrowser As WebBrowser = CType(_settingsActivityView.ContentView, WebBrowser)
                    ' The settings page shows a browser rather than a grid, so resetting it means
                    ' emptying DocumentText instead of rebuilding columns.
                    taskDetailsBrowser.DocumentText = String.Empty
            End Select
        End Sub

        ''' <summary>
        ''' Load
        ''' </summary>
        ''' <param name="pageViewName">Page View Name</param>
        Public Overrides Sub Load(pageViewName As String)
            ' The flag is reset before every dispatch, so a value set during an earlier load does
            ' not carry into this one.
            _cancelLoad = False
            Select Case pageViewName
                Case Dialogs.constTaskStatistics
                    LoadTaskStatistics()
                Case Dialogs.constSummary
                    LoadTaskResults()
                Case Dialogs.constConflict
                    ' Every flag is passed as True from this call.
                    LoadDetailedActivityLog(True, True, True, True)
                Case Dialogs.constErrored
                    ' Both flags are passed as True from this call.
                    LoadErrorsActivityLog(True, True)
                Case Dialogs.constTaskSettings
                    LoadTaskSettings()
                Case Dialogs.constResolutionTips
                    ' A page name with no matching case loads nothing. The settings and resolution
                    ' tips pages use their own loaders instead of grid loaders.
                    LoadResolutionTips()
            End Select
        End Sub


        ''' <summary>
        ''' On Serializing the Task Activity Viewer
        ''' </summary>
        Public Overrides Sub Serialize(pageViewName As String, fileName As String)
            ' Base serialization runs first, and SaveResult then writes using the same fileName;
            ' pageViewName is passed only to the base.
            MyBase.Serialize(pageViewName, fileName)
            SaveResult(fileName)
        End Sub

        ''' <summary>
        ''' Sees whether given value is Yes or No
        ''' </summary>
        ''' <param name="value">Given Value</param>
        ''' <returns>Yes/No</returns>
        Private Function SayYesOrNo(value As Boolean) As String
            ' Maps True to Dialogs.constYes and False to Dialogs.constNo; for example,
            ' SayYesOrNo(False) returns Dialogs.constNo.
            If (value) Then
                Return Dialogs.constYes
            Else
                Return Dialogs.constNo
            End If
        End Function
    End Class
End Namespace
