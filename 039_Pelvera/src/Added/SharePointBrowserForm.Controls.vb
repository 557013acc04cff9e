' Declarations of the controls that SharePointBrowserForm.2.vb (the form's InitializeControls) creates and that the form's other
' halves (.vb, .3–.7) do not declare. The form is out of the build until its halves compile (see App.vbproj). CancelButton
' and TitleLabel clash with the unused _cancelButton/_titleLabel that SharePointBrowserForm.vb declares for the
' SharePointBrowserForm.Designer.vb layout (another version of the form's designer).

Namespace MetadataViewer
Partial Class SharePointBrowserForm
    Friend WithEvents AboutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ApplyButton2 As System.Windows.Forms.Button
    Friend WithEvents BottomToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents CaptionLabel As System.Windows.Forms.Label
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents DetailTabControl As System.Windows.Forms.TabControl
    Friend WithEvents EditMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtraButton As System.Windows.Forms.Button
    Friend WithEvents FileMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FilterDropDown As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents FirstTabPage As System.Windows.Forms.TabPage
    Friend WithEvents FooterLabel As System.Windows.Forms.Label
    Friend WithEvents FooterPanel As System.Windows.Forms.Panel
    Friend WithEvents GeneralTabPage As System.Windows.Forms.TabPage
    Friend WithEvents GridView As System.Windows.Forms.DataGridView
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents HelpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpTopicMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HistoryDropDown As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents IconList As System.Windows.Forms.ImageList
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents InnerSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents InputTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ItemList As ITreeModel.ItemListView
    Friend WithEvents LanguageDropDown As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ListPanel As System.Windows.Forms.Panel
    Friend WithEvents MainSplitter As System.Windows.Forms.Splitter
    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents MainTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents MenuSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NameColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents NameTextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents OptionsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OuterSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents PrimaryButton As System.Windows.Forms.Button
    Friend WithEvents PrimaryTree As ITreeModel.FolderTreeView
    Friend WithEvents RowContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RunButton As System.Windows.Forms.Button
    Friend WithEvents SearchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SecondTabPage As System.Windows.Forms.TabPage
    Friend WithEvents SecondaryButton As System.Windows.Forms.Button
    Friend WithEvents SecondaryToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents SecondaryTree As ITreeModel.FolderTreeView
    Friend WithEvents SidePanel As System.Windows.Forms.Panel
    Friend WithEvents SizeColumn2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents SortDropDown As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents StatusLabel2 As System.Windows.Forms.Label
    Friend WithEvents StatusToolLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents StatusToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ThirdTabPage As System.Windows.Forms.TabPage
    ' No handler names it: a plain field (a WithEvents one would clash with the unused _titleLabel of the other layout).
    Friend TitleLabel As System.Windows.Forms.Label
    Friend WithEvents ToolStripTitle As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolbarActionButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolbarButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolbarCopyButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolbarHelpButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolbarLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolbarNewButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolbarOpenButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolbarPanel As System.Windows.Forms.Panel
    Friend WithEvents ToolbarPasteButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolbarSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TreeContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TreePanel As System.Windows.Forms.Panel
    Friend WithEvents ValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents VersionLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ViewDropDown As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ViewMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WindowMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    ' Controls whose events the form's handlers name (Handles) and that no half creates (the .2 half's layout is another
    ' version's): declared so that the handlers are joined; without an instance their events are never raised.
    ' MoveUpButton, MoveDownButton, DestinationSearchButton, SourceTabControl (and CancelButton, TitleLabel) are the
    ' WithEvents fields that SharePointBrowserForm.vb declares as _moveUpButton, … (VB names a WithEvents field's backing
    ' field so): one of each pair must go before the form compiles.
    Friend WithEvents ClearDataButton As System.Windows.Forms.Button
    Friend WithEvents EmptyActionButton As System.Windows.Forms.Button
    Friend WithEvents FilterButton As System.Windows.Forms.Button
    Friend WithEvents LoadButton As System.Windows.Forms.Button
    Friend WithEvents MoveToTopButton As System.Windows.Forms.Button
    Friend WithEvents ReloadButton As System.Windows.Forms.Button
    Friend WithEvents PrimaryRefreshButton As System.Windows.Forms.Button
    Friend WithEvents SecondaryRefreshButton As System.Windows.Forms.Button
    Friend WithEvents CurrentPageButton As System.Windows.Forms.Button
    Friend WithEvents NextPageButton As System.Windows.Forms.Button
    Friend WithEvents PreviousPageButton As System.Windows.Forms.Button
    Friend WithEvents PrimaryGoButton As System.Windows.Forms.Button
    Friend WithEvents SecondaryGoButton As System.Windows.Forms.Button
    Friend WithEvents SearchButton As System.Windows.Forms.Button
    Friend WithEvents PageNumberTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SecondaryPageNumberTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PrimaryNavigateDropDown As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents SecondaryNavigateDropDown As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents DestinationSearchLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents SourceSearchLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ContentTreeView As System.Windows.Forms.TreeView
    Friend WithEvents TargetItemsView As System.Windows.Forms.ListView
    Friend WithEvents secondaryList As System.Windows.Forms.ListView
End Class
End Namespace
