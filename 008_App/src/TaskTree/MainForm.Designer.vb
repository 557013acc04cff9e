Namespace TaskTree
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents StandardMenuBar As System.Windows.Forms.MenuStrip
    Friend WithEvents TaskMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewTaskMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditTaskMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopyTaskMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteTaskMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RecreateScheduleMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RunNowMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TaskStatusMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProfileManagerMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutomizeFormatsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ADProfileManagerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileShareManagerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddFavoritesMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditCategoriesMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WebSingleSignonDashboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProxySettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CleanupHistoryMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ViewActivityLogMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveActivityLogMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContentsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StandardToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents NewTaskButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents EditTaskButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CopyTaskButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DeleteTaskButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RunNowButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents TaskStatusButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CleanupHistoryButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents WebSsoDashBoardButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents StandardStatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents StandardStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents ContainerPane As System.Windows.Forms.SplitContainer
    Friend WithEvents MasterTaskPane As System.Windows.Forms.SplitContainer
    Friend WithEvents cbTaskListCategory As System.Windows.Forms.ComboBox
    Friend WithEvents TaskNameColumn As ImageTextColumn
    Friend WithEvents Description As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Created As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Modified As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ItemsProcessed As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataTransferred As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Link As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents TaskListBanner As System.Windows.Forms.ToolStrip
    Friend WithEvents TaskListLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DetailsTaskPane As System.Windows.Forms.SplitContainer
    Friend WithEvents TaskHistoryGridView As System.Windows.Forms.DataGridView
    Friend WithEvents StartTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EndTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ElapsedTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RemarksColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UnlockColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents SourceUserColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TaskHistoryBanner As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents RemoveTaskHistoryButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ViewActivityLogButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ReimportTaskHistoryButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents OpenLogFolderButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RefreshTaskHistoryButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents TaskListViewImageList As System.Windows.Forms.ImageList
    Friend WithEvents ViewSettingsGridColumn As System.Windows.Forms.DataGridViewLinkColumn
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents MoreInfoButton As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PeriodUsageLabel As System.Windows.Forms.Label
    Friend WithEvents DataUsageLabel As System.Windows.Forms.Label
    Friend WithEvents PeriodIndicator As UsageIndicator
    Friend WithEvents DataTransferredIndicator As UsageIndicator
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TaskImageColumn As ImageTextColumn
    Friend WithEvents TaskNameGridColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DescriptionGridColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceGridColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CreatedGridColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ModifiedGridColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ItemsProcessedGridColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataTransferredGridColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container

        Dim Separator1 As System.Windows.Forms.ToolStripSeparator
        Dim Separator2 As System.Windows.Forms.ToolStripSeparator
        Dim Separator3 As System.Windows.Forms.ToolStripSeparator
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.StandardMenuBar = New System.Windows.Forms.MenuStrip()
        Me.TaskMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewTaskMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditTaskMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyTaskMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteTaskMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.RecreateScheduleMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.RunNowMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TaskStatusMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProfileManagerMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CutomizeFormatsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ADProfileManagerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileShareManagerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddFavoritesMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditCategoriesMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WebSingleSignonDashboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProxySettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CleanupHistoryMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ViewActivityLogMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveActivityLogMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StandardToolBar = New System.Windows.Forms.ToolStrip()
        Me.NewTaskButton = New System.Windows.Forms.ToolStripButton()
        Me.EditTaskButton = New System.Windows.Forms.ToolStripButton()
        Me.CopyTaskButton = New System.Windows.Forms.ToolStripButton()
        Me.DeleteTaskButton = New System.Windows.Forms.ToolStripButton()
        Me.RunNowButton = New System.Windows.Forms.ToolStripButton()
        Me.TaskStatusButton = New System.Windows.Forms.ToolStripButton()
        Me.CleanupHistoryButton = New System.Windows.Forms.ToolStripButton()
        Me.WebSsoDashBoardButton = New System.Windows.Forms.ToolStripButton()
        Me.StandardStatusBar = New System.Windows.Forms.StatusStrip()
        Me.StandardStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ContainerPanel = New System.Windows.Forms.Panel()
        Me.ContainerPane = New System.Windows.Forms.SplitContainer()
        Me.MasterTaskPane = New System.Windows.Forms.SplitContainer()
        Me.cbTaskListCategory = New System.Windows.Forms.ComboBox()
        Me.TaskTreeGridView = New TaskTreeControl()
        Me.TaskNameColumn = New ImageTextColumn()
        Me.Description = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Created = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Modified = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItemsProcessed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataTransferred = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Link = New System.Windows.Forms.DataGridViewImageColumn()
        Me.TaskListBanner = New System.Windows.Forms.ToolStrip()
        Me.TaskListLabel = New System.Windows.Forms.ToolStripLabel()
        Me.DetailsTaskPane = New System.Windows.Forms.SplitContainer()
        Me.TaskHistoryGridView = New System.Windows.Forms.DataGridView()
        Me.StartTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EndTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ElapsedTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RemarksColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UnlockColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SourceUserColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TaskHistoryBanner = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.RemoveTaskHistoryButton = New System.Windows.Forms.ToolStripButton()
        Me.ViewActivityLogButton = New System.Windows.Forms.ToolStripButton()
        Me.ReimportTaskHistoryButton = New System.Windows.Forms.ToolStripButton()
        Me.OpenLogFolderButton = New System.Windows.Forms.ToolStripButton()
        Me.RefreshTaskHistoryButton = New System.Windows.Forms.ToolStripButton()
        Me.TaskListViewImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ViewSettingsGridColumn = New System.Windows.Forms.DataGridViewLinkColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.MoreInfoButton = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PeriodUsageLabel = New System.Windows.Forms.Label()
        Me.DataUsageLabel = New System.Windows.Forms.Label()
        Me.PeriodIndicator = New UsageIndicator()
        Me.DataTransferredIndicator = New UsageIndicator()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TaskImageColumn = New ImageTextColumn()
        Me.TaskNameGridColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DescriptionGridColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceGridColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreatedGridColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ModifiedGridColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItemsProcessedGridColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataTransferredGridColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Separator1 = New System.Windows.Forms.ToolStripSeparator()
        Separator2 = New System.Windows.Forms.ToolStripSeparator()
        Separator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.StandardMenuBar.SuspendLayout()
        Me.StandardToolBar.SuspendLayout()
        Me.StandardStatusBar.SuspendLayout()
        Me.ContainerPanel.SuspendLayout()
        CType(Me.ContainerPane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContainerPane.Panel1.SuspendLayout()
        Me.ContainerPane.Panel2.SuspendLayout()
        Me.ContainerPane.SuspendLayout()
        CType(Me.MasterTaskPane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MasterTaskPane.Panel1.SuspendLayout()
        Me.MasterTaskPane.SuspendLayout()
        CType(Me.TaskTreeGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TaskListBanner.SuspendLayout()
        CType(Me.DetailsTaskPane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DetailsTaskPane.Panel2.SuspendLayout()
        Me.DetailsTaskPane.SuspendLayout()
        CType(Me.TaskHistoryGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TaskHistoryBanner.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Separator1
        '
        Separator1.Name = "ToolStripSeparator1"
        Separator1.Size = New System.Drawing.Size(6, 52)
        '
        'Separator2
        '
        Separator2.Name = "ToolStripSeparator2"
        Separator2.Size = New System.Drawing.Size(6, 52)
        '
        'Separator3
        '
        Separator3.Name = "ToolStripSeparator3"
        Separator3.Size = New System.Drawing.Size(6, 52)
        '
        'StandardMenuBar
        '
        Me.StandardMenuBar.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StandardMenuBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TaskMenuItem, Me.ViewMenuItem, Me.ToolsMenuItem, Me.HelpMenuItem})
        Me.StandardMenuBar.Location = New System.Drawing.Point(0, 0)
        Me.StandardMenuBar.Name = "StandardMenuBar"
        Me.StandardMenuBar.Size = New System.Drawing.Size(1024, 24)
        Me.StandardMenuBar.TabIndex = 0
        Me.StandardMenuBar.Text = "MenuStrip1"
        '
        'TaskMenuItem
        '
        Me.TaskMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewTaskMenuItem, Me.EditTaskMenuItem, Me.ToolStripMenuItem1, Me.CopyTaskMenuItem, Me.DeleteTaskMenuItem, Me.ToolStripMenuItem2, Me.RecreateScheduleMenuItem, Me.ToolStripSeparator4, Me.RunNowMenuItem, Me.ToolStripMenuItem3, Me.ExitMenuItem})
        Me.TaskMenuItem.Name = "TaskMenuItem"
        Me.TaskMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.TaskMenuItem.Size = New System.Drawing.Size(43, 20)
        Me.TaskMenuItem.Text = "&Task"
        '
        'NewTaskMenuItem
        '
        Me.NewTaskMenuItem.Image = My.Resources.Resources.NewTask
        Me.NewTaskMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewTaskMenuItem.Name = "NewTaskMenuItem"
        Me.NewTaskMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NewTaskMenuItem.Size = New System.Drawing.Size(200, 26)
        Me.NewTaskMenuItem.Text = "&New"
        '
        'EditTaskMenuItem
        '
        Me.EditTaskMenuItem.Image = My.Resources.Resources.EditTask
        Me.EditTaskMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.EditTaskMenuItem.Name = "EditTaskMenuItem"
        Me.EditTaskMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.EditTaskMenuItem.Size = New System.Drawing.Size(200, 26)
        Me.EditTaskMenuItem.Text = "Ed&it"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(197, 6)
        '
        'CopyTaskMenuItem
        '
        Me.CopyTaskMenuItem.Image = My.Resources.Resources.CopyTask
        Me.CopyTaskMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CopyTaskMenuItem.Name = "CopyTaskMenuItem"
        Me.CopyTaskMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyTaskMenuItem.Size = New System.Drawing.Size(200, 26)
        Me.CopyTaskMenuItem.Text = "Cop&y"
        '
        'DeleteTaskMenuItem
        '
        Me.DeleteTaskMenuItem.Image = My.Resources.Resources.DeleteTask
        Me.DeleteTaskMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DeleteTaskMenuItem.Name = "DeleteTaskMenuItem"
        Me.DeleteTaskMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Delete), System.Windows.Forms.Keys)
        Me.DeleteTaskMenuItem.Size = New System.Drawing.Size(200, 26)
        Me.DeleteTaskMenuItem.Text = "&Delete"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(197, 6)
        '
        'RecreateScheduleMenuItem
        '
        Me.RecreateScheduleMenuItem.Image = My.Resources.Resources.ScheduleTask
        Me.RecreateScheduleMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RecreateScheduleMenuItem.Name = "RecreateScheduleMenuItem"
        Me.RecreateScheduleMenuItem.Size = New System.Drawing.Size(200, 26)
        Me.RecreateScheduleMenuItem.Text = "Re&create"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(197, 6)
        '
        'RunNowMenuItem
        '
        Me.RunNowMenuItem.Image = My.Resources.Resources.RunTask
        Me.RunNowMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RunNowMenuItem.Name = "RunNowMenuItem"
        Me.RunNowMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.RunNowMenuItem.Size = New System.Drawing.Size(200, 26)
        Me.RunNowMenuItem.Text = "R&un"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(197, 6)
        '
        'ExitMenuItem
        '
        Me.ExitMenuItem.Name = "ExitMenuItem"
        Me.ExitMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.ExitMenuItem.Size = New System.Drawing.Size(200, 26)
        Me.ExitMenuItem.Text = "&Quit"
        '
        'ViewMenuItem
        '
        Me.ViewMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RefreshMenuItem, Me.ToolStripMenuItem4, Me.TaskStatusMenuItem})
        Me.ViewMenuItem.Name = "ViewMenuItem"
        Me.ViewMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ViewMenuItem.Text = "&View"
        '
        'RefreshMenuItem
        '
        Me.RefreshMenuItem.Image = My.Resources.Resources.Refresh
        Me.RefreshMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RefreshMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshMenuItem.Name = "RefreshMenuItem"
        Me.RefreshMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.RefreshMenuItem.Size = New System.Drawing.Size(146, 26)
        Me.RefreshMenuItem.Text = "&Refresh"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(143, 6)
        '
        'TaskStatusMenuItem
        '
        Me.TaskStatusMenuItem.Image = My.Resources.Resources.TaskHistory
        Me.TaskStatusMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TaskStatusMenuItem.Name = "TaskStatusMenuItem"
        Me.TaskStatusMenuItem.Size = New System.Drawing.Size(146, 26)
        Me.TaskStatusMenuItem.Text = "&Status"
        '
        'ToolsMenuItem
        '
        Me.ToolsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProfileManagerMenuItem, Me.CutomizeFormatsToolStripMenuItem, Me.ADProfileManagerToolStripMenuItem, Me.FileShareManagerToolStripMenuItem, Me.AddFavoritesMenuItem, Me.EditCategoriesMenuItem, Me.WebSingleSignonDashboardToolStripMenuItem, Me.ProxySettingsToolStripMenuItem, Me.CleanupHistoryMenuItem, Me.ToolStripMenuItem6, Me.ViewActivityLogMenuItem, Me.RemoveActivityLogMenuItem})
        Me.ToolsMenuItem.Name = "ToolsMenuItem"
        Me.ToolsMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ToolsMenuItem.Text = "&Tools"
        '
        'ProfileManagerMenuItem
        '
        Me.ProfileManagerMenuItem.Name = "ProfileManagerMenuItem"
        Me.ProfileManagerMenuItem.Size = New System.Drawing.Size(258, 26)
        Me.ProfileManagerMenuItem.Text = "WS_Profile_Manager"
        '
        'CutomizeFormatsToolStripMenuItem
        '
        Me.CutomizeFormatsToolStripMenuItem.Name = "CutomizeFormatsToolStripMenuItem"
        Me.CutomizeFormatsToolStripMenuItem.Size = New System.Drawing.Size(258, 26)
        Me.CutomizeFormatsToolStripMenuItem.Text = "Cutomize &Formats"
        '
        'ADProfileManagerToolStripMenuItem
        '
        Me.ADProfileManagerToolStripMenuItem.Name = "ADProfileManagerToolStripMenuItem"
        Me.ADProfileManagerToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.ADProfileManagerToolStripMenuItem.Size = New System.Drawing.Size(258, 26)
        Me.ADProfileManagerToolStripMenuItem.Text = "AD Profile Manager"
        '
        'FileShareManagerToolStripMenuItem
        '
        Me.FileShareManagerToolStripMenuItem.Name = "FileShareManagerToolStripMenuItem"
        Me.FileShareManagerToolStripMenuItem.Size = New System.Drawing.Size(258, 26)
        Me.FileShareManagerToolStripMenuItem.Text = "File Share Manager"
        '
        'AddFavoritesMenuItem
        '
        Me.AddFavoritesMenuItem.Name = "AddFavoritesMenuItem"
        Me.AddFavoritesMenuItem.Size = New System.Drawing.Size(258, 26)
        Me.AddFavoritesMenuItem.Text = "Add Favorites"
        '
        'EditCategoriesMenuItem
        '
        Me.EditCategoriesMenuItem.Name = "EditCategoriesMenuItem"
        Me.EditCategoriesMenuItem.Size = New System.Drawing.Size(258, 26)
        Me.EditCategoriesMenuItem.Text = "Edit Categories"
        '
        'WebSingleSignonDashboardToolStripMenuItem
        '
        Me.WebSingleSignonDashboardToolStripMenuItem.Name = "WebSingleSignonDashboardToolStripMenuItem"
        Me.WebSingleSignonDashboardToolStripMenuItem.Size = New System.Drawing.Size(258, 26)
        Me.WebSingleSignonDashboardToolStripMenuItem.Text = "WS_SignOn_DashBoard"
        '
        'ProxySettingsToolStripMenuItem
        '
        Me.ProxySettingsToolStripMenuItem.Name = "ProxySettingsToolStripMenuItem"
        Me.ProxySettingsToolStripMenuItem.Size = New System.Drawing.Size(258, 26)
        Me.ProxySettingsToolStripMenuItem.Text = "Proxy Settings"
        '
        'CleanupHistoryMenuItem
        '
        Me.CleanupHistoryMenuItem.Image = My.Resources.Resources.CleanupTaskHistory
        Me.CleanupHistoryMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CleanupHistoryMenuItem.Name = "CleanupHistoryMenuItem"
        Me.CleanupHistoryMenuItem.Size = New System.Drawing.Size(258, 26)
        Me.CleanupHistoryMenuItem.Text = "&Cleanup History"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(255, 6)
        '
        'ViewActivityLogMenuItem
        '
        Me.ViewActivityLogMenuItem.Image = My.Resources.Resources.TaskHistory
        Me.ViewActivityLogMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ViewActivityLogMenuItem.Name = "ViewActivityLogMenuItem"
        Me.ViewActivityLogMenuItem.Size = New System.Drawing.Size(258, 26)
        Me.ViewActivityLogMenuItem.Text = "View Activity Log"
        '
        'RemoveActivityLogMenuItem
        '
        Me.RemoveActivityLogMenuItem.Image = My.Resources.Resources.Delete
        Me.RemoveActivityLogMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RemoveActivityLogMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveActivityLogMenuItem.Name = "RemoveActivityLogMenuItem"
        Me.RemoveActivityLogMenuItem.Size = New System.Drawing.Size(258, 26)
        Me.RemoveActivityLogMenuItem.Text = "Remove Activity Log"
        '
        'HelpMenuItem
        '
        Me.HelpMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsMenuItem, Me.ToolStripMenuItem7, Me.AboutMenuItem})
        Me.HelpMenuItem.Name = "HelpMenuItem"
        Me.HelpMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpMenuItem.Text = "He&lp"
        '
        'ContentsMenuItem
        '
        Me.ContentsMenuItem.Name = "ContentsMenuItem"
        Me.ContentsMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.ContentsMenuItem.Text = "Contents"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(128, 6)
        '
        'AboutMenuItem
        '
        Me.AboutMenuItem.Name = "AboutMenuItem"
        Me.AboutMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.AboutMenuItem.Text = "&About"
        '
        'StandardToolBar
        '
        Me.StandardToolBar.BackColor = System.Drawing.SystemColors.Control
        Me.StandardToolBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StandardToolBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.StandardToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.StandardToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewTaskButton, Me.EditTaskButton, Separator1, Me.CopyTaskButton, Me.DeleteTaskButton, Separator2, Me.RunNowButton, Separator3, Me.TaskStatusButton, Me.CleanupHistoryButton, Me.WebSsoDashBoardButton})
        Me.StandardToolBar.Location = New System.Drawing.Point(0, 0)
        Me.StandardToolBar.Name = "StandardToolBar"
        Me.StandardToolBar.Size = New System.Drawing.Size(468, 52)
        Me.StandardToolBar.TabIndex = 1
        Me.StandardToolBar.Text = "ToolStrip1"
        '
        'NewTaskButton
        '
        Me.NewTaskButton.Image = My.Resources.Resources.NewTask
        Me.NewTaskButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewTaskButton.Name = "NewTaskButton"
        Me.NewTaskButton.Size = New System.Drawing.Size(62, 49)
        Me.NewTaskButton.Text = "New"
        Me.NewTaskButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'EditTaskButton
        '
        Me.EditTaskButton.Enabled = False
        Me.EditTaskButton.Image = My.Resources.Resources.EditTask
        Me.EditTaskButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.EditTaskButton.Name = "EditTaskButton"
        Me.EditTaskButton.Size = New System.Drawing.Size(58, 49)
        Me.EditTaskButton.Text = "Edit"
        Me.EditTaskButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'CopyTaskButton
        '
        Me.CopyTaskButton.Enabled = False
        Me.CopyTaskButton.Image = My.Resources.Resources.CopyTask
        Me.CopyTaskButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CopyTaskButton.Name = "CopyTaskButton"
        Me.CopyTaskButton.Size = New System.Drawing.Size(66, 49)
        Me.CopyTaskButton.Text = "Copy"
        Me.CopyTaskButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'DeleteTaskButton
        '
        Me.DeleteTaskButton.Enabled = False
        Me.DeleteTaskButton.Image = My.Resources.Resources.DeleteTask
        Me.DeleteTaskButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DeleteTaskButton.Name = "DeleteTaskButton"
        Me.DeleteTaskButton.Size = New System.Drawing.Size(71, 49)
        Me.DeleteTaskButton.Text = "Delete"
        Me.DeleteTaskButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'RunNowButton
        '
        Me.RunNowButton.Enabled = False
        Me.RunNowButton.Image = My.Resources.Resources.RunTask
        Me.RunNowButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RunNowButton.Name = "RunNowButton"
        Me.RunNowButton.Size = New System.Drawing.Size(60, 49)
        Me.RunNowButton.Text = "Run"
        Me.RunNowButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TaskStatusButton
        '
        Me.TaskStatusButton.Enabled = False
        Me.TaskStatusButton.Image = My.Resources.Resources.TaskHistory
        Me.TaskStatusButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TaskStatusButton.Name = "TaskStatusButton"
        Me.TaskStatusButton.Size = New System.Drawing.Size(70, 49)
        Me.TaskStatusButton.Text = "Status"
        Me.TaskStatusButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'CleanupHistoryButton
        '
        Me.CleanupHistoryButton.Enabled = False
        Me.CleanupHistoryButton.Image = My.Resources.Resources.CleanupTaskHistory
        Me.CleanupHistoryButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CleanupHistoryButton.Name = "CleanupHistoryButton"
        Me.CleanupHistoryButton.Size = New System.Drawing.Size(96, 51)
        Me.CleanupHistoryButton.Text = "Clean History"
        Me.CleanupHistoryButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'WebSsoDashBoardButton
        '
        Me.WebSsoDashBoardButton.Image = My.Resources.Resources.WS_Green
        Me.WebSsoDashBoardButton.ImageTransparentColor = System.Drawing.Color.White
        Me.WebSsoDashBoardButton.Name = "WebSsoDashBoardButton"
        Me.WebSsoDashBoardButton.Size = New System.Drawing.Size(116, 51)
        Me.WebSsoDashBoardButton.Text = "DashBoard"
        Me.WebSsoDashBoardButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.WebSsoDashBoardButton.Visible = False
        '
        'StandardStatusBar
        '
        Me.StandardStatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StandardStatusLabel})
        Me.StandardStatusBar.Location = New System.Drawing.Point(0, 587)
        Me.StandardStatusBar.Name = "StandardStatusBar"
        Me.StandardStatusBar.Size = New System.Drawing.Size(1026, 22)
        Me.StandardStatusBar.TabIndex = 2
        Me.StandardStatusBar.Text = "StatusStrip1"
        '
        'StandardStatusLabel
        '
        Me.StandardStatusLabel.Name = "StandardStatusLabel"
        Me.StandardStatusLabel.Size = New System.Drawing.Size(1011, 17)
        Me.StandardStatusLabel.Spring = True
        Me.StandardStatusLabel.Text = "Status Label"
        Me.StandardStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.ContainerPane)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ContainerPanel.Size = New System.Drawing.Size(1026, 509)
        Me.ContainerPanel.TabIndex = 3
        Me.ContainerPanel.Visible = False
        '
        'ContainerPane
        '
        Me.ContainerPane.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPane.Location = New System.Drawing.Point(4, 4)
        Me.ContainerPane.Name = "ContainerPane"
        Me.ContainerPane.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'ContainerPane.Panel1
        '
        Me.ContainerPane.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ContainerPane.Panel1.Controls.Add(Me.MasterTaskPane)
        '
        'ContainerPane.Panel2
        '
        Me.ContainerPane.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ContainerPane.Panel2.Controls.Add(Me.DetailsTaskPane)
        Me.ContainerPane.Size = New System.Drawing.Size(1018, 501)
        Me.ContainerPane.SplitterDistance = 300
        Me.ContainerPane.TabIndex = 4
        Me.ContainerPane.Visible = False
        '
        'MasterTaskPane
        '
        Me.MasterTaskPane.BackColor = System.Drawing.SystemColors.Control
        Me.MasterTaskPane.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MasterTaskPane.Location = New System.Drawing.Point(0, 0)
        Me.MasterTaskPane.Name = "MasterTaskPane"
        Me.MasterTaskPane.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'MasterTaskPane.Panel1
        '
        Me.MasterTaskPane.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.MasterTaskPane.Panel1.Controls.Add(Me.cbTaskListCategory)
        Me.MasterTaskPane.Panel1.Controls.Add(Me.TaskTreeGridView)
        Me.MasterTaskPane.Panel1.Controls.Add(Me.TaskListBanner)
        '
        'MasterTaskPane.Panel2
        '
        Me.MasterTaskPane.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.MasterTaskPane.Panel2Collapsed = True
        Me.MasterTaskPane.Size = New System.Drawing.Size(1018, 300)
        Me.MasterTaskPane.SplitterDistance = 121
        Me.MasterTaskPane.TabIndex = 0
        Me.MasterTaskPane.Visible = False
        '
        'cbTaskListCategory
        '
        Me.cbTaskListCategory.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbTaskListCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTaskListCategory.FormattingEnabled = True
        Me.cbTaskListCategory.Location = New System.Drawing.Point(109, 1)
        Me.cbTaskListCategory.Margin = New System.Windows.Forms.Padding(1, 1, 1, 2)
        Me.cbTaskListCategory.Name = "cbTaskListCategory"
        Me.cbTaskListCategory.Size = New System.Drawing.Size(121, 22)
        Me.cbTaskListCategory.Sorted = True
        Me.cbTaskListCategory.TabIndex = 9
        '
        'TaskTreeGridView
        '
        Me.TaskTreeGridView.AllowUserToAddRows = False
        Me.TaskTreeGridView.AllowUserToDeleteRows = False
        Me.TaskTreeGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TaskTreeGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.TaskTreeGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.TaskTreeGridView.BackgroundColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TaskTreeGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.TaskTreeGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TaskTreeGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TaskNameColumn, Me.Description, Me.Created, Me.Modified, Me.ItemsProcessed, Me.DataTransferred, Me.Link})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.LightGray
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.TaskTreeGridView.DefaultCellStyle = DataGridViewCellStyle3
        Me.TaskTreeGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskTreeGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.TaskTreeGridView.GridColor = System.Drawing.Color.LightGray
        Me.TaskTreeGridView.ImageList = Nothing
        Me.TaskTreeGridView.Location = New System.Drawing.Point(0, 25)
        Me.TaskTreeGridView.Name = "TaskTreeGridView"
        Me.TaskTreeGridView.RowHeadersVisible = False
        Me.TaskTreeGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.TaskTreeGridView.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.TaskTreeGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.TaskTreeGridView.ShowLines = False
        Me.TaskTreeGridView.Size = New System.Drawing.Size(1018, 275)
        Me.TaskTreeGridView.StandardTab = True
        Me.TaskTreeGridView.TabIndex = 8
        '
        'TaskNameColumn
        '
        Me.TaskNameColumn.DefaultNodeImage = Nothing
        Me.TaskNameColumn.HeaderText = "Name"
        Me.TaskNameColumn.Name = "Task"
        Me.TaskNameColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.TaskNameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Description
        '
        Me.Description.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Description.HeaderText = "Description"
        Me.Description.Name = "Description"
        Me.Description.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Description.Width = 300
        '
        'Created
        '
        Me.Created.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Created.HeaderText = "Created"
        Me.Created.Name = "Created"
        Me.Created.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Created.Width = 135
        '
        'Modified
        '
        Me.Modified.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Modified.HeaderText = "Modified"
        Me.Modified.Name = "Modified"
        Me.Modified.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Modified.Width = 135
        '
        'ItemsProcessed
        '
        Me.ItemsProcessed.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ItemsProcessed.HeaderText = "Items"
        Me.ItemsProcessed.Name = "ItemsProcessed"
        Me.ItemsProcessed.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ItemsProcessed.Width = 210
        '
        'DataTransferred
        '
        Me.DataTransferred.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataTransferred.HeaderText = "Data"
        Me.DataTransferred.Name = "DataTransferred"
        Me.DataTransferred.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataTransferred.Width = 129
        '
        'Link
        '
        Me.Link.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.NullValue = resources.GetObject("DataGridViewCellStyle5.NullValue")
        DataGridViewCellStyle5.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.Link.DefaultCellStyle = DataGridViewCellStyle5
        Me.Link.HeaderText = "Details"
        Me.Link.Name = "Link"
        Me.Link.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Link.Width = 58
        '
        'TaskListBanner
        '
        Me.TaskListBanner.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TaskListBanner.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TaskListLabel})
        Me.TaskListBanner.Location = New System.Drawing.Point(0, 0)
        Me.TaskListBanner.Name = "TaskListBanner"
        Me.TaskListBanner.Size = New System.Drawing.Size(1018, 25)
        Me.TaskListBanner.TabIndex = 3
        Me.TaskListBanner.Text = "ToolStrip1"
        '
        'TaskListLabel
        '
        Me.TaskListLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TaskListLabel.Name = "TaskListLabel"
        Me.TaskListLabel.Size = New System.Drawing.Size(104, 22)
        Me.TaskListLabel.Text = "WS_Web_Deploy"
        '
        'DetailsTaskPane
        '
        Me.DetailsTaskPane.BackColor = System.Drawing.SystemColors.Control
        Me.DetailsTaskPane.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailsTaskPane.Location = New System.Drawing.Point(0, 0)
        Me.DetailsTaskPane.Name = "DetailsTaskPane"
        Me.DetailsTaskPane.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'DetailsTaskPane.Panel1
        '
        Me.DetailsTaskPane.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DetailsTaskPane.Panel1Collapsed = True
        '
        'DetailsTaskPane.Panel2
        '
        Me.DetailsTaskPane.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DetailsTaskPane.Panel2.Controls.Add(Me.TaskHistoryGridView)
        Me.DetailsTaskPane.Panel2.Controls.Add(Me.TaskHistoryBanner)
        Me.DetailsTaskPane.Size = New System.Drawing.Size(1018, 197)
        Me.DetailsTaskPane.SplitterDistance = 146
        Me.DetailsTaskPane.TabIndex = 0
        Me.DetailsTaskPane.Visible = False
        '
        'TaskHistoryGridView
        '
        Me.TaskHistoryGridView.AllowUserToAddRows = False
        Me.TaskHistoryGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TaskHistoryGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle6
        Me.TaskHistoryGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.TaskHistoryGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.TaskHistoryGridView.BackgroundColor = System.Drawing.SystemColors.Window
        Me.TaskHistoryGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TaskHistoryGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.StartTimeColumn, Me.EndTimeColumn, Me.ElapsedTimeColumn, Me.RemarksColumn, Me.UnlockColumn, Me.SourceUserColumn})
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.MenuBar
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TaskHistoryGridView.DefaultCellStyle = DataGridViewCellStyle7
        Me.TaskHistoryGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskHistoryGridView.GridColor = System.Drawing.SystemColors.Control
        Me.TaskHistoryGridView.Location = New System.Drawing.Point(0, 25)
        Me.TaskHistoryGridView.MultiSelect = False
        Me.TaskHistoryGridView.Name = "TaskHistoryGridView"
        Me.TaskHistoryGridView.ReadOnly = True
        Me.TaskHistoryGridView.RowHeadersVisible = False
        Me.TaskHistoryGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.TaskHistoryGridView.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.TaskHistoryGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.TaskHistoryGridView.Size = New System.Drawing.Size(1018, 172)
        Me.TaskHistoryGridView.StandardTab = True
        Me.TaskHistoryGridView.TabIndex = 1
        '
        'StartTimeColumn
        '
        Me.StartTimeColumn.HeaderText = "Start Time"
        Me.StartTimeColumn.Name = "StartTimeColumn"
        Me.StartTimeColumn.ReadOnly = True
        '
        'EndTimeColumn
        '
        Me.EndTimeColumn.HeaderText = "End Time"
        Me.EndTimeColumn.Name = "EndTimeColumn"
        Me.EndTimeColumn.ReadOnly = True
        '
        'ElapsedTimeColumn
        '
        Me.ElapsedTimeColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.ElapsedTimeColumn.HeaderText = "Elapsed Time"
        Me.ElapsedTimeColumn.Name = "ElapsedTimeColumn"
        Me.ElapsedTimeColumn.ReadOnly = True
        '
        'RemarksColumn
        '
        Me.RemarksColumn.HeaderText = "Remarks"
        Me.RemarksColumn.Name = "RemarksColumn"
        Me.RemarksColumn.ReadOnly = True
        '
        'UnlockColumn
        '
        Me.UnlockColumn.HeaderText = "UnlockPermission"
        Me.UnlockColumn.Name = "UnlockColumn"
        Me.UnlockColumn.ReadOnly = True
        Me.UnlockColumn.Visible = False
        '
        'SourceUserColumn
        '
        Me.SourceUserColumn.HeaderText = "Source User"
        Me.SourceUserColumn.Name = "SourceUserColumn"
        Me.SourceUserColumn.ReadOnly = True
        Me.SourceUserColumn.Visible = False
        '
        'TaskHistoryBanner
        '
        Me.TaskHistoryBanner.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TaskHistoryBanner.ImageScalingSize = New System.Drawing.Size(20, 18)
        Me.TaskHistoryBanner.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.RemoveTaskHistoryButton, Me.ViewActivityLogButton, Me.ReimportTaskHistoryButton, Me.OpenLogFolderButton, Me.RefreshTaskHistoryButton})
        Me.TaskHistoryBanner.Location = New System.Drawing.Point(0, 0)
        Me.TaskHistoryBanner.Name = "TaskHistoryBanner"
        Me.TaskHistoryBanner.Size = New System.Drawing.Size(1018, 25)
        Me.TaskHistoryBanner.TabIndex = 0
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(81, 22)
        Me.ToolStripLabel1.Text = "Task History"
        '
        'RemoveTaskHistoryButton
        '
        Me.RemoveTaskHistoryButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.RemoveTaskHistoryButton.Image = My.Resources.Resources.Delete
        Me.RemoveTaskHistoryButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveTaskHistoryButton.Name = "RemoveTaskHistoryButton"
        Me.RemoveTaskHistoryButton.Size = New System.Drawing.Size(74, 22)
        Me.RemoveTaskHistoryButton.Text = "Remove"
        '
        'ViewActivityLogButton
        '
        Me.ViewActivityLogButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ViewActivityLogButton.Image = My.Resources.Resources.TaskHistory
        Me.ViewActivityLogButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ViewActivityLogButton.Name = "ViewActivityLogButton"
        Me.ViewActivityLogButton.Size = New System.Drawing.Size(122, 22)
        Me.ViewActivityLogButton.Text = "View Activity Log"
        '
        'ReimportTaskHistoryButton
        '
        Me.ReimportTaskHistoryButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ReimportTaskHistoryButton.Image = My.Resources.Resources.ReimportTask
        Me.ReimportTaskHistoryButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ReimportTaskHistoryButton.Name = "ReimportTaskHistoryButton"
        Me.ReimportTaskHistoryButton.Size = New System.Drawing.Size(85, 22)
        Me.ReimportTaskHistoryButton.Text = "Reimport"
        Me.ReimportTaskHistoryButton.Visible = False
        '
        'OpenLogFolderButton
        '
        Me.OpenLogFolderButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.OpenLogFolderButton.Image = My.Resources.Resources.TaskHistory
        Me.OpenLogFolderButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenLogFolderButton.Name = "OpenLogFolderButton"
        Me.OpenLogFolderButton.Size = New System.Drawing.Size(119, 22)
        Me.OpenLogFolderButton.Text = "Open Log Folder"
        '
        'RefreshTaskHistoryButton
        '
        Me.RefreshTaskHistoryButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.RefreshTaskHistoryButton.Image = CType(resources.GetObject("RefreshTaskHistoryButton.Image"), System.Drawing.Image)
        Me.RefreshTaskHistoryButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshTaskHistoryButton.Name = "RefreshTaskHistoryButton"
        Me.RefreshTaskHistoryButton.Size = New System.Drawing.Size(70, 22)
        Me.RefreshTaskHistoryButton.Text = "Refresh"
        '
        'TaskListViewImageList
        '
        Me.TaskListViewImageList.ImageStream = CType(resources.GetObject("TaskListViewImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TaskListViewImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TaskListViewImageList.Images.SetKeyName(0, "overview.gif")
        Me.TaskListViewImageList.Images.SetKeyName(1, "unlocked.gif")
        '
        'ViewSettingsGridColumn
        '
        Me.ViewSettingsGridColumn.HeaderText = ""
        Me.ViewSettingsGridColumn.Name = "Details"
        Me.ViewSettingsGridColumn.ReadOnly = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.StandardMenuBar)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1026, 78)
        Me.Panel1.TabIndex = 4
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.StandardToolBar)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 24)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(468, 52)
        Me.Panel4.TabIndex = 3
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.Control
        Me.Panel3.Controls.Add(Me.MoreInfoButton)
        Me.Panel3.Controls.Add(Me.GroupBox1)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.PeriodUsageLabel)
        Me.Panel3.Controls.Add(Me.DataUsageLabel)
        Me.Panel3.Controls.Add(Me.PeriodIndicator)
        Me.Panel3.Controls.Add(Me.DataTransferredIndicator)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(468, 24)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(556, 52)
        Me.Panel3.TabIndex = 2
        '
        'MoreInfoButton
        '
        Me.MoreInfoButton.ImageIndex = 0
        Me.MoreInfoButton.ImageList = Me.ImageList1
        Me.MoreInfoButton.Location = New System.Drawing.Point(444, 7)
        Me.MoreInfoButton.Name = "MoreInfoButton"
        Me.MoreInfoButton.Size = New System.Drawing.Size(107, 36)
        Me.MoreInfoButton.TabIndex = 7
        Me.MoreInfoButton.Text = "More Details"
        Me.MoreInfoButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.MoreInfoButton.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "overview.gif")
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(0, -2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(2, 55)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Time Remaining:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(107, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Data to be Imported:"
        '
        'PeriodUsageLabel
        '
        Me.PeriodUsageLabel.AutoSize = True
        Me.PeriodUsageLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PeriodUsageLabel.Location = New System.Drawing.Point(279, 30)
        Me.PeriodUsageLabel.Name = "PeriodUsageLabel"
        Me.PeriodUsageLabel.Size = New System.Drawing.Size(0, 13)
        Me.PeriodUsageLabel.TabIndex = 3
        '
        'DataUsageLabel
        '
        Me.DataUsageLabel.AutoSize = True
        Me.DataUsageLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataUsageLabel.Location = New System.Drawing.Point(279, 7)
        Me.DataUsageLabel.Name = "DataUsageLabel"
        Me.DataUsageLabel.Size = New System.Drawing.Size(0, 13)
        Me.DataUsageLabel.TabIndex = 2
        '
        'PeriodIndicator
        '
        Me.PeriodIndicator.DisplayText = False
        Me.PeriodIndicator.Location = New System.Drawing.Point(121, 26)
        Me.PeriodIndicator.Maximum = 100.0R
        Me.PeriodIndicator.MessageFont = Nothing
        Me.PeriodIndicator.Minimum = 0R
        Me.PeriodIndicator.Name = "PeriodIndicator"
        Me.PeriodIndicator.ProgressColor = System.Drawing.Color.RoyalBlue
        Me.PeriodIndicator.Size = New System.Drawing.Size(150, 20)
        Me.PeriodIndicator.TabIndex = 1
        Me.PeriodIndicator.Value = 0R
        '
        'DataTransferredIndicator
        '
        Me.DataTransferredIndicator.DisplayText = False
        Me.DataTransferredIndicator.Location = New System.Drawing.Point(122, 3)
        Me.DataTransferredIndicator.Maximum = 100.0R
        Me.DataTransferredIndicator.MessageFont = Nothing
        Me.DataTransferredIndicator.Minimum = 0R
        Me.DataTransferredIndicator.Name = "DataTransferredIndicator"
        Me.DataTransferredIndicator.ProgressColor = System.Drawing.Color.DodgerBlue
        Me.DataTransferredIndicator.Size = New System.Drawing.Size(150, 20)
        Me.DataTransferredIndicator.TabIndex = 0
        Me.DataTransferredIndicator.Value = 0R
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ContainerPanel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 78)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1026, 509)
        Me.Panel2.TabIndex = 5
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Start Time"
        Me.DataGridViewTextBoxColumn1.Name = "StartTime"
        Me.DataGridViewTextBoxColumn1.Width = 168
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "End Time"
        Me.DataGridViewTextBoxColumn2.Name = "EndTime"
        Me.DataGridViewTextBoxColumn2.Width = 168
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DataGridViewTextBoxColumn3.HeaderText = "Elapsed Time"
        Me.DataGridViewTextBoxColumn3.Name = "ElapsedTime"
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Remarks"
        Me.DataGridViewTextBoxColumn4.Name = "Remarks"
        Me.DataGridViewTextBoxColumn4.Width = 168
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Source User"
        Me.DataGridViewTextBoxColumn5.Name = "SourceUser"
        Me.DataGridViewTextBoxColumn5.Visible = False
        '
        'TaskImageColumn
        '
        Me.TaskImageColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCellsExceptHeader
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.TaskImageColumn.DefaultCellStyle = DataGridViewCellStyle9
        Me.TaskImageColumn.DefaultNodeImage = Nothing
        Me.TaskImageColumn.HeaderText = ""
        Me.TaskImageColumn.Name = "Icon"
        Me.TaskImageColumn.ReadOnly = True
        Me.TaskImageColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.TaskImageColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'TaskNameGridColumn
        '
        Me.TaskNameGridColumn.HeaderText = "Name"
        Me.TaskNameGridColumn.Name = "TaskName"
        Me.TaskNameGridColumn.ReadOnly = True
        Me.TaskNameGridColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DescriptionGridColumn
        '
        Me.DescriptionGridColumn.HeaderText = "Description"
        Me.DescriptionGridColumn.Name = "Description"
        Me.DescriptionGridColumn.ReadOnly = True
        Me.DescriptionGridColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'SourceGridColumn
        '
        Me.SourceGridColumn.HeaderText = "Source"
        Me.SourceGridColumn.Name = "Source"
        Me.SourceGridColumn.ReadOnly = True
        Me.SourceGridColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CreatedGridColumn
        '
        Me.CreatedGridColumn.HeaderText = "Created"
        Me.CreatedGridColumn.Name = "Created"
        Me.CreatedGridColumn.ReadOnly = True
        Me.CreatedGridColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ModifiedGridColumn
        '
        Me.ModifiedGridColumn.HeaderText = "Modified"
        Me.ModifiedGridColumn.Name = "Modified"
        Me.ModifiedGridColumn.ReadOnly = True
        Me.ModifiedGridColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ItemsProcessedGridColumn
        '
        Me.ItemsProcessedGridColumn.HeaderText = "Items"
        Me.ItemsProcessedGridColumn.Name = "ItemsProcessed"
        Me.ItemsProcessedGridColumn.ReadOnly = True
        Me.ItemsProcessedGridColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataTransferredGridColumn
        '
        Me.DataTransferredGridColumn.HeaderText = "Data"
        Me.DataTransferredGridColumn.Name = "TaskDetails"
        Me.DataTransferredGridColumn.ReadOnly = True
        Me.DataTransferredGridColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "ToolStripButton1"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1026, 609)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StandardStatusBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.StandardMenuBar
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Name = "frmTaskManager"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "SPListX™ Manager"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.StandardMenuBar.ResumeLayout(False)
        Me.StandardMenuBar.PerformLayout()
        Me.StandardToolBar.ResumeLayout(False)
        Me.StandardToolBar.PerformLayout()
        Me.StandardStatusBar.ResumeLayout(False)
        Me.StandardStatusBar.PerformLayout()
        Me.ContainerPanel.ResumeLayout(False)
        Me.ContainerPane.Panel1.ResumeLayout(False)
        Me.ContainerPane.Panel2.ResumeLayout(False)
        CType(Me.ContainerPane, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContainerPane.ResumeLayout(False)
        Me.MasterTaskPane.Panel1.ResumeLayout(False)
        Me.MasterTaskPane.Panel1.PerformLayout()
        CType(Me.MasterTaskPane, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MasterTaskPane.ResumeLayout(False)
        CType(Me.TaskTreeGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TaskListBanner.ResumeLayout(False)
        Me.TaskListBanner.PerformLayout()
        Me.DetailsTaskPane.Panel2.ResumeLayout(False)
        Me.DetailsTaskPane.Panel2.PerformLayout()
        CType(Me.DetailsTaskPane, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DetailsTaskPane.ResumeLayout(False)
        CType(Me.TaskHistoryGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TaskHistoryBanner.ResumeLayout(False)
        Me.TaskHistoryBanner.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
