Namespace Forms

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class MainForm
        Inherits System.Windows.Forms.Form

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
            Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
            Dim ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
            Dim ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
            Me.MainToolStripButton_New = New System.Windows.Forms.ToolStripButton()
            Me.TaskMenuStrip = New System.Windows.Forms.MenuStrip()
            Me.TasksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.NewToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
            Me.startButton = New System.Windows.Forms.ToolStripMenuItem()
            Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
            Me.stopButton = New System.Windows.Forms.ToolStripMenuItem()
            Me.addButton = New System.Windows.Forms.ToolStripMenuItem()
            Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
            Me.scheduleMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
            Me.editButton = New System.Windows.Forms.ToolStripMenuItem()
            Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
            Me.ExitToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
            Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.refreshButton = New System.Windows.Forms.ToolStripMenuItem()
            Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
            Me.deleteButton = New System.Windows.Forms.ToolStripMenuItem()
            Me.TasksListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.InitializeNewTaskListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.OpenTaskListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.CloseTaskListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.NewTaskToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.EditTaskToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.RunMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.ScheduleTaskToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.DeleteTaskToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.runButton = New System.Windows.Forms.ToolStripMenuItem()
            Me.ToolStripMenuItem_TL3 = New System.Windows.Forms.ToolStripSeparator()
            Me.moveUpButton = New System.Windows.Forms.ToolStripMenuItem()
            Me.moveDownButton = New System.Windows.Forms.ToolStripMenuItem()
            Me.NavigationLinksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.InitializeNewNavigationListMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.ToolStripSeparator_ToolsMenu = New System.Windows.Forms.ToolStripSeparator()
            Me.titleLabel = New System.Windows.Forms.ToolStripMenuItem()
            Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
            Me.MainToolStripButton_CopyTask = New System.Windows.Forms.ToolStripButton()
            Me.exportButton = New System.Windows.Forms.ToolStripButton()
            Me.importButton = New System.Windows.Forms.ToolStripButton()
            Me.copyButton = New System.Windows.Forms.ToolStripButton()
            Me.pasteButton = New System.Windows.Forms.ToolStripButton()
            Me.previewButton = New System.Windows.Forms.ToolStripButton()
            Me.logButton = New System.Windows.Forms.ToolStripButton()
            Me.StatusToolStripButton = New System.Windows.Forms.ToolStripButton()
            Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
            Me.statusLabel = New System.Windows.Forms.ToolStripStatusLabel()
            Me.InitPanel = New System.Windows.Forms.Panel()
            Me.LoadSplitContainer = New System.Windows.Forms.SplitContainer()
            Me.TasksSplitContainer = New System.Windows.Forms.SplitContainer()
            Me.ColorComboBox = New System.Windows.Forms.ComboBox()
            Me.ActivityGrid = New IActivityGrid()
            Me.TaskListBinder = New IColumnBinder()
            Me.StartTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.EndTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.ElapsedTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.RemarksColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.SourceUserColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.LockColumn = New System.Windows.Forms.DataGridViewImageColumn()
            Me.LoadTasksStrip = New System.Windows.Forms.ToolStrip()
            Me.LoadTasksGridLabel = New System.Windows.Forms.ToolStripLabel()
            Me.TasksSplitContainer_Right = New System.Windows.Forms.SplitContainer()
            Me.gridView = New System.Windows.Forms.DataGridView()
            Me.NavigationLinksNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.NavigationLinksUrlColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.NavigationLinksDateColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.NavigationLinksUserColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.NavigationLinksSelectedColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
            Me.NavigationLinksTypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.ToolStrip_NL_DataGrid = New System.Windows.Forms.ToolStrip()
            Me.LoadNaviagationLinksGridLabel = New System.Windows.Forms.ToolStripLabel()
            Me.closeButton = New System.Windows.Forms.ToolStripButton()
            Me.cancelButton = New System.Windows.Forms.ToolStripButton()
            Me.helpButton = New System.Windows.Forms.ToolStripButton()
            Me.resumeButton = New System.Windows.Forms.ToolStripButton()
            Me.pauseButton = New System.Windows.Forms.ToolStripButton()
            Me.StatusImageList = New System.Windows.Forms.ImageList(Me.components)
            Me.DetailsLinkColumn = New System.Windows.Forms.DataGridViewLinkColumn()
            Me.MainMenuPanel = New System.Windows.Forms.Panel()
            Me.ToolStripPanel = New System.Windows.Forms.Panel()
            Me.ReportsPanel = New System.Windows.Forms.Panel()
            Me.CleanupButton = New System.Windows.Forms.Button()
            Me.CalenderImageList = New System.Windows.Forms.ImageList(Me.components)
            Me.ReportThemeGroupBox = New System.Windows.Forms.GroupBox()
            Me.PeriodTitlelabel = New System.Windows.Forms.Label()
            Me.DateRangeTitlelabel = New System.Windows.Forms.Label()
            Me.PeriodValueLabel = New System.Windows.Forms.Label()
            Me.DateRangeValueLabel = New System.Windows.Forms.Label()
            Me.ModuleLinkLabelCollection = New ProgressGauge()
            Me.NavStartLinkLabelCollection = New ProgressGauge()
            Me.StandardContentPanel = New System.Windows.Forms.Panel()
            Me.ColumnHeader4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.ColumnHeader3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.UrlColumnHeader = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.NavigationTreeStatusImageListView = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.LinkTypeColumnHeader = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.NavigationTreeTitleColumnHeader = New IColumnBinder()
            Me.TaskIconColumnHeader = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.TaskColumnHeader = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.StartTimeColumnHeader = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.EndTimeColumnHeader = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.ElapsedTimeColumnHeader = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.TaskNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.TaskTypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.TaskMenuStrip.SuspendLayout()
            Me.MainToolStrip.SuspendLayout()
            Me.StatusStrip1.SuspendLayout()
            Me.InitPanel.SuspendLayout()
            DirectCast(Me.LoadSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.LoadSplitContainer.Panel1.SuspendLayout()
            Me.LoadSplitContainer.Panel2.SuspendLayout()
            Me.LoadSplitContainer.SuspendLayout()
            DirectCast(Me.TasksSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.TasksSplitContainer.Panel1.SuspendLayout()
            Me.TasksSplitContainer.SuspendLayout()
            DirectCast(Me.ActivityGrid, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.LoadTasksStrip.SuspendLayout()
            DirectCast(Me.TasksSplitContainer_Right, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.TasksSplitContainer_Right.Panel2.SuspendLayout()
            Me.TasksSplitContainer_Right.SuspendLayout()
            DirectCast(Me.gridView, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.ToolStrip_NL_DataGrid.SuspendLayout()
            Me.MainMenuPanel.SuspendLayout()
            Me.ToolStripPanel.SuspendLayout()
            Me.ReportsPanel.SuspendLayout()
            Me.StandardContentPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'ToolStripSeparator1
            '
            ToolStripSeparator1.Name = "ToolStripSeparator1"
            ToolStripSeparator1.Size = New System.Drawing.Size(6, 52)
            '
            'ToolStripSeparator2
            '
            ToolStripSeparator2.Name = "ToolStripSeparator2"
            ToolStripSeparator2.Size = New System.Drawing.Size(6, 52)
            '
            'ToolStripSeparator3
            '
            ToolStripSeparator3.Name = "ToolStripSeparator3"
            ToolStripSeparator3.Size = New System.Drawing.Size(6, 52)
            '
            'MainToolStripButton_New
            '
            Me.MainToolStripButton_New.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.MainToolStripButton_New.Image = CType(resources.GetObject("MainToolStripButton_New.Image"), System.Drawing.Image)
            Me.MainToolStripButton_New.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.MainToolStripButton_New.Name = "MainToolStripButton_New"
            Me.MainToolStripButton_New.Size = New System.Drawing.Size(23, 22)
            Me.MainToolStripButton_New.Text = "MainToolStripButton_New"
            '
            'TaskMenuStrip
            '
            Me.TaskMenuStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
            Me.TaskMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TasksToolStripMenuItem, Me.RefreshToolStripMenuItem, Me.TasksListToolStripMenuItem, Me.NavigationLinksToolStripMenuItem})
            Me.TaskMenuStrip.Location = New System.Drawing.Point(0, 0)
            Me.TaskMenuStrip.Name = "MainMenuStrip"
            Me.TaskMenuStrip.Size = New System.Drawing.Size(844, 24)
            Me.TaskMenuStrip.TabIndex = 0
            Me.TaskMenuStrip.Text = "MenuStrip1"
            '
            'TasksToolStripMenuItem
            '
            Me.TasksToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem1, Me.startButton, Me.ToolStripSeparator4, Me.stopButton, Me.addButton, Me.ToolStripSeparator5, Me.scheduleMenuItem, Me.ToolStripSeparator6, Me.editButton, Me.ToolStripSeparator7, Me.ExitToolStripMenuItem1})
            Me.TasksToolStripMenuItem.Name = "TasksToolStripMenuItem"
            Me.TasksToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
            Me.TasksToolStripMenuItem.Size = New System.Drawing.Size(43, 20)
            Me.TasksToolStripMenuItem.Text = "Tas&ks"
            '
            'NewToolStripMenuItem1
            '
            Me.NewToolStripMenuItem1.Image = My.Resources.Resources.NewTask
            Me.NewToolStripMenuItem1.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.NewToolStripMenuItem1.Name = "NewToolStripMenuItem1"
            Me.NewToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
            Me.NewToolStripMenuItem1.Size = New System.Drawing.Size(200, 26)
            Me.NewToolStripMenuItem1.Text = "&New Task..."
            '
            'startButton
            '
            Me.startButton.Image = My.Resources.Resources.EditTask
            Me.startButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.startButton.Name = "EditToolStripMenuItem1"
            Me.startButton.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
            Me.startButton.Size = New System.Drawing.Size(200, 26)
            Me.startButton.Text = "&Edit Task..."
            '
            'ToolStripSeparator4
            '
            Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
            Me.ToolStripSeparator4.Size = New System.Drawing.Size(197, 6)
            '
            'stopButton
            '
            Me.stopButton.Image = My.Resources.Resources.CopyTask
            Me.stopButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.stopButton.Name = "CopyToolStripMenuItem1"
            Me.stopButton.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
            Me.stopButton.Size = New System.Drawing.Size(200, 26)
            Me.stopButton.Text = "&Copy Task..."
            '
            'addButton
            '
            Me.addButton.Image = My.Resources.Resources.DeleteTask
            Me.addButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.addButton.Name = "DeleteToolStripMenuItem1"
            Me.addButton.ShortcutKeys = System.Windows.Forms.Keys.Delete
            Me.addButton.Size = New System.Drawing.Size(200, 26)
            Me.addButton.Text = "&Delete Task..."
            '
            'ToolStripSeparator5
            '
            Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
            Me.ToolStripSeparator5.Size = New System.Drawing.Size(197, 6)
            '
            'scheduleMenuItem
            '
            Me.scheduleMenuItem.Image = My.Resources.Resources.ScheduleTask
            Me.scheduleMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.scheduleMenuItem.Name = "ScheduleToolStripMenuItem1"
            Me.scheduleMenuItem.Size = New System.Drawing.Size(200, 26)
            Me.scheduleMenuItem.Text = "Sch&edule Task..."
            '
            'ToolStripSeparator6
            '
            Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
            Me.ToolStripSeparator6.Size = New System.Drawing.Size(197, 6)
            '
            'editButton
            '
            Me.editButton.Image = My.Resources.Resources.RunTask
            Me.editButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.editButton.Name = "RunNowToolStripMenuItem"
            Me.editButton.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
            Me.editButton.Size = New System.Drawing.Size(200, 26)
            Me.editButton.Text = "&Run Task..."
            '
            'ToolStripSeparator7
            '
            Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
            Me.ToolStripSeparator7.Size = New System.Drawing.Size(197, 6)
            '
            'ExitToolStripMenuItem1
            '
            Me.ExitToolStripMenuItem1.Name = "ExitToolStripMenuItem1"
            Me.ExitToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
            Me.ExitToolStripMenuItem1.Size = New System.Drawing.Size(200, 26)
            Me.ExitToolStripMenuItem1.Text = "E&xit"
            '
            'RefreshToolStripMenuItem
            '
            Me.RefreshToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.refreshButton, Me.ToolStripSeparator8, Me.deleteButton})
            Me.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem"
            Me.RefreshToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
            Me.RefreshToolStripMenuItem.Text = "&View"
            '
            'refreshButton
            '
            Me.refreshButton.Image = My.Resources.Resources.Refresh
            Me.refreshButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
            Me.refreshButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.refreshButton.Name = "RefreshStripMenuItem1"
            Me.refreshButton.ShortcutKeys = System.Windows.Forms.Keys.F5
            Me.refreshButton.Size = New System.Drawing.Size(146, 26)
            Me.refreshButton.Text = "&Refresh"
            '
            'ToolStripSeparator8
            '
            Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
            Me.ToolStripSeparator8.Size = New System.Drawing.Size(143, 6)
            '
            'deleteButton
            '
            Me.deleteButton.Image = My.Resources.Resources.TaskHistory
            Me.deleteButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.deleteButton.Name = "TaskHistoryToolStripMenuItem_TL"
            Me.deleteButton.Size = New System.Drawing.Size(146, 26)
            Me.deleteButton.Text = "Task &History"
            '
            'TasksListToolStripMenuItem
            '
            Me.TasksListToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InitializeNewTaskListToolStripMenuItem, Me.OpenTaskListToolStripMenuItem, Me.CloseTaskListToolStripMenuItem, Me.NewTaskToolStripMenuItem, Me.EditTaskToolStripMenuItem, Me.RunMenuItem, Me.ScheduleTaskToolStripMenuItem, Me.DeleteTaskToolStripMenuItem, Me.runButton, Me.ToolStripMenuItem_TL3, Me.moveUpButton, Me.moveDownButton})
            Me.TasksListToolStripMenuItem.Name = "TasksListToolStripMenuItem"
            Me.TasksListToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
            Me.TasksListToolStripMenuItem.Text = "Task&s"
            '
            'InitializeNewTaskListToolStripMenuItem
            '
            Me.InitializeNewTaskListToolStripMenuItem.Name = "InitializeNewTaskListToolStripMenuItem"
            Me.InitializeNewTaskListToolStripMenuItem.Size = New System.Drawing.Size(258, 26)
            Me.InitializeNewTaskListToolStripMenuItem.Text = "Initialize New Task List..."
            '
            'OpenTaskListToolStripMenuItem
            '
            Me.OpenTaskListToolStripMenuItem.Name = "OpenTaskListToolStripMenuItem"
            Me.OpenTaskListToolStripMenuItem.Size = New System.Drawing.Size(258, 26)
            Me.OpenTaskListToolStripMenuItem.Text = "Open Task List..."
            '
            'CloseTaskListToolStripMenuItem
            '
            Me.CloseTaskListToolStripMenuItem.Name = "CloseTaskListToolStripMenuItem"
            Me.CloseTaskListToolStripMenuItem.ShortcutKeyDisplayString = ""
            Me.CloseTaskListToolStripMenuItem.Size = New System.Drawing.Size(258, 26)
            Me.CloseTaskListToolStripMenuItem.Text = "Close Task List"
            '
            'NewTaskToolStripMenuItem
            '
            Me.NewTaskToolStripMenuItem.Name = "NewTaskToolStripMenuItem"
            Me.NewTaskToolStripMenuItem.Size = New System.Drawing.Size(258, 26)
            Me.NewTaskToolStripMenuItem.Text = "New Task"
            '
            'EditTaskToolStripMenuItem
            '
            Me.EditTaskToolStripMenuItem.Name = "EditTaskToolStripMenuItem"
            Me.EditTaskToolStripMenuItem.Size = New System.Drawing.Size(258, 26)
            Me.EditTaskToolStripMenuItem.Text = "Edit Task"
            '
            'RunMenuItem
            '
            Me.RunMenuItem.Name = "RunTaskToolStripMenuItem"
            Me.RunMenuItem.Size = New System.Drawing.Size(258, 26)
            Me.RunMenuItem.Text = "Run Task"
            '
            'ScheduleTaskToolStripMenuItem
            '
            Me.ScheduleTaskToolStripMenuItem.Name = "ScheduleTaskToolStripMenuItem"
            Me.ScheduleTaskToolStripMenuItem.Size = New System.Drawing.Size(258, 26)
            Me.ScheduleTaskToolStripMenuItem.Text = "Schedule Task"
            '
            'DeleteTaskToolStripMenuItem
            '
            Me.DeleteTaskToolStripMenuItem.Name = "DeleteTaskToolStripMenuItem"
            Me.DeleteTaskToolStripMenuItem.Size = New System.Drawing.Size(258, 26)
            Me.DeleteTaskToolStripMenuItem.Text = "Delete Task"
            '
            'runButton
            '
            Me.runButton.Image = My.Resources.Resources.CleanupTaskHistory
            Me.runButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.runButton.Name = "CleanupTaskHistoryToolStripMenuItem_TL"
            Me.runButton.Size = New System.Drawing.Size(258, 26)
            Me.runButton.Text = "Cleanup Task History"
            '
            'ToolStripMenuItem_TL3
            '
            Me.ToolStripMenuItem_TL3.Name = "ToolStripMenuItem_TL3"
            Me.ToolStripMenuItem_TL3.Size = New System.Drawing.Size(255, 6)
            '
            'moveUpButton
            '
            Me.moveUpButton.Image = My.Resources.Resources.TaskHistory
            Me.moveUpButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.moveUpButton.Name = "TaskListHistoryToolStripMenuItem"
            Me.moveUpButton.Size = New System.Drawing.Size(258, 26)
            Me.moveUpButton.Text = "Task History"
            '
            'moveDownButton
            '
            Me.moveDownButton.Image = My.Resources.Resources.Delete
            Me.moveDownButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
            Me.moveDownButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.moveDownButton.Name = "DeleteAllTasksToolStripMenuItem_TL"
            Me.moveDownButton.Size = New System.Drawing.Size(258, 26)
            Me.moveDownButton.Text = "Delete All Tasks"
            '
            'NavigationLinksToolStripMenuItem
            '
            Me.NavigationLinksToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InitializeNewNavigationListMenuItem, Me.ToolStripSeparator_ToolsMenu, Me.titleLabel})
            Me.NavigationLinksToolStripMenuItem.Name = "NavigationLinksToolStripMenuItem"
            Me.NavigationLinksToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
            Me.NavigationLinksToolStripMenuItem.Text = "&Tools"
            '
            'InitializeNewNavigationListMenuItem
            '
            Me.InitializeNewNavigationListMenuItem.Name = "InitializeNewNavigationListMenuItem"
            Me.InitializeNewNavigationListMenuItem.Size = New System.Drawing.Size(131, 22)
            Me.InitializeNewNavigationListMenuItem.Text = "Initialize New"
            '
            'ToolStripSeparator_ToolsMenu
            '
            Me.ToolStripSeparator_ToolsMenu.Name = "ToolStripSeparator_ToolsMenu"
            Me.ToolStripSeparator_ToolsMenu.Size = New System.Drawing.Size(128, 6)
            '
            'titleLabel
            '
            Me.titleLabel.Name = "CloseNavigationLinksToolStripMenuItem"
            Me.titleLabel.Size = New System.Drawing.Size(131, 22)
            Me.titleLabel.Text = "Close"
            '
            'MainToolStrip
            '
            Me.MainToolStrip.BackColor = System.Drawing.SystemColors.Control
            Me.MainToolStrip.Dock = System.Windows.Forms.DockStyle.Fill
            Me.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
            Me.MainToolStrip.ImageScalingSize = New System.Drawing.Size(32, 32)
            Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MainToolStripButton_CopyTask, Me.exportButton, ToolStripSeparator1, Me.importButton, Me.copyButton, ToolStripSeparator2, Me.pasteButton, ToolStripSeparator3, Me.previewButton, Me.logButton, Me.StatusToolStripButton})
            Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
            Me.MainToolStrip.Name = "MainToolStrip"
            Me.MainToolStrip.Size = New System.Drawing.Size(288, 52)
            Me.MainToolStrip.TabIndex = 1
            Me.MainToolStrip.Text = "ToolStrip1"
            '
            'MainToolStripButton_CopyTask
            '
            Me.MainToolStripButton_CopyTask.Image = My.Resources.Resources.NewTask
            Me.MainToolStripButton_CopyTask.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.MainToolStripButton_CopyTask.Name = "MainToolStripButton_CopyTask"
            Me.MainToolStripButton_CopyTask.Size = New System.Drawing.Size(62, 49)
            Me.MainToolStripButton_CopyTask.Text = "New Task"
            Me.MainToolStripButton_CopyTask.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
            '
            'exportButton
            '
            Me.exportButton.Enabled = False
            Me.exportButton.Image = My.Resources.Resources.EditTask
            Me.exportButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.exportButton.Name = "MainToolStripButton_EditTask"
            Me.exportButton.Size = New System.Drawing.Size(58, 49)
            Me.exportButton.Text = "Edit Task"
            Me.exportButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
            '
            'importButton
            '
            Me.importButton.Enabled = False
            Me.importButton.Image = My.Resources.Resources.CopyTask
            Me.importButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.importButton.Name = "MainToolStripButton_CopyTask1"
            Me.importButton.Size = New System.Drawing.Size(66, 49)
            Me.importButton.Text = "Copy Task"
            Me.importButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
            '
            'copyButton
            '
            Me.copyButton.Enabled = False
            Me.copyButton.Image = My.Resources.Resources.DeleteTask
            Me.copyButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.copyButton.Name = "MainToolStripButton_DeleteTask"
            Me.copyButton.Size = New System.Drawing.Size(71, 49)
            Me.copyButton.Text = "Delete Task"
            Me.copyButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
            '
            'pasteButton
            '
            Me.pasteButton.Enabled = False
            Me.pasteButton.Image = My.Resources.Resources.RunTask
            Me.pasteButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.pasteButton.Name = "MainToolStripButton_RunTask"
            Me.pasteButton.Size = New System.Drawing.Size(60, 51)
            Me.pasteButton.Text = "Run Task"
            Me.pasteButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
            '
            'previewButton
            '
            Me.previewButton.Enabled = False
            Me.previewButton.Image = My.Resources.Resources.TaskHistory
            Me.previewButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.previewButton.Name = "MainToolStripButton_TaskHistory"
            Me.previewButton.Size = New System.Drawing.Size(70, 51)
            Me.previewButton.Text = "Task History"
            Me.previewButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
            '
            'logButton
            '
            Me.logButton.Enabled = False
            Me.logButton.Image = My.Resources.Resources.CleanupTaskHistory
            Me.logButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.logButton.Name = "VersionToolStripButton"
            Me.logButton.Size = New System.Drawing.Size(96, 51)
            Me.logButton.Text = "Version Control"
            Me.logButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
            '
            'StatusToolStripButton
            '
            Me.StatusToolStripButton.Image = My.Resources.Resources.WS_Green
            Me.StatusToolStripButton.ImageTransparentColor = System.Drawing.Color.White
            Me.StatusToolStripButton.Name = "StatusToolStripButton"
            Me.StatusToolStripButton.Size = New System.Drawing.Size(116, 51)
            Me.StatusToolStripButton.Text = "Service Status"
            Me.StatusToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
            Me.StatusToolStripButton.Visible = False
            '
            'StatusStrip1
            '
            Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusLabel})
            Me.StatusStrip1.Location = New System.Drawing.Point(0, 587)
            Me.StatusStrip1.Name = "StatusStrip1"
            Me.StatusStrip1.Size = New System.Drawing.Size(846, 22)
            Me.StatusStrip1.TabIndex = 2
            Me.StatusStrip1.Text = "StatusStrip1"
            '
            'statusLabel
            '
            Me.statusLabel.Name = "StatusLabel_Main"
            Me.statusLabel.Size = New System.Drawing.Size(831, 17)
            Me.statusLabel.Spring = True
            Me.statusLabel.Text = "Ready"
            Me.statusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'InitPanel
            '
            Me.InitPanel.Controls.Add(Me.LoadSplitContainer)
            Me.InitPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.InitPanel.Location = New System.Drawing.Point(0, 0)
            Me.InitPanel.Name = "InitPanel"
            Me.InitPanel.Padding = New System.Windows.Forms.Padding(4)
            Me.InitPanel.Size = New System.Drawing.Size(846, 509)
            Me.InitPanel.TabIndex = 3
            Me.InitPanel.Visible = False
            '
            'LoadSplitContainer
            '
            Me.LoadSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
            Me.LoadSplitContainer.Location = New System.Drawing.Point(4, 4)
            Me.LoadSplitContainer.Name = "LoadSplitContainer"
            Me.LoadSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
            '
            'LoadSplitContainer.Panel1
            '
            Me.LoadSplitContainer.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
            Me.LoadSplitContainer.Panel1.Controls.Add(Me.TasksSplitContainer)
            '
            'LoadSplitContainer.Panel2
            '
            Me.LoadSplitContainer.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
            Me.LoadSplitContainer.Panel2.Controls.Add(Me.TasksSplitContainer_Right)
            Me.LoadSplitContainer.Size = New System.Drawing.Size(838, 501)
            Me.LoadSplitContainer.SplitterDistance = 300
            Me.LoadSplitContainer.TabIndex = 4
            Me.LoadSplitContainer.Visible = False
            '
            'TasksSplitContainer
            '
            Me.TasksSplitContainer.BackColor = System.Drawing.SystemColors.Control
            Me.TasksSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
            Me.TasksSplitContainer.Location = New System.Drawing.Point(0, 0)
            Me.TasksSplitContainer.Name = "TasksSplitContainer"
            Me.TasksSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
            '
            'TasksSplitContainer.Panel1
            '
            Me.TasksSplitContainer.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
            Me.TasksSplitContainer.Panel1.Controls.Add(Me.ColorComboBox)
            Me.TasksSplitContainer.Panel1.Controls.Add(Me.ActivityGrid)
            Me.TasksSplitContainer.Panel1.Controls.Add(Me.LoadTasksStrip)
            '
            'TasksSplitContainer.Panel2
            '
            Me.TasksSplitContainer.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
            Me.TasksSplitContainer.Panel2Collapsed = True
            Me.TasksSplitContainer.Size = New System.Drawing.Size(838, 300)
            Me.TasksSplitContainer.SplitterDistance = 121
            Me.TasksSplitContainer.TabIndex = 0
            Me.TasksSplitContainer.Visible = False
            '
            'ColorComboBox
            '
            Me.ColorComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
            Me.ColorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.ColorComboBox.FormattingEnabled = True
            Me.ColorComboBox.Location = New System.Drawing.Point(109, 1)
            Me.ColorComboBox.Margin = New System.Windows.Forms.Padding(1, 1, 1, 2)
            Me.ColorComboBox.Name = "TaskListComboBox"
            Me.ColorComboBox.Size = New System.Drawing.Size(121, 22)
            Me.ColorComboBox.Sorted = True
            Me.ColorComboBox.TabIndex = 9
            '
            'ActivityGrid
            '
            Me.ActivityGrid.AllowUserToAddRows = False
            Me.ActivityGrid.AllowUserToDeleteRows = False
            DataGridViewCellStyle10.BackColor = System.Drawing.Color.WhiteSmoke
            Me.ActivityGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle10
            Me.ActivityGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
            Me.ActivityGrid.BackgroundColor = System.Drawing.SystemColors.Window
            Me.ActivityGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
            Me.ActivityGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TaskListBinder, Me.StartTimeColumn, Me.EndTimeColumn, Me.ElapsedTimeColumn, Me.RemarksColumn, Me.SourceUserColumn, Me.LockColumn})
            DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
            DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Window
            DataGridViewCellStyle13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.ControlText
            DataGridViewCellStyle13.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
            DataGridViewCellStyle13.SelectionBackColor = System.Drawing.Color.LightGray
            DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.ControlText
            DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
            Me.ActivityGrid.DefaultCellStyle = DataGridViewCellStyle13
            Me.ActivityGrid.Dock = System.Windows.Forms.DockStyle.Fill
            Me.ActivityGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
            Me.ActivityGrid.GridColor = System.Drawing.Color.LightGray
            Me.ActivityGrid.SetImageList(Nothing)
            Me.ActivityGrid.Location = New System.Drawing.Point(0, 25)
            Me.ActivityGrid.Name = "LoadTasksDataGridView"
            Me.ActivityGrid.ReadOnly = True
            Me.ActivityGrid.RowHeadersVisible = False
            Me.ActivityGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
            DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
            Me.ActivityGrid.RowsDefaultCellStyle = DataGridViewCellStyle8
            Me.ActivityGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.ActivityGrid.SetImageIndicationEnabled(False)
            Me.ActivityGrid.Size = New System.Drawing.Size(838, 275)
            Me.ActivityGrid.StandardTab = True
            Me.ActivityGrid.TabIndex = 8
            '
            'TaskListBinder
            '
            Me.TaskListBinder.SetImage(Nothing)
            Me.TaskListBinder.HeaderText = ""
            Me.TaskListBinder.Name = "ColumnHeader2"
            Me.TaskListBinder.ReadOnly = True
            Me.TaskListBinder.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.TaskListBinder.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            '
            'StartTimeColumn
            '
            Me.StartTimeColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
            Me.StartTimeColumn.HeaderText = "Task"
            Me.StartTimeColumn.Name = "Task"
            Me.StartTimeColumn.ReadOnly = True
            Me.StartTimeColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            Me.StartTimeColumn.Width = 300
            '
            'EndTimeColumn
            '
            Me.EndTimeColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
            Me.EndTimeColumn.HeaderText = "Total Items"
            Me.EndTimeColumn.Name = "Total Items"
            Me.EndTimeColumn.ReadOnly = True
            Me.EndTimeColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            Me.EndTimeColumn.Width = 135
            '
            'ElapsedTimeColumn
            '
            Me.ElapsedTimeColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
            Me.ElapsedTimeColumn.HeaderText = "Date Time Status Updated"
            Me.ElapsedTimeColumn.Name = "Date Time Status Updated"
            Me.ElapsedTimeColumn.ReadOnly = True
            Me.ElapsedTimeColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            Me.ElapsedTimeColumn.Width = 135
            '
            'RemarksColumn
            '
            Me.RemarksColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
            Me.RemarksColumn.HeaderText = "Status Updated by User"
            Me.RemarksColumn.Name = "ColumnHeader4"
            Me.RemarksColumn.ReadOnly = True
            Me.RemarksColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            Me.RemarksColumn.Width = 210
            '
            'SourceUserColumn
            '
            Me.SourceUserColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
            Me.SourceUserColumn.HeaderText = "Cleanup Date Time"
            Me.SourceUserColumn.Name = "UrlColumnHeader"
            Me.SourceUserColumn.ReadOnly = True
            Me.SourceUserColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            Me.SourceUserColumn.Width = 129
            '
            'LockColumn
            '
            Me.LockColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
            DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            DataGridViewCellStyle9.NullValue = CType(resources.GetObject("DataGridViewCellStyle9.NullValue"), Object)
            DataGridViewCellStyle9.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
            Me.LockColumn.DefaultCellStyle = DataGridViewCellStyle9
            Me.LockColumn.HeaderText = "Source"
            Me.LockColumn.Name = "OpenTaskListImageColumn"
            Me.LockColumn.ReadOnly = True
            Me.LockColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.LockColumn.Width = 58
            '
            'LoadTasksStrip
            '
            Me.LoadTasksStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
            Me.LoadTasksStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadTasksGridLabel})
            Me.LoadTasksStrip.Location = New System.Drawing.Point(0, 0)
            Me.LoadTasksStrip.Name = "LoadTasksStrip"
            Me.LoadTasksStrip.Size = New System.Drawing.Size(838, 25)
            Me.LoadTasksStrip.TabIndex = 3
            Me.LoadTasksStrip.Text = "ToolStrip11"
            '
            'LoadTasksGridLabel
            '
            Me.LoadTasksGridLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.LoadTasksGridLabel.Name = "LoadTasksGridLabel"
            Me.LoadTasksGridLabel.Size = New System.Drawing.Size(104, 22)
            Me.LoadTasksGridLabel.Text = "Task Connection"
            '
            'TasksSplitContainer_Right
            '
            Me.TasksSplitContainer_Right.BackColor = System.Drawing.SystemColors.Control
            Me.TasksSplitContainer_Right.Dock = System.Windows.Forms.DockStyle.Fill
            Me.TasksSplitContainer_Right.Location = New System.Drawing.Point(0, 0)
            Me.TasksSplitContainer_Right.Name = "TasksSplitContainer_Right"
            Me.TasksSplitContainer_Right.Orientation = System.Windows.Forms.Orientation.Horizontal
            '
            'TasksSplitContainer_Right.Panel1
            '
            Me.TasksSplitContainer_Right.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
            Me.TasksSplitContainer_Right.Panel1Collapsed = True
            '
            'TasksSplitContainer_Right.Panel2
            '
            Me.TasksSplitContainer_Right.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
            Me.TasksSplitContainer_Right.Panel2.Controls.Add(Me.gridView)
            Me.TasksSplitContainer_Right.Panel2.Controls.Add(Me.ToolStrip_NL_DataGrid)
            Me.TasksSplitContainer_Right.Size = New System.Drawing.Size(838, 197)
            Me.TasksSplitContainer_Right.SplitterDistance = 146
            Me.TasksSplitContainer_Right.TabIndex = 0
            Me.TasksSplitContainer_Right.Visible = False
            '
            'gridView
            '
            Me.gridView.AllowUserToAddRows = False
            Me.gridView.AllowUserToDeleteRows = False
            DataGridViewCellStyle11.BackColor = System.Drawing.Color.WhiteSmoke
            Me.gridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle11
            Me.gridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
            Me.gridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
            Me.gridView.BackgroundColor = System.Drawing.SystemColors.Window
            Me.gridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
            Me.gridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NavigationLinksNameColumn, Me.NavigationLinksUrlColumn, Me.NavigationLinksDateColumn, Me.NavigationLinksUserColumn, Me.NavigationLinksSelectedColumn, Me.NavigationLinksTypeColumn})
            DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
            DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
            DataGridViewCellStyle12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
            DataGridViewCellStyle12.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
            DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.MenuBar
            DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.ControlText
            DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
            Me.gridView.DefaultCellStyle = DataGridViewCellStyle12
            Me.gridView.Dock = System.Windows.Forms.DockStyle.Fill
            Me.gridView.GridColor = System.Drawing.SystemColors.Control
            Me.gridView.Location = New System.Drawing.Point(0, 25)
            Me.gridView.MultiSelect = False
            Me.gridView.Name = "NavigationLinksDataGridView"
            Me.gridView.ReadOnly = True
            Me.gridView.RowHeadersVisible = False
            Me.gridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
            DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
            Me.gridView.RowsDefaultCellStyle = DataGridViewCellStyle14
            Me.gridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.gridView.Size = New System.Drawing.Size(838, 172)
            Me.gridView.StandardTab = True
            Me.gridView.TabIndex = 1
            '
            'NavigationLinksNameColumn
            '
            Me.NavigationLinksNameColumn.HeaderText = "Link Name"
            Me.NavigationLinksNameColumn.Name = "NavigationLinksNameColumn"
            Me.NavigationLinksNameColumn.ReadOnly = True
            '
            'NavigationLinksUrlColumn
            '
            Me.NavigationLinksUrlColumn.HeaderText = "Link URL"
            Me.NavigationLinksUrlColumn.Name = "NavigationLinksUrlColumn"
            Me.NavigationLinksUrlColumn.ReadOnly = True
            '
            'NavigationLinksDateColumn
            '
            Me.NavigationLinksDateColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
            Me.NavigationLinksDateColumn.HeaderText = "Cleanup Date Time"
            Me.NavigationLinksDateColumn.Name = "NavigationLinksDateColumn"
            Me.NavigationLinksDateColumn.ReadOnly = True
            '
            'NavigationLinksUserColumn
            '
            Me.NavigationLinksUserColumn.HeaderText = "Status Updated by User"
            Me.NavigationLinksUserColumn.Name = "NavigationLinksUserColumn"
            Me.NavigationLinksUserColumn.ReadOnly = True
            '
            'NavigationLinksSelectedColumn
            '
            Me.NavigationLinksSelectedColumn.HeaderText = "Selected"
            Me.NavigationLinksSelectedColumn.Name = "NavigationLinksSelectedColumn"
            Me.NavigationLinksSelectedColumn.ReadOnly = True
            Me.NavigationLinksSelectedColumn.Visible = False
            '
            'NavigationLinksTypeColumn
            '
            Me.NavigationLinksTypeColumn.HeaderText = "Type"
            Me.NavigationLinksTypeColumn.Name = "NavigationLinksTypeColumn"
            Me.NavigationLinksTypeColumn.ReadOnly = True
            Me.NavigationLinksTypeColumn.Visible = False
            '
            'ToolStrip_NL_DataGrid
            '
            Me.ToolStrip_NL_DataGrid.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
            Me.ToolStrip_NL_DataGrid.ImageScalingSize = New System.Drawing.Size(20, 18)
            Me.ToolStrip_NL_DataGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadNaviagationLinksGridLabel, Me.closeButton, Me.cancelButton, Me.helpButton, Me.resumeButton, Me.pauseButton})
            Me.ToolStrip_NL_DataGrid.Location = New System.Drawing.Point(0, 0)
            Me.ToolStrip_NL_DataGrid.Name = "ToolStrip_NL_DataGrid"
            Me.ToolStrip_NL_DataGrid.Size = New System.Drawing.Size(838, 25)
            Me.ToolStrip_NL_DataGrid.TabIndex = 0
            '
            'LoadNaviagationLinksGridLabel
            '
            Me.LoadNaviagationLinksGridLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.LoadNaviagationLinksGridLabel.Name = "LoadNaviagationLinksGridLabel"
            Me.LoadNaviagationLinksGridLabel.Size = New System.Drawing.Size(81, 22)
            Me.LoadNaviagationLinksGridLabel.Text = "Tools Menu"
            '
            'closeButton
            '
            Me.closeButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
            Me.closeButton.Image = My.Resources.Resources.Delete
            Me.closeButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.closeButton.Name = "ToolStripButton_DeleteNavigationLink"
            Me.closeButton.Size = New System.Drawing.Size(74, 22)
            Me.closeButton.Text = "Delete All"
            '
            'cancelButton
            '
            Me.cancelButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
            Me.cancelButton.Image = My.Resources.Resources.TaskHistory
            Me.cancelButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.cancelButton.Name = "ToolStripButton_CleanupNavigationLinks"
            Me.cancelButton.Size = New System.Drawing.Size(122, 22)
            Me.cancelButton.Text = "Cleanup All Tasks"
            '
            'helpButton
            '
            Me.helpButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
            Me.helpButton.Image = My.Resources.Resources.ReimportTask
            Me.helpButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.helpButton.Name = "ToolStripButton_TaskHistory"
            Me.helpButton.Size = New System.Drawing.Size(85, 22)
            Me.helpButton.Text = "Refresh List"
            Me.helpButton.Visible = False
            '
            'resumeButton
            '
            Me.resumeButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
            Me.resumeButton.Image = My.Resources.Resources.TaskHistory
            Me.resumeButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.resumeButton.Name = "ToolStripButton_ComponentSearch"
            Me.resumeButton.Size = New System.Drawing.Size(119, 22)
            Me.resumeButton.Text = "Component Search"
            '
            'pauseButton
            '
            Me.pauseButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
            Me.pauseButton.Image = CType(resources.GetObject("pauseButton.Image"), System.Drawing.Image)
            Me.pauseButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.pauseButton.Name = "pauseButton"
            Me.pauseButton.Size = New System.Drawing.Size(70, 22)
            Me.pauseButton.Text = "Pause"
            '
            'StatusImageList
            '
            Me.StatusImageList.ImageStream = CType(resources.GetObject("StatusImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.StatusImageList.TransparentColor = System.Drawing.Color.Transparent
            Me.StatusImageList.Images.SetKeyName(0, "Locked.png")
            Me.StatusImageList.Images.SetKeyName(1, "Unlocked.png")
            '
            'DetailsLinkColumn
            '
            Me.DetailsLinkColumn.HeaderText = ""
            Me.DetailsLinkColumn.Name = "BrowseDgvColumn"
            Me.DetailsLinkColumn.ReadOnly = True
            '
            'MainMenuPanel
            '
            Me.MainMenuPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.MainMenuPanel.Controls.Add(Me.ToolStripPanel)
            Me.MainMenuPanel.Controls.Add(Me.ReportsPanel)
            Me.MainMenuPanel.Controls.Add(Me.TaskMenuStrip)
            Me.MainMenuPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.MainMenuPanel.Location = New System.Drawing.Point(0, 0)
            Me.MainMenuPanel.Name = "MainMenuPanel"
            Me.MainMenuPanel.Size = New System.Drawing.Size(846, 78)
            Me.MainMenuPanel.TabIndex = 4
            '
            'ToolStripPanel
            '
            Me.ToolStripPanel.Controls.Add(Me.MainToolStrip)
            Me.ToolStripPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.ToolStripPanel.Location = New System.Drawing.Point(0, 24)
            Me.ToolStripPanel.Name = "ToolStripPanel"
            Me.ToolStripPanel.Size = New System.Drawing.Size(288, 52)
            Me.ToolStripPanel.TabIndex = 3
            '
            'ReportsPanel
            '
            Me.ReportsPanel.BackColor = System.Drawing.SystemColors.Control
            Me.ReportsPanel.Controls.Add(Me.CleanupButton)
            Me.ReportsPanel.Controls.Add(Me.ReportThemeGroupBox)
            Me.ReportsPanel.Controls.Add(Me.PeriodTitlelabel)
            Me.ReportsPanel.Controls.Add(Me.DateRangeTitlelabel)
            Me.ReportsPanel.Controls.Add(Me.PeriodValueLabel)
            Me.ReportsPanel.Controls.Add(Me.DateRangeValueLabel)
            Me.ReportsPanel.Controls.Add(Me.ModuleLinkLabelCollection)
            Me.ReportsPanel.Controls.Add(Me.NavStartLinkLabelCollection)
            Me.ReportsPanel.Dock = System.Windows.Forms.DockStyle.Right
            Me.ReportsPanel.Location = New System.Drawing.Point(288, 24)
            Me.ReportsPanel.Name = "ReportsPanel"
            Me.ReportsPanel.Size = New System.Drawing.Size(556, 52)
            Me.ReportsPanel.TabIndex = 2
            '
            'CleanupButton
            '
            Me.CleanupButton.ImageIndex = 0
            Me.CleanupButton.ImageList = Me.CalenderImageList
            Me.CleanupButton.Location = New System.Drawing.Point(444, 7)
            Me.CleanupButton.Name = "CleanupDateTimePicker"
            Me.CleanupButton.Size = New System.Drawing.Size(107, 36)
            Me.CleanupButton.TabIndex = 7
            Me.CleanupButton.Text = "&Cleanup On:"
            Me.CleanupButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
            Me.CleanupButton.UseVisualStyleBackColor = True
            '
            'CalenderImageList
            '
            Me.CalenderImageList.ImageStream = CType(resources.GetObject("CalenderImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.CalenderImageList.TransparentColor = System.Drawing.Color.Transparent
            Me.CalenderImageList.Images.SetKeyName(0, "CalenderWithDateNumbers.png")
            '
            'ReportThemeGroupBox
            '
            Me.ReportThemeGroupBox.Location = New System.Drawing.Point(0, -2)
            Me.ReportThemeGroupBox.Name = "ReportThemeGroupBox"
            Me.ReportThemeGroupBox.Size = New System.Drawing.Size(2, 55)
            Me.ReportThemeGroupBox.TabIndex = 2
            Me.ReportThemeGroupBox.TabStop = False
            '
            'PeriodTitlelabel
            '
            Me.PeriodTitlelabel.AutoSize = True
            Me.PeriodTitlelabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.PeriodTitlelabel.Location = New System.Drawing.Point(6, 29)
            Me.PeriodTitlelabel.Name = "PeriodTitlelabel"
            Me.PeriodTitlelabel.Size = New System.Drawing.Size(84, 13)
            Me.PeriodTitlelabel.TabIndex = 6
            Me.PeriodTitlelabel.Text = "Current Period:"
            '
            'DateRangeTitlelabel
            '
            Me.DateRangeTitlelabel.AutoSize = True
            Me.DateRangeTitlelabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.DateRangeTitlelabel.Location = New System.Drawing.Point(6, 5)
            Me.DateRangeTitlelabel.Name = "DateRangeTitlelabel"
            Me.DateRangeTitlelabel.Size = New System.Drawing.Size(107, 13)
            Me.DateRangeTitlelabel.TabIndex = 5
            Me.DateRangeTitlelabel.Text = "Select Date Range:"
            '
            'PeriodValueLabel
            '
            Me.PeriodValueLabel.AutoSize = True
            Me.PeriodValueLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.PeriodValueLabel.Location = New System.Drawing.Point(279, 30)
            Me.PeriodValueLabel.Name = "PeriodValueLabel"
            Me.PeriodValueLabel.Size = New System.Drawing.Size(0, 13)
            Me.PeriodValueLabel.TabIndex = 3
            '
            'DateRangeValueLabel
            '
            Me.DateRangeValueLabel.AutoSize = True
            Me.DateRangeValueLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.DateRangeValueLabel.Location = New System.Drawing.Point(279, 7)
            Me.DateRangeValueLabel.Name = "DateRangeValueLabel"
            Me.DateRangeValueLabel.Size = New System.Drawing.Size(0, 13)
            Me.DateRangeValueLabel.TabIndex = 2
            '
            'ModuleLinkLabelCollection
            '
            Me.ModuleLinkLabelCollection.SetAutoAdjustVisibility(False)
            Me.ModuleLinkLabelCollection.Location = New System.Drawing.Point(121, 26)
            Me.ModuleLinkLabelCollection.SetMaximumWidth(100.0R)
            Me.ModuleLinkLabelCollection.SetLinkFont(Nothing)
            Me.ModuleLinkLabelCollection.SetPrimaryLinksSpacing(0.0R)
            Me.ModuleLinkLabelCollection.Name = "ModuleLinkLabelCollection"
            Me.ModuleLinkLabelCollection.SetNormalLinkColor(System.Drawing.Color.RoyalBlue)
            Me.ModuleLinkLabelCollection.Size = New System.Drawing.Size(150, 20)
            Me.ModuleLinkLabelCollection.TabIndex = 1
            Me.ModuleLinkLabelCollection.SetLinksSpacing(0.0R)
            '
            'NavStartLinkLabelCollection
            '
            Me.NavStartLinkLabelCollection.SetAutoAdjustVisibility(False)
            Me.NavStartLinkLabelCollection.Location = New System.Drawing.Point(122, 3)
            Me.NavStartLinkLabelCollection.SetMaximumWidth(100.0R)
            Me.NavStartLinkLabelCollection.SetLinkFont(Nothing)
            Me.NavStartLinkLabelCollection.SetPrimaryLinksSpacing(0.0R)
            Me.NavStartLinkLabelCollection.Name = "NavStartLinkLabelCollection"
            Me.NavStartLinkLabelCollection.SetNormalLinkColor(System.Drawing.Color.DodgerBlue)
            Me.NavStartLinkLabelCollection.Size = New System.Drawing.Size(150, 20)
            Me.NavStartLinkLabelCollection.TabIndex = 0
            Me.NavStartLinkLabelCollection.SetLinksSpacing(0.0R)
            '
            'StandardContentPanel
            '
            Me.StandardContentPanel.Controls.Add(Me.InitPanel)
            Me.StandardContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.StandardContentPanel.Location = New System.Drawing.Point(0, 78)
            Me.StandardContentPanel.Name = "StandardContentPanel"
            Me.StandardContentPanel.Size = New System.Drawing.Size(846, 509)
            Me.StandardContentPanel.TabIndex = 5
            '
            'ColumnHeader4
            '
            Me.ColumnHeader4.HeaderText = "Link Name"
            Me.ColumnHeader4.Name = "ColumnHeader4"
            Me.ColumnHeader4.Width = 168
            '
            'ColumnHeader3
            '
            Me.ColumnHeader3.HeaderText = "Link URL"
            Me.ColumnHeader3.Name = "ColumnHeader3"
            Me.ColumnHeader3.Width = 168
            '
            'UrlColumnHeader
            '
            Me.UrlColumnHeader.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
            Me.UrlColumnHeader.HeaderText = "Cleanup Date Time"
            Me.UrlColumnHeader.Name = "UrlColumnHeader"
            '
            'NavigationTreeStatusImageListView
            '
            Me.NavigationTreeStatusImageListView.HeaderText = "Status Updated by User"
            Me.NavigationTreeStatusImageListView.Name = "ColumnHeader1"
            Me.NavigationTreeStatusImageListView.Width = 168
            '
            'LinkTypeColumnHeader
            '
            Me.LinkTypeColumnHeader.HeaderText = "Type"
            Me.LinkTypeColumnHeader.Name = "LinkTypeColumnHeader"
            Me.LinkTypeColumnHeader.Visible = False
            '
            'NavigationTreeTitleColumnHeader
            '
            Me.NavigationTreeTitleColumnHeader.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCellsExceptHeader
            DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            Me.NavigationTreeTitleColumnHeader.DefaultCellStyle = DataGridViewCellStyle2
            Me.NavigationTreeTitleColumnHeader.SetImage(Nothing)
            Me.NavigationTreeTitleColumnHeader.HeaderText = ""
            Me.NavigationTreeTitleColumnHeader.Name = "NavigationTreeStatusImage"
            Me.NavigationTreeTitleColumnHeader.ReadOnly = True
            Me.NavigationTreeTitleColumnHeader.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.NavigationTreeTitleColumnHeader.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            '
            'TaskIconColumnHeader
            '
            Me.TaskIconColumnHeader.HeaderText = ""
            Me.TaskIconColumnHeader.Name = "TaskIconColumnHeader"
            Me.TaskIconColumnHeader.ReadOnly = True
            Me.TaskIconColumnHeader.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            '
            'TaskColumnHeader
            '
            Me.TaskColumnHeader.HeaderText = "Task"
            Me.TaskColumnHeader.Name = "TaskColumnHeader"
            Me.TaskColumnHeader.ReadOnly = True
            Me.TaskColumnHeader.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            '
            'StartTimeColumnHeader
            '
            Me.StartTimeColumnHeader.HeaderText = "Start Time"
            Me.StartTimeColumnHeader.Name = "StartTimeColumnHeader"
            Me.StartTimeColumnHeader.ReadOnly = True
            Me.StartTimeColumnHeader.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            '
            'EndTimeColumnHeader
            '
            Me.EndTimeColumnHeader.HeaderText = "End Time"
            Me.EndTimeColumnHeader.Name = "EndTimeColumnHeader"
            Me.EndTimeColumnHeader.ReadOnly = True
            Me.EndTimeColumnHeader.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            '
            'ElapsedTimeColumnHeader
            '
            Me.ElapsedTimeColumnHeader.HeaderText = "Elapsed Time"
            Me.ElapsedTimeColumnHeader.Name = "ElapsedTimeColumnHeader"
            Me.ElapsedTimeColumnHeader.ReadOnly = True
            Me.ElapsedTimeColumnHeader.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            '
            'TaskNameColumn
            '
            Me.TaskNameColumn.HeaderText = "Status Updated by User"
            Me.TaskNameColumn.Name = "TaskNameColumn"
            Me.TaskNameColumn.ReadOnly = True
            Me.TaskNameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            '
            'TaskTypeColumn
            '
            Me.TaskTypeColumn.HeaderText = "Cleanup Date Time"
            Me.TaskTypeColumn.Name = "TaskTypeColumn"
            Me.TaskTypeColumn.ReadOnly = True
            Me.TaskTypeColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            '
            'MainForm
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.BackColor = System.Drawing.SystemColors.Control
            Me.ClientSize = New System.Drawing.Size(846, 609)
            Me.Controls.Add(Me.StandardContentPanel)
            Me.Controls.Add(Me.MainMenuPanel)
            Me.Controls.Add(Me.StatusStrip1)
            Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.KeyPreview = True
            Me.MainMenuStrip = Me.TaskMenuStrip
            Me.MinimumSize = New System.Drawing.Size(640, 480)
            Me.Name = "TaskView"
            Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
            Me.Text = "Pelvera Task Manager"
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
            Me.TaskMenuStrip.ResumeLayout(False)
            Me.TaskMenuStrip.PerformLayout()
            Me.MainToolStrip.ResumeLayout(False)
            Me.MainToolStrip.PerformLayout()
            Me.StatusStrip1.ResumeLayout(False)
            Me.StatusStrip1.PerformLayout()
            Me.InitPanel.ResumeLayout(False)
            Me.LoadSplitContainer.Panel1.ResumeLayout(False)
            Me.LoadSplitContainer.Panel2.ResumeLayout(False)
            DirectCast(Me.LoadSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
            Me.LoadSplitContainer.ResumeLayout(False)
            Me.TasksSplitContainer.Panel1.ResumeLayout(False)
            Me.TasksSplitContainer.Panel1.PerformLayout()
            DirectCast(Me.TasksSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
            Me.TasksSplitContainer.ResumeLayout(False)
            DirectCast(Me.ActivityGrid, System.ComponentModel.ISupportInitialize).EndInit()
            Me.LoadTasksStrip.ResumeLayout(False)
            Me.LoadTasksStrip.PerformLayout()
            Me.TasksSplitContainer_Right.Panel2.ResumeLayout(False)
            Me.TasksSplitContainer_Right.Panel2.PerformLayout()
            DirectCast(Me.TasksSplitContainer_Right, System.ComponentModel.ISupportInitialize).EndInit()
            Me.TasksSplitContainer_Right.ResumeLayout(False)
            DirectCast(Me.gridView, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ToolStrip_NL_DataGrid.ResumeLayout(False)
            Me.ToolStrip_NL_DataGrid.PerformLayout()
            Me.MainMenuPanel.ResumeLayout(False)
            Me.MainMenuPanel.PerformLayout()
            Me.ToolStripPanel.ResumeLayout(False)
            Me.ToolStripPanel.PerformLayout()
            Me.ReportsPanel.ResumeLayout(False)
            Me.ReportsPanel.PerformLayout()
            Me.StandardContentPanel.ResumeLayout(False)
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

        Private components As System.ComponentModel.IContainer
        Friend WithEvents MainToolStripButton_New As System.Windows.Forms.ToolStripButton
        Friend WithEvents TaskMenuStrip As System.Windows.Forms.MenuStrip
        Friend WithEvents TasksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents NewToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents startButton As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents stopButton As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents addButton As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents scheduleMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents editButton As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents ExitToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents RefreshToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents refreshButton As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents deleteButton As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents TasksListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents InitializeNewTaskListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents OpenTaskListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents CloseTaskListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents NewTaskToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents EditTaskToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents RunMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ScheduleTaskToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents DeleteTaskToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents runButton As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ToolStripMenuItem_TL3 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents moveUpButton As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents moveDownButton As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents NavigationLinksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents InitializeNewNavigationListMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ToolStripSeparator_ToolsMenu As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents titleLabel As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
        Friend WithEvents MainToolStripButton_CopyTask As System.Windows.Forms.ToolStripButton
        Friend WithEvents exportButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents importButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents copyButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents pasteButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents previewButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents logButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents StatusToolStripButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
        Friend WithEvents statusLabel As System.Windows.Forms.ToolStripStatusLabel
        Friend WithEvents InitPanel As System.Windows.Forms.Panel
        Friend WithEvents LoadSplitContainer As System.Windows.Forms.SplitContainer
        Friend WithEvents TasksSplitContainer As System.Windows.Forms.SplitContainer
        Friend WithEvents ColorComboBox As System.Windows.Forms.ComboBox
        Friend WithEvents TaskListBinder As IColumnBinder
        Friend WithEvents StartTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents EndTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents ElapsedTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents RemarksColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents SourceUserColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents LockColumn As System.Windows.Forms.DataGridViewImageColumn
        Friend WithEvents LoadTasksStrip As System.Windows.Forms.ToolStrip
        Friend WithEvents LoadTasksGridLabel As System.Windows.Forms.ToolStripLabel
        Friend WithEvents TasksSplitContainer_Right As System.Windows.Forms.SplitContainer
        Friend WithEvents gridView As System.Windows.Forms.DataGridView
        Friend WithEvents NavigationLinksNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents NavigationLinksUrlColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents NavigationLinksDateColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents NavigationLinksUserColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents NavigationLinksSelectedColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
        Friend WithEvents NavigationLinksTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents ToolStrip_NL_DataGrid As System.Windows.Forms.ToolStrip
        Friend WithEvents LoadNaviagationLinksGridLabel As System.Windows.Forms.ToolStripLabel
        Friend WithEvents closeButton As System.Windows.Forms.ToolStripButton
        Friend Shadows WithEvents cancelButton As System.Windows.Forms.ToolStripButton
        Friend Shadows WithEvents helpButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents resumeButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents pauseButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents StatusImageList As System.Windows.Forms.ImageList
        Friend WithEvents DetailsLinkColumn As System.Windows.Forms.DataGridViewLinkColumn
        Friend WithEvents MainMenuPanel As System.Windows.Forms.Panel
        Friend WithEvents ToolStripPanel As System.Windows.Forms.Panel
        Friend WithEvents ReportsPanel As System.Windows.Forms.Panel
        Friend WithEvents CleanupButton As System.Windows.Forms.Button
        Friend WithEvents CalenderImageList As System.Windows.Forms.ImageList
        Friend WithEvents ReportThemeGroupBox As System.Windows.Forms.GroupBox
        Friend WithEvents PeriodTitlelabel As System.Windows.Forms.Label
        Friend WithEvents DateRangeTitlelabel As System.Windows.Forms.Label
        Friend WithEvents PeriodValueLabel As System.Windows.Forms.Label
        Friend WithEvents DateRangeValueLabel As System.Windows.Forms.Label
        Friend WithEvents ModuleLinkLabelCollection As ProgressGauge
        Friend WithEvents NavStartLinkLabelCollection As ProgressGauge
        Friend WithEvents StandardContentPanel As System.Windows.Forms.Panel
        Friend WithEvents ColumnHeader4 As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents ColumnHeader3 As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents UrlColumnHeader As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents NavigationTreeStatusImageListView As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents LinkTypeColumnHeader As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents NavigationTreeTitleColumnHeader As IColumnBinder
        Friend WithEvents TaskIconColumnHeader As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents TaskColumnHeader As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents StartTimeColumnHeader As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents EndTimeColumnHeader As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents ElapsedTimeColumnHeader As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents TaskNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents TaskTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn

    End Class

End Namespace
