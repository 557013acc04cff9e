Namespace ActivityDialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MigrationForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ItemsAddedForImportLabel As System.Windows.Forms.Label
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents MoveUpButton As System.Windows.Forms.Button
    Friend WithEvents imgButtons As System.Windows.Forms.ImageList
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents TaskHistoryTitlePanel As System.Windows.Forms.Panel
    Friend WithEvents MoveTopButton As System.Windows.Forms.Button
    Friend WithEvents DestinationURLTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DestinationTitleLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationSplitter As System.Windows.Forms.Splitter
    Friend WithEvents Add_Button As System.Windows.Forms.Button
    Friend WithEvents DestinationTitlePanel As System.Windows.Forms.Panel
    Friend WithEvents SourceSplitter As System.Windows.Forms.Splitter
    Friend WithEvents SourceNameListViewColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents SourceTypeListViewColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents SourceTreeView As System.Windows.Forms.TreeView
    Friend WithEvents SourceListView As System.Windows.Forms.ListView
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents MoveLastButton As System.Windows.Forms.Button
    Friend WithEvents SourcePanel As System.Windows.Forms.Panel
    Friend WithEvents TitlePanel As System.Windows.Forms.Panel
    Friend WithEvents SourceDestinationSplitter As System.Windows.Forms.Splitter
    Friend WithEvents OrderingPanel As System.Windows.Forms.Panel
    Friend WithEvents MoveDownButton As System.Windows.Forms.Button
    Friend WithEvents DestinationPanel As System.Windows.Forms.Panel
    Friend WithEvents ItemsToImportGrid As System.Windows.Forms.DataGridView
    Friend WithEvents BackGroundPanel As System.Windows.Forms.Panel
    Friend WithEvents imgSource As System.Windows.Forms.ImageList
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btnRemoveAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents SourceTitlePanel As System.Windows.Forms.Panel
    Friend WithEvents SourcePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SourceTitleLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationTreeView As Global.DestinationTreeView2
    Friend WithEvents SourceListItemCountLabel As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GOButton As System.Windows.Forms.Button
    Friend WithEvents UsersCountLabel As System.Windows.Forms.Label
    Friend WithEvents TotalSizeToMigrateLabel As System.Windows.Forms.Label
    Friend WithEvents TMP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ButtonRecalculate As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ImgColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents SourceDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DisplaySize As System.Windows.Forms.DataGridViewLinkColumn
    Friend WithEvents CreateRootFolder As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FolderTraversalDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Traversal As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents ContentSize As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Files As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Folders As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panelgrid As Global.System.Windows.Forms.Panel
End Class
End Namespace
