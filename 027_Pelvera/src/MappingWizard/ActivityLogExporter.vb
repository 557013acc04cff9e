' Builds a wizard task's result pages and drives them through the base class's Initialize, Load
' and Serialize overrides. The pages are an import summary grid, an error list, two filtered log
' grids, a report browser and a settings browser. The constructor creates the page containers,
' takes the filter combo and four toggle buttons out of each log host, wires their events and
' registers the pages in NodeContentObjects. Initialize clears and rebuilds the columns of the
' page named by its argument, shaped by TaskType, and Load then fills that page. Each log host's
' combo index decides which of two message columns Initialize leaves visible.
Imports Controls2
Imports TaskWizard

Namespace MappingWizard
Partial Public Class ActivityLogExporter
    Inherits Contracts.ProcessTaskBase
#Region " Functions for Create Page "

    ''' <summary>
    ''' taskKind is kept as TaskType and also passed to both FilteredGridView hosts; Initialize
    ''' later compares it with the list-instance and library-instances keys to choose column
    ''' layouts.
    ''' </summary>
    Public Sub New(ByVal taskNameText As String, ByVal taskKind As String)
        LogLoaded = False
        TaskName = taskNameText
        TaskType = taskKind

        ' The list must exist before the pages are added to it at the end of the constructor.
        NodeContentObjects = New List(Of GridContainer)

        '## Default Page - Import Summary
        ImportingSummaryMessageNode = New SummaryGridView(ResourceStrings.SummaryViewName())
        DirectCast(ImportingSummaryMessageNode, GridContainer).Description = ResourceStrings.SummaryDescription()
        ImportingSummaryMessageNode.BannerText = ResourceStrings.SummaryBanner()
        ProgressNode = CreateProgressNode()

        PrimaryGridHost = New FilteredGridView(ResourceStrings.PrimaryLogViewName(), taskKind)
        DirectCast(PrimaryGridHost, GridContainer).Description = ResourceStrings.PrimaryLogDescription()
        PrimaryGridHost.BannerText = ResourceStrings.PrimaryLogBanner()
        ' The DataGridView inside the host is cached so that CellFormatting can be hooked; the
        ' secondary grid shares the same OnGridCellFormatting handler.
        PrimaryGrid = DirectCast(DirectCast(PrimaryGridHost, GridContainer).ContentView, DataGridView)
        AddHandler PrimaryGrid.CellFormatting, AddressOf OnGridCellFormatting

        ViewSelector = DirectCast(DirectCast(PrimaryGridHost, ILogFilterHost).FilterControl, ToolStripComboBox)
        ' The handler is attached before SelectedIndex is set, so moving the index from its
        ' initial value to 0 already runs ApplyColumnVisibilityFromViewSelector. Setting index 0
        ' requires the combo to hold at least one item, or WinForms throws.
        AddHandler ViewSelector.SelectedIndexChanged, AddressOf ApplyColumnVisibilityFromViewSelector
        ViewSelector.SelectedIndex = 0

        ' The fields are bound by position on ILogFilterHost, not by name: IncludeHeadersCheck is
        ' the host's ErrorControl, IncludeDatesCheck its WarningControl, IncludeErrorsCheck its
        ' SuccessControl and IncludeStatusCheck its IgnoredControl. All four buttons share
        ' OnIncludeOptionsChanged.
        IncludeHeadersCheck = DirectCast(DirectCast(PrimaryGridHost, ILogFilterHost).ErrorControl, ToolStripButton)
        AddHandler IncludeHeadersCheck.CheckedChanged, AddressOf OnIncludeOptionsChanged

        IncludeDatesCheck = DirectCast(DirectCast(PrimaryGridHost, ILogFilterHost).WarningControl, ToolStripButton)
        AddHandler IncludeDatesCheck.CheckedChanged, AddressOf OnIncludeOptionsChanged

        IncludeErrorsCheck = DirectCast(DirectCast(PrimaryGridHost, ILogFilterHost).SuccessControl, ToolStripButton)
        AddHandler IncludeErrorsCheck.CheckedChanged, AddressOf OnIncludeOptionsChanged

        IncludeStatusCheck = DirectCast(DirectCast(PrimaryGridHost, ILogFilterHost).IgnoredControl, ToolStripButton)
        AddHandler IncludeStatusCheck.CheckedChanged, AddressOf OnIncludeOptionsChanged

        SecondaryGridHost = New FilteredGridView(ResourceStrings.SecondaryLogViewName(), taskKind)
        DirectCast(SecondaryGridHost, GridContainer).Description = ResourceStrings.SecondaryLogDescription()
        SecondaryGridHost.BannerText = ResourceStrings.SecondaryLogBanner()
        SecondaryGrid = DirectCast(DirectCast(SecondaryGridHost, GridContainer).ContentView, DataGridView)
        AddHandler SecondaryGrid.CellFormatting, AddressOf OnGridCellFormatting

        ' This mirrors the primary host: the secondary combo gets its own handler and is set to
        ' index 0 after the handler is attached.
        SecondaryViewSelector = DirectCast(DirectCast(SecondaryGridHost, ILogFilterHost).FilterControl, ToolStripComboBox)
        AddHandler SecondaryViewSelector.SelectedIndexChanged, AddressOf ApplyColumnVisibilityFromSecondSelector
        SecondaryViewSelector.SelectedIndex = 0

        ' SecondOptionCheck is the ErrorControl and FirstOptionCheck the WarningControl; all four
        ' secondary buttons share OnFilterOptionsChanged rather than the primary grid's handler.
        SecondOptionCheck = DirectCast(DirectCast(SecondaryGridHost, ILogFilterHost).ErrorControl, ToolStripButton)
        AddHandler SecondOptionCheck.CheckedChanged, AddressOf OnFilterOptionsChanged

        FirstOptionCheck = DirectCast(DirectCast(SecondaryGridHost, ILogFilterHost).WarningControl, ToolStripButton)
        AddHandler FirstOptionCheck.CheckedChanged, AddressOf OnFilterOptionsChanged

        SecondaryIgnoredCheck = DirectCast(DirectCast(SecondaryGridHost, ILogFilterHost).IgnoredControl, ToolStripButton)
        AddHandler SecondaryIgnoredCheck.CheckedChanged, AddressOf OnFilterOptionsChanged

        SecondarySuccessCheck = DirectCast(DirectCast(SecondaryGridHost, ILogFilterHost).SuccessControl, ToolStripButton)
        AddHandler SecondarySuccessCheck.CheckedChanged, AddressOf OnFilterOptionsChanged

        ReportBrowserNode = New BrowserView(ResourceStrings.ReportViewName())
        ReportBrowserNode.Description = ResourceStrings.ReportDescription()
        ' Navigation inside the report page is routed through OnReportBrowserNavigating.
        AddHandler DirectCast(ReportBrowserNode.ContentView, WebBrowser).Navigating, AddressOf OnReportBrowserNavigating

        SettingsBrowserNode = New BrowserView(ResourceStrings.SettingsViewName())
        SettingsBrowserNode.Description = ""

        ' NodeContentObjects is filled in this order: summary, error list, secondary log, primary
        ' log, report, settings. ErrorListNode is added as the field currently stands, because
        ' this constructor does not assign it.
        NodeContentObjects.Add(ImportingSummaryMessageNode)
        NodeContentObjects.Add(ErrorListNode)
        NodeContentObjects.Add(SecondaryGridHost)
        NodeContentObjects.Add(PrimaryGridHost)
        NodeContentObjects.Add(ReportBrowserNode)
        NodeContentObjects.Add(SettingsBrowserNode)

        '#### SET HEADER HERE ####
        ShowHeader(True)
        ShowNavigation(True)
    End Sub
#End Region


#Region " EVENTS "
    ''' <summary>
    ''' Runs the base initialization first, then rebuilds only the page whose view name matches a
    ''' case. The settings view has no case here, so nothing extra happens for it.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal pageViewName As String)
        ''## Call base method ##''
        MyBase.Initialize(pageViewName)
        Select Case pageViewName
            Case ResourceStrings.SummaryViewName()
                Dim dgView As DataGridView = DirectCast(DirectCast(ImportingSummaryMessageNode, GridContainer).ContentView, DataGridView)
                ' Each grid case brackets its rebuild between a LockWindowUpdate call with the
                ' grid's handle and one with IntPtr.Zero. Any early exit between the two would
                ' leave the pair unbalanced.
                Contracts.GridHelper.LockWindowUpdate(dgView.Handle)
                dgView.Rows.Clear()

                dgView.Columns.Clear()
                dgView.Columns.Add(ResourceStrings.StatusNFields(), ResourceStrings.StatusNFields())
                ' VB's And evaluates both comparisons, and the test is true only when TaskType is
                ' neither key. For a list or library instance the summary gets four columns:
                ' status, item name, properties and content type. Any other TaskType gives five:
                ' status, directory, file name, properties and content type.
                If TaskType <> ResourceStrings.ListInstanceSubNodeKey() And TaskType <> ResourceStrings.LibraryInstancesSubNodeKey() Then
                    dgView.Columns.Add(ResourceStrings.Directory(), ResourceStrings.ColTargetLocationColumnCaption())
                End If
                If TaskType <> ResourceStrings.ListInstanceSubNodeKey() And TaskType <> ResourceStrings.LibraryInstancesSubNodeKey() Then
                    dgView.Columns.Add(ResourceStrings.ColumnFileName(), ResourceStrings.ColumnFileName())
                Else
                    dgView.Columns.Add(ResourceStrings.ItemName(), ResourceStrings.ItemName())
                End If
                dgView.Columns.Add(ResourceStrings.colPropertiesPropertyHeader(), ResourceStrings.colPropertiesPropertyHeader())
                dgView.Columns.Add(ResourceStrings.ContentType(), ResourceStrings.ContentType())

                dgView.Columns(ResourceStrings.StatusNFields()).SortMode = DataGridViewColumnSortMode.NotSortable

                ' The Directory column exists only under the same condition, so it is looked up
                ' only then; indexing it otherwise would fail.
                If TaskType <> ResourceStrings.ListInstanceSubNodeKey() And TaskType <> ResourceStrings.LibraryInstancesSubNodeKey() Then
                    dgView.Columns(ResourceStrings.Directory()).SortMode = DataGridViewColumnSortMode.NotSortable
                End If

                ' Switching to Fill sizes the columns once to the grid's width. Switching back to
                ' None keeps those widths without refitting later.
                dgView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                dgView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                Contracts.GridHelper.ApplyGridStyle(dgView)

                dgView.SelectionMode = DataGridViewSelectionMode.CellSelect
                dgView.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
                Contracts.GridHelper.LockWindowUpdate(IntPtr.Zero)

            ' The error list always gets the same three columns (description, object details,
            ' date), and none of them can be sorted.
            Case ResourceStrings.ErrorListViewName()
                Dim dgView As DataGridView = DirectCast(DirectCast(ErrorListNode, GridContainer).ContentView, DataGridView)
                Contracts.GridHelper.LockWindowUpdate(dgView.Handle)
                dgView.Rows.Clear()

                dgView.Columns.Clear()
                dgView.Columns.Add(ResourceStrings.colLogDescriptionHeader(), ResourceStrings.colLogDescriptionHeader())
                dgView.Columns.Add(ResourceStrings.colLogObjectDetailsHeader(), ResourceStrings.colLogObjectDetailsHeader())
                dgView.Columns.Add(ResourceStrings.colLogErrorDateHeader(), ResourceStrings.colLogErrorDateHeader())

                dgView.Columns(ResourceStrings.colLogDescriptionHeader()).SortMode = DataGridViewColumnSortMode.NotSortable
                dgView.Columns(ResourceStrings.colLogObjectDetailsHeader()).SortMode = DataGridViewColumnSortMode.NotSortable
                dgView.Columns(ResourceStrings.colLogErrorDateHeader()).SortMode = DataGridViewColumnSortMode.NotSortable

                dgView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                dgView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                Contracts.GridHelper.ApplyGridStyle(dgView)

                dgView.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
                Contracts.GridHelper.LockWindowUpdate(IntPtr.Zero)

            Case ResourceStrings.SecondaryLogViewName()
                Dim dgView As DataGridView = DirectCast(DirectCast(SecondaryGridHost, GridContainer).ContentView, DataGridView)

                Contracts.GridHelper.LockWindowUpdate(dgView.Handle)
                dgView.Rows.Clear()

                dgView.Columns.Clear()

                ' For tasks that are not list or library instances, two columns share the message
                ' caption: colLogMessageKey and ColLogDirectoryHeader. Index 0 in the selector
                ' shows the ColLogDirectoryHeader column and hides the other, and any other index
                ' reverses this. List and library tasks hide the selector and add only the
                ' ColLogDirectoryHeader column.
                If TaskType <> ResourceStrings.ListInstanceSubNodeKey() And TaskType <> ResourceStrings.LibraryInstancesSubNodeKey() Then
                    Me.AddColumn(dgView, ResourceStrings.colLogMessageKey(), ResourceStrings.colLogMessageHeader(), GetType(System.String), False)
                    Me.AddColumn(dgView, ResourceStrings.Directory(), ResourceStrings.ColDirectoryCaption(), GetType(System.String), False)
                    Me.AddColumn(dgView, ResourceStrings.ColLogDirectoryHeader(), ResourceStrings.colLogMessageHeader(), GetType(System.String), False)
                    SecondaryViewSelector.Visible = True
                    Dim lstDescSel As Boolean = SecondaryViewSelector.SelectedIndex = 0
                    If lstDescSel Then
                        dgView.Columns(ResourceStrings.colLogMessageKey()).Visible = False
                        dgView.Columns(ResourceStrings.ColLogDirectoryHeader()).Visible = True
                    Else
                        dgView.Columns(ResourceStrings.colLogMessageKey()).Visible = True
                        dgView.Columns(ResourceStrings.ColLogDirectoryHeader()).Visible = False
                    End If
                Else
                    SecondaryViewSelector.Visible = False
                    Me.AddColumn(dgView, ResourceStrings.ColLogDirectoryHeader(), ResourceStrings.colLogMessageHeader(), GetType(System.String), False)
                End If
                Me.AddColumn(dgView, ResourceStrings.colObjNameHeader(), ResourceStrings.colTypeHeader(), GetType(System.String), False)
                Me.AddColumn(dgView, ResourceStrings.LogType(), ResourceStrings.LogType(), GetType(System.String), False)
                Me.AddColumn(dgView, ResourceStrings.colLogErrorDateHeader(), ResourceStrings.colLogErrorDateHeader(), GetType(System.String), False)

                ' Status is the only column added with an Icon value type and with the last
                ' AddColumn argument set to True. The timestamp column is typed DateTime while the
                ' date column stays a String.
                Me.AddColumn(dgView, ResourceStrings.ColumnStatus(), ResourceStrings.colStatusHeader(), GetType(System.Drawing.Icon), True) 'colStatusHeader
                Me.AddColumn(dgView, ResourceStrings.colTimeStamp(), ResourceStrings.colTimeStampHeader(), GetType(System.DateTime), False)

                Contracts.GridHelper.LockWindowUpdate(IntPtr.Zero)

            Case ResourceStrings.PrimaryLogViewName()
                Dim dgView As DataGridView = DirectCast(DirectCast(PrimaryGridHost, GridContainer).ContentView, DataGridView)

                Contracts.GridHelper.LockWindowUpdate(dgView.Handle)
                dgView.Rows.Clear()

                dgView.Columns.Clear()

                ' The same column logic as the secondary grid, driven by ViewSelector.
                If TaskType <> ResourceStrings.ListInstanceSubNodeKey() And TaskType <> ResourceStrings.LibraryInstancesSubNodeKey() Then
                    Me.AddColumn(dgView, ResourceStrings.colLogMessageKey(), ResourceStrings.colLogMessageHeader(), GetType(System.String), False)
                    Me.AddColumn(dgView, ResourceStrings.Directory(), ResourceStrings.ColDirectoryCaption(), GetType(System.String), False)
                    Me.AddColumn(dgView, ResourceStrings.ColLogDirectoryHeader(), ResourceStrings.colLogMessageHeader(), GetType(System.String), False)
                    ViewSelector.Visible = True
                    Dim lstDescSel As Boolean = ViewSelector.SelectedIndex = 0
                    If lstDescSel Then
                        dgView.Columns(ResourceStrings.colLogMessageKey()).Visible = False
                        dgView.Columns(ResourceStrings.ColLogDirectoryHeader()).Visible = True
                    Else
                        dgView.Columns(ResourceStrings.colLogMessageKey()).Visible = True
                        dgView.Columns(ResourceStrings.ColLogDirectoryHeader()).Visible = False
                    End If
                Else
                    ViewSelector.Visible = False
                    Me.AddColumn(dgView, ResourceStrings.ColLogDirectoryHeader(), ResourceStrings.colLogMessageHeader(), GetType(System.String), False)
                End If
                Me.AddColumn(dgView, ResourceStrings.colObjNameHeader(), ResourceStrings.colTypeHeader(), GetType(System.String), False)
                ' The primary layout differs from the secondary one only by this Double-typed size
                ' column.
                Me.AddColumn(dgView, ResourceStrings.ColumnSize(), ResourceStrings.colSizeHeader(), GetType(System.Double), False)
                Me.AddColumn(dgView, ResourceStrings.LogType(), ResourceStrings.LogType(), GetType(System.String), False)
                Me.AddColumn(dgView, ResourceStrings.colLogErrorDateHeader(), ResourceStrings.colLogErrorDateHeader(), GetType(System.String), False)

                Me.AddColumn(dgView, ResourceStrings.ColumnStatus(), ResourceStrings.colStatusHeader(), GetType(System.Drawing.Icon), True) 'colStatusHeader
                Me.AddColumn(dgView, ResourceStrings.colTimeStamp(), ResourceStrings.colTimeStampHeader(), GetType(System.DateTime), False)

                Contracts.GridHelper.LockWindowUpdate(IntPtr.Zero)

            Case ResourceStrings.ReportViewName()
                Dim webBrowser As System.Windows.Forms.WebBrowser = DirectCast(ReportBrowserNode.ContentView, System.Windows.Forms.WebBrowser)
                ' Clearing DocumentText empties the browser before LoadReport fills it again.
                webBrowser.DocumentText = ""
        End Select
    End Sub

    ''' <summary>
    ''' CancelRequested is reset before every page load, so a cancel from an earlier load does not
    ''' stop this one. Each view name is sent to its own loader. The primary loader gets four True
    ''' flags and the secondary loader two, matching the number of toggle buttons each host wires.
    ''' </summary>
    Public Overrides Sub Load(ByVal pageViewName As String)
        CancelRequested = False
        Select Case pageViewName
            Case ResourceStrings.SummaryViewName()
                PopulateActivityGrid()
            Case ResourceStrings.ErrorListViewName()
                LoadActivityLog2()
            Case ResourceStrings.PrimaryLogViewName()
                LoadPrimaryGrid(True, True, True, True)
            Case ResourceStrings.SecondaryLogViewName()
                LoadGrid(True, True)
            Case ResourceStrings.ReportViewName()
                LoadReport()
            Case ResourceStrings.SettingsViewName()
                LoadSettingsPage()
        End Select
    End Sub

    Public Overrides Sub Serialize(ByVal pageViewName As String, ByVal fileName As String)
        ' Base serialization runs first, and then ExportToFile writes to the same fileName
        ' whichever page was named.
        MyBase.Serialize(pageViewName, fileName)
        ExportToFile(fileName)
    End Sub

    ''' <summary>
    ''' Maps True to the resource Yes label and False to the No label.
    ''' </summary>
    Private Function ChooseLabel(ByVal value As Boolean) As String
        If value Then
            Return ResourceStrings.YesLabel()
        End If
        Return ResourceStrings.NoLabel()
    End Function

#End Region

End Class
End Namespace
