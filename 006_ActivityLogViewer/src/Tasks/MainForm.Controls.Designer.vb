Namespace Tasks
    Partial Class MainForm
        Inherits System.Windows.Forms.Form

        Friend WithEvents RefreshButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
        Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
        Friend WithEvents IconImages As System.Windows.Forms.ImageList
        Friend WithEvents StartTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents EndTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents ElapsedTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents LeftPanel As System.Windows.Forms.Panel
        Friend WithEvents ContentPanel As System.Windows.Forms.Panel
        Friend WithEvents ToolbarIcons As System.Windows.Forms.ImageList
        Friend WithEvents StatusIcons As System.Windows.Forms.ImageList
        Friend WithEvents TaskGrid As GridEvents.TaskDataGrid
        Friend WithEvents Toolbar As System.Windows.Forms.ToolStrip
        Friend WithEvents ToolbarLabel As System.Windows.Forms.ToolStripLabel
        Friend WithEvents ExportButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents PrintButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents CloseButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents HelpButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents LogGrid As System.Windows.Forms.DataGridView
        Friend WithEvents FilterPanel As System.Windows.Forms.Panel
        Friend WithEvents MainSplitter As System.Windows.Forms.SplitContainer
        Friend WithEvents DetailSplitter As System.Windows.Forms.SplitContainer
        Friend WithEvents LowerSplitter As System.Windows.Forms.SplitContainer
        Friend WithEvents HostPanel As System.Windows.Forms.Panel
        Friend WithEvents ViewerHost As System.Windows.Forms.Integration.ElementHost
        Friend WithEvents TopPanel As System.Windows.Forms.Panel
        Friend WithEvents BottomPanel As System.Windows.Forms.Panel
        Friend WithEvents UserColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DomainColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DescriptionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents ReasonColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Navigator As GridEvents.GridNavigator
        Friend WithEvents TaskTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents StatusColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents RemarksColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents PathColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents NoteColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents IconColumn As System.Windows.Forms.DataGridViewImageColumn
        Friend WithEvents EmptyPanel As System.Windows.Forms.Panel
        Friend WithEvents EmptyLabel As System.Windows.Forms.Label
        Friend WithEvents SearchPanel As System.Windows.Forms.Panel
        Friend WithEvents NavPanel As System.Windows.Forms.Panel
        Friend WithEvents ImageColumn As System.Windows.Forms.DataGridViewImageColumn
        Friend WithEvents CountColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents SeverityColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents SourceColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents MessageColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents CodeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents ResultColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents ActionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents LinkColumn As System.Windows.Forms.DataGridViewLinkColumn
        Friend WithEvents ThumbnailColumn As System.Windows.Forms.DataGridViewImageColumn
        Friend WithEvents SelectColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
        Friend WithEvents ToolTipHelp As System.Windows.Forms.ToolTip
        Friend WithEvents ToolTipStatus As System.Windows.Forms.ToolTip
    End Class
End Namespace
