Namespace Tasks
    ' Layout of the task manager window (its designer part is missing): the declared controls,
    ' created and placed in their plainest working form, with the window's handlers joined.
    Partial Public Class MainForm

        Private components As System.ComponentModel.IContainer

        Public Sub New()
            InitializeComponent()
            PrimaryStatusUpdater = New Pelvera.Windows.Application.UI.ProcessStatusUpdater()
            SecondaryStatusUpdater = New Pelvera.Windows.Application.UI.ProcessStatusUpdater(True)
            AddHandler System.Windows.Forms.Application.ThreadException, AddressOf OnThreadException
            ApplyProductInfo()
            InitializeTitle()
            ApplyGridColumns()
        End Sub

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.Toolbar = New System.Windows.Forms.ToolStrip()
            Me.ToolbarLabel = New System.Windows.Forms.ToolStripLabel()
            Me.RefreshButton = New System.Windows.Forms.ToolStripButton()
            Me.ExportButton = New System.Windows.Forms.ToolStripButton()
            Me.PrintButton = New System.Windows.Forms.ToolStripButton()
            Me.CloseButton = New System.Windows.Forms.ToolStripButton()
            Me.HelpButton = New System.Windows.Forms.ToolStripButton()
            Me.StatusBar = New System.Windows.Forms.StatusStrip()
            Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
            Me.IconImages = New System.Windows.Forms.ImageList(Me.components)
            Me.ToolbarIcons = New System.Windows.Forms.ImageList(Me.components)
            Me.StatusIcons = New System.Windows.Forms.ImageList(Me.components)
            Me.ToolTipHelp = New System.Windows.Forms.ToolTip(Me.components)
            Me.ToolTipStatus = New System.Windows.Forms.ToolTip(Me.components)
            Me.TopPanel = New System.Windows.Forms.Panel()
            Me.BottomPanel = New System.Windows.Forms.Panel()
            Me.LeftPanel = New System.Windows.Forms.Panel()
            Me.ContentPanel = New System.Windows.Forms.Panel()
            Me.FilterPanel = New System.Windows.Forms.Panel()
            Me.HostPanel = New System.Windows.Forms.Panel()
            Me.SearchPanel = New System.Windows.Forms.Panel()
            Me.NavPanel = New System.Windows.Forms.Panel()
            Me.EmptyPanel = New System.Windows.Forms.Panel()
            Me.EmptyLabel = New System.Windows.Forms.Label()
            Me.ViewerHost = New System.Windows.Forms.Integration.ElementHost()
            Me.MainSplitter = New System.Windows.Forms.SplitContainer()
            Me.DetailSplitter = New System.Windows.Forms.SplitContainer()
            Me.LowerSplitter = New System.Windows.Forms.SplitContainer()
            Me.TaskGrid = New GridEvents.TaskDataGrid()
            Me.Navigator = New GridEvents.GridNavigator()
            Me.LogGrid = New System.Windows.Forms.DataGridView()
            Me.serachBox = New System.Windows.Forms.TextBox()

            ' Task grid: one row per task (tree rows), its name, status icon and details link.
            Me.IconColumn = New System.Windows.Forms.DataGridViewImageColumn() With {.Name = Resources2.IconColumn(), .Width = 24}
            Me.TaskTypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = Resources2.NameColumn()}
            Me.StatusColumn = New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = Resources2.StatusColumnName()}
            Me.ThumbnailColumn = New System.Windows.Forms.DataGridViewImageColumn() With {.Name = Resources2.ViewDetailsColumnName(), .Width = 24}
            Me.TaskGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.IconColumn, Me.TaskTypeColumn, Me.StatusColumn, Me.ThumbnailColumn})
            Me.TaskGrid.AllowUserToAddRows = False
            Me.TaskGrid.AllowUserToDeleteRows = False
            Me.TaskGrid.RowHeadersVisible = False
            Me.TaskGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.TaskGrid.Dock = System.Windows.Forms.DockStyle.Fill

            ' Log grid: the cells LoadTaskRows creates, in that order.
            Me.ImageColumn = New System.Windows.Forms.DataGridViewImageColumn() With {.Name = Resources2.InfoColumnName(), .Width = 24}
            Me.StartTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = Resources2.StartTimeColumnName()}
            Me.EndTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = Resources2.EndTimeColumnName()}
            Me.ElapsedTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = Resources2.ElapsedTimeColumnName()}
            Me.CountColumn = New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = "CountColumn"}
            Me.SourceColumn = New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = "SourceColumn"}
            Me.ResultColumn = New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = "ResultColumn"}
            Me.RemarksColumn = New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = Resources2.RemarksColumnName()}
            Me.LinkColumn = New System.Windows.Forms.DataGridViewLinkColumn() With {.Name = Resources2.StatusColumnName()}
            Me.ActionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = "ActionColumn"}
            Me.SelectColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn() With {.Name = Resources2.UnlockColumnName(), .Visible = False}
            Me.LogGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ImageColumn, Me.StartTimeColumn, Me.EndTimeColumn, Me.ElapsedTimeColumn, Me.CountColumn, Me.SourceColumn, Me.ResultColumn, Me.RemarksColumn, Me.LinkColumn, Me.ActionColumn, Me.SelectColumn})
            Me.LogGrid.AllowUserToAddRows = False
            Me.LogGrid.AllowUserToDeleteRows = False
            Me.LogGrid.ReadOnly = True
            Me.LogGrid.RowHeadersVisible = False
            Me.LogGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.LogGrid.Dock = System.Windows.Forms.DockStyle.Fill
            Me.LogGrid.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
            Me.LogGrid.RowsDefaultCellStyle.Font = Me.LogGrid.DefaultCellStyle.Font
            Me.TaskGrid.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)

            Me.Toolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolbarLabel, Me.RefreshButton, Me.ExportButton, Me.PrintButton, Me.CloseButton, Me.HelpButton})
            Me.RefreshButton.Name = "RefreshButton"
            Me.ExportButton.Name = "ExportButton"
            Me.PrintButton.Name = "PrintButton"
            Me.CloseButton.Name = "CloseButton"
            Me.HelpButton.Name = "HelpButton"
            Me.StatusBar.Items.Add(Me.StatusLabel)

            Me.ViewerHost.Dock = System.Windows.Forms.DockStyle.Top
            Me.ViewerHost.Height = 28
            Me.ViewerHost.Child = New RibbonLibrary.RibbonControl()

            Me.serachBox.Visible = False
            Me.EmptyPanel.Visible = False
            Me.EmptyPanel.Controls.Add(Me.EmptyLabel)

            Me.MainSplitter.Dock = System.Windows.Forms.DockStyle.Fill
            Me.MainSplitter.Panel1.Controls.Add(Me.TaskGrid)
            Me.MainSplitter.Panel2.Controls.Add(Me.DetailSplitter)
            Me.DetailSplitter.Dock = System.Windows.Forms.DockStyle.Fill
            Me.DetailSplitter.Orientation = System.Windows.Forms.Orientation.Horizontal
            Me.DetailSplitter.Panel1.Controls.Add(Me.LogGrid)
            Me.DetailSplitter.Panel2.Controls.Add(Me.LowerSplitter)
            Me.LowerSplitter.Dock = System.Windows.Forms.DockStyle.Fill
            Me.LowerSplitter.Panel1.Controls.Add(Me.FilterPanel)
            Me.LowerSplitter.Panel2.Controls.Add(Me.EmptyPanel)
            Me.FilterPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.ContentPanel.Controls.Add(Me.MainSplitter)
            Me.HostPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.HostPanel.Height = 28
            Me.HostPanel.Controls.Add(Me.ViewerHost)

            Me.ClientSize = New System.Drawing.Size(960, 640)
            Me.Controls.Add(Me.ContentPanel)
            Me.Controls.Add(Me.HostPanel)
            Me.Controls.Add(Me.Toolbar)
            Me.Controls.Add(Me.StatusBar)
            Me.Name = "MainForm"

            ' Handlers of the window's controls.
            AddHandler Me.Load, AddressOf OnFormLoad
            AddHandler Me.Resize, AddressOf OnFormResize
            ' Refresh does what F5 does; no line of the window tells what Export runs, so it is joined to nothing.
            AddHandler Me.RefreshButton.Click, AddressOf OnRefreshClick
            AddHandler Me.PrintButton.Click, AddressOf OnViewClick
            AddHandler Me.CloseButton.Click, AddressOf OnExitClick
            AddHandler Me.HelpButton.Click, AddressOf OnHelpClick
            AddHandler Me.TaskGrid.RowExpanding, AddressOf OnRowSelectingShowWait
            AddHandler Me.TaskGrid.RowExpanded, AddressOf OnRowSelectionChanged
            AddHandler Me.TaskGrid.LoadLayout, AddressOf OnLoadGridLayout
            AddHandler Me.TaskGrid.BackgroundWorkCompleted, AddressOf OnBackgroundWorkCompleted
            AddHandler Me.TaskGrid.KeyDown, AddressOf OnGridKeyDown
            AddHandler Me.TaskGrid.CellClick, AddressOf OnGridCellClick2
            AddHandler Me.TaskGrid.CellEndEdit, AddressOf OnCellEndEdit
            AddHandler Me.TaskGrid.CellBeginEdit, AddressOf OnCellBeginEdit
            AddHandler Me.TaskGrid.CellMouseDown, AddressOf OnCellMouseDownAutoSize
            AddHandler Me.TaskGrid.CellMouseEnter, AddressOf OnCellMouseMoveCursor
            AddHandler Me.serachBox.Leave, AddressOf OnEndEditRequested
            AddHandler Me.LogGrid.CellClick, AddressOf OnGridCellClick
            AddHandler Me.LogGrid.RowsAdded, AddressOf OnLogRowsAdded
            AddHandler Me.LogGrid.SelectionChanged, AddressOf OnGridRowChanged
            AddHandler Me.LogGrid.DoubleClick, AddressOf OnViewClick
            AddHandler Me.LogGrid.KeyDown, AddressOf OnGridKeyDown2
            AddHandler Me.LogGrid.MouseDown, AddressOf OnGridMouseDown
            AddHandler Me.LogGrid.DataError, AddressOf OnGridDataError
            AddHandler Me.ProcessStatusUpdate, AddressOf HandleStatusUpdated
        End Sub

    End Class
End Namespace
