Imports ListControls

Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs
Partial Class SelectItemsDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ButtonImageList As System.Windows.Forms.ImageList
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents SourcePanel As System.Windows.Forms.Panel
    Friend WithEvents TitlePanel As System.Windows.Forms.Panel
    Friend WithEvents SourceDestinationSplitter As System.Windows.Forms.Splitter
    Friend WithEvents BackGroundPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceTitlePanel As System.Windows.Forms.Panel
    Friend WithEvents SourceSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents SourceTreeView As SourceTreeView
    Friend WithEvents SourceListView As ItemListView
    Friend WithEvents SourceViewList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DestinationViewList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DestinationViewPage As System.Windows.Forms.TabPage
    Friend WithEvents DestinationListView As ItemListView
    Friend WithEvents DestinationPanel As Panel
    Friend WithEvents DestinationTabControlPanel As Panel
    Friend WithEvents DestinationTabControl As System.Windows.Forms.TabControl
    Friend WithEvents UpdateItemsPage As System.Windows.Forms.TabPage
    Friend WithEvents UpdateItemsPanel As System.Windows.Forms.Panel
    Friend WithEvents UpdateItemsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents RemoveAllItemsForUpdateButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RemoveItemsForUpdateButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AddItemsToUpdateButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SourceWebTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ListDropDownMenuButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ListContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents UserContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SignInAsCurrentlyLoggedOnUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SignInAsDifferentUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectItemsImageList As System.Windows.Forms.ImageList
    Friend WithEvents DeleteItemsPage As System.Windows.Forms.TabPage
    Friend WithEvents DeleteItemsPanel As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip4 As System.Windows.Forms.ToolStrip
    Friend WithEvents RemoveAllItemsForDeleteButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RemoveItemsForDeleteButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AddItemsToDeleteButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents OrderingPanel As System.Windows.Forms.Panel
    Friend WithEvents MoveLastButton As System.Windows.Forms.Button
    Friend WithEvents MoveDownButton As System.Windows.Forms.Button
    Friend WithEvents MoveUpButton As System.Windows.Forms.Button
    Friend WithEvents MoveTopButton As System.Windows.Forms.Button
    Friend WithEvents ItemToUpdateCountLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ItemToDeleteCountLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DeleteItemsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents LoggedOnUserDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TitleLabel As System.Windows.Forms.Label

    Friend WithEvents ToolStrip5 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SourceViewPage As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SourceBrowseLevelOptions As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents SourceViewOptions As System.Windows.Forms.ToolStripDropDownButton

End Class
End Namespace
