' Builds the whole control tree of a dialog-style window and must run before any of its control
' fields are used, since each field is first assigned here. A title strip sits at the top, with an
' upper content area and a lower detail area divided by a splitter. The two OK and Cancel buttons
' sit in the form's bottom padding. Each area has a row of search fields and a split container
' with a folder tree on the left and tabbed list views on the right. Each tree's tabSelection
' points at one list in its own area. Layout is suspended on every container first and resumed
' only after all properties and children are set.
Namespace MetadataViewer
Partial Class SharePointBrowserForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The attribute only makes the debugger step over this method when stepping. It does not
    ''' change what the method does at run time.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeControls()
        ' The two ContextMenuStrips and the ImageList below receive this container in their
        ' constructors, so disposing the container disposes them. Ordinary controls are owned
        ' through the Controls collections they are added to.
        Me._components = New System.ComponentModel.Container()
        ' Resources are looked up by the full type name of SharePointBrowserForm. These include
        ' the ImageList stream, the title label's text and two toolbar images. Renaming or moving
        ' the class changes which resource set is searched, and those GetObject and GetString
        ' calls would then not find their entries.
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SharePointBrowserForm))
        ' These four styles start empty and are filled in later. Style 1 becomes the grid's
        ' alternating-row style, 2 the grid default, 3 the rows default and 4 the remove-button
        ' column's default.
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        ' Each of the two context menus is later installed as the drop-down of one toolbar button,
        ' rather than being attached to a control's right click.
        Me.RowContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.ExtraActionsButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.SortDropDown = New System.Windows.Forms.ToolStripDropDownButton()
        Me.TreeContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.PrimaryButton = New System.Windows.Forms.Button()
        Me.IconList = New System.Windows.Forms.ImageList(Me._components)
        Me.SecondaryButton = New System.Windows.Forms.Button()
        Me.MainTextBox = New System.Windows.Forms.TextBox()
        Me.StatusLabel2 = New System.Windows.Forms.Label()
        Me.HeaderPanel = New System.Windows.Forms.Panel()
        Me.SourceLink = New System.Windows.Forms.LinkLabel()
        Me.BrowseButton2 = New System.Windows.Forms.Button()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.CancelButton2 = New System.Windows.Forms.Button()
        Me.RunButton = New System.Windows.Forms.Button()
        Me.FooterLabel = New System.Windows.Forms.Label()
        Me.NameTextBox2 = New System.Windows.Forms.TextBox()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.OuterSplitContainer = New System.Windows.Forms.SplitContainer()
        ' FolderTreeView and ItemListView come in four tree and list pairs: PrimaryTree with
        ' ContentView, OptionsPanel with ItemsView, SecondaryTree with ItemList, and DetailsPanel
        ' with SourceView. Each pair is joined through the tree's tabSelection property further
        ' down.
        Me.PrimaryTree = New ITreeModel.FolderTreeView()
        Me.ContentView = New ITreeModel.ItemListView()
        Me.MainTabControl = New System.Windows.Forms.TabControl()
        Me.GeneralTabPage = New System.Windows.Forms.TabPage()
        Me.BottomToolStrip = New System.Windows.Forms.ToolStrip()
        Me.FilterDropDown = New System.Windows.Forms.ToolStripDropDownButton()
        Me.FileMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolbarNewButton = New System.Windows.Forms.ToolStripButton()
        Me.MenuSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.StatusToolLabel = New System.Windows.Forms.ToolStripLabel()
        Me.ToolbarOpenButton = New System.Windows.Forms.ToolStripButton()
        Me.HistoryDropDown = New System.Windows.Forms.ToolStripDropDownButton()
        Me.HelpMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ThirdTabPage = New System.Windows.Forms.TabPage()
        Me.StatusToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ToolbarHelpButton = New System.Windows.Forms.ToolStripButton()
        Me.VersionLabel = New System.Windows.Forms.ToolStripLabel()
        Me.FilterTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.ApplyButton = New System.Windows.Forms.ToolStripButton()
        Me.NavigationLabel = New System.Windows.Forms.ToolStripLabel()
        Me.ItemsView = New ITreeModel.ItemListView()
        Me.OptionsPanel = New ITreeModel.FolderTreeView()
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.ValueTextBox = New System.Windows.Forms.TextBox()
        Me.DestinationLink = New System.Windows.Forms.LinkLabel()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ExtraButton = New System.Windows.Forms.Button()
        Me.CaptionLabel = New System.Windows.Forms.Label()
        Me.InputTextBox = New System.Windows.Forms.TextBox()
        Me.SearchTextBox = New System.Windows.Forms.TextBox()
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.NameColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.SidePanel = New System.Windows.Forms.Panel()
        Me.MainSplitter = New System.Windows.Forms.Splitter()
        Me.TreePanel = New System.Windows.Forms.Panel()
        Me.InnerSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.SecondaryTree = New ITreeModel.FolderTreeView()
        Me.ItemList = New ITreeModel.ItemListView()
        Me.DetailTabControl = New System.Windows.Forms.TabControl()
        Me.FirstTabPage = New System.Windows.Forms.TabPage()
        Me.ListPanel = New System.Windows.Forms.Panel()
        Me.GridView = New System.Windows.Forms.DataGridView()
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ToolStripTitle = New System.Windows.Forms.ToolStripLabel()
        Me.ToolbarButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolbarActionButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolbarPanel = New System.Windows.Forms.Panel()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.ApplyButton2 = New System.Windows.Forms.Button()
        Me.SecondTabPage = New System.Windows.Forms.TabPage()
        Me.SecondaryToolStrip = New System.Windows.Forms.ToolStrip()
        Me.LanguageDropDown = New System.Windows.Forms.ToolStripDropDownButton()
        Me.OptionsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolbarCopyButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolbarSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolbarLabel = New System.Windows.Forms.ToolStripLabel()
        Me.ToolbarPasteButton = New System.Windows.Forms.ToolStripButton()
        Me.ViewDropDown = New System.Windows.Forms.ToolStripDropDownButton()
        Me.WindowMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpTopicMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsTab = New System.Windows.Forms.TabPage()
        Me.SourceView = New ITreeModel.ItemListView()
        Me.MainToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.ExportButton = New System.Windows.Forms.ToolStripButton()
        Me.StatusLabel = New System.Windows.Forms.ToolStripLabel()
        Me.SecondaryFilterBox = New System.Windows.Forms.ToolStripTextBox()
        Me.ClearButton = New System.Windows.Forms.ToolStripButton()
        Me.CountLabel = New System.Windows.Forms.ToolStripLabel()
        Me.DetailsPanel = New ITreeModel.FolderTreeView()
        Me.DetailPanel = New System.Windows.Forms.Panel()
        Me.NameColumn = New System.Windows.Forms.ColumnHeader()
        Me.SizeColumn2 = New System.Windows.Forms.ColumnHeader()
        Me.SizeColumnHeader = New System.Windows.Forms.ColumnHeader()
        ' Every grid column here is a text column except RemoveButtonColumn, which renders a
        ' button per row. Their names, headers and bound property names all come from
        ' Resources2.Strings2 calls in the column blocks near the end.
        Me.SelectColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NumberColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TitleColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UrlColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StatusColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PriorityColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CategoryColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AuthorColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreatedColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ModifiedColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SizeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PathColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TagColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LanguageColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IdColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RemoveButtonColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.OwnerColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NoteColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VersionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ChecksumColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LengthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EncodingColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParentColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OrderColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ScopeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RatingColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LocationColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ReferenceColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FormatColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ChannelColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RegionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LabelColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        ' Every container that receives children is suspended before anything is added. Adding
        ' children and setting Dock, Size and Padding then cause no layout pass each time. Each
        ' SuspendLayout here has a matching ResumeLayout at the end of the method, and a container
        ' left unpaired would stop laying out its children.
        Me.HeaderPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        ' SplitContainer implements ISupportInitialize. Between BeginInit and EndInit it holds
        ' SplitterDistance instead of checking it against the container's current default size.
        ' This lets the designed distance and size be set in any order.
        CType(Me.OuterSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OuterSplitContainer.Panel1.SuspendLayout()
        Me.OuterSplitContainer.Panel2.SuspendLayout()
        Me.OuterSplitContainer.SuspendLayout()
        Me.MainTabControl.SuspendLayout()
        Me.GeneralTabPage.SuspendLayout()
        Me.BottomToolStrip.SuspendLayout()
        Me.ThirdTabPage.SuspendLayout()
        Me.StatusToolStrip.SuspendLayout()
        Me.FooterPanel.SuspendLayout()
        Me.SidePanel.SuspendLayout()
        Me.TreePanel.SuspendLayout()
        CType(Me.InnerSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InnerSplitContainer.Panel1.SuspendLayout()
        Me.InnerSplitContainer.Panel2.SuspendLayout()
        Me.InnerSplitContainer.SuspendLayout()
        Me.DetailTabControl.SuspendLayout()
        Me.FirstTabPage.SuspendLayout()
        Me.ListPanel.SuspendLayout()
        ' The grid is put into initialization mode while its nineteen columns and four cell styles
        ' are attached. Its EndInit call near the end of the method closes this mode.
        CType(Me.GridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainToolStrip.SuspendLayout()
        Me.ToolbarPanel.SuspendLayout()
        Me.SecondTabPage.SuspendLayout()
        Me.SecondaryToolStrip.SuspendLayout()
        Me.SettingsTab.SuspendLayout()
        Me.MainToolStrip2.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        ' The form itself is suspended last and resumed last, so its own docking of the six
        ' top-level controls runs only after every nested container is finished.
        Me.SuspendLayout()
        '
        'RowContextMenu
        '
        Me.RowContextMenu.Name = "CMenuSites"
        ' OwnerItem and the button's DropDown property, set a few lines below, link the menu and
        ' the "More Options" button both ways. The menu then opens anchored under that button.
        Me.RowContextMenu.OwnerItem = Me.ExtraActionsButton
        ' The 61 by 4 size is that of a strip with no items; the menu has none at this point and
        ' sizes itself from whatever items it is given.
        Me.RowContextMenu.Size = New System.Drawing.Size(61, 4)
        '
        'ExtraActionsButton
        '
        Me.ExtraActionsButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        ' Assigning DropDown makes the button open RowContextMenu itself instead of a private
        ' drop-down. Items put into RowContextMenu therefore appear under this toolbar button.
        Me.ExtraActionsButton.DropDown = Me.RowContextMenu
        Me.ExtraActionsButton.Image = Global.My.Resources.Resources.View
        ' Pixels of this exact colour in the resource image are drawn transparent. Every toolbar
        ' image in this method uses Magenta the same way.
        Me.ExtraActionsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExtraActionsButton.Name = "tOcgj9cCwVIQhAcHBn"
        Me.ExtraActionsButton.Size = New System.Drawing.Size(87, 22)
        Me.ExtraActionsButton.Text = "More Options"
        '
        'SortDropDown
        '
        Me.SortDropDown.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        ' The same arrangement is repeated for the second toolbar. SortDropDown gets its own menu,
        ' TreeContextMenu, rather than sharing RowContextMenu.
        Me.SortDropDown.DropDown = Me.TreeContextMenu
        Me.SortDropDown.Image = Global.My.Resources.Resources.View
        Me.SortDropDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SortDropDown.Name = "dMpGxW3pT"
        Me.SortDropDown.Size = New System.Drawing.Size(87, 22)
        Me.SortDropDown.Text = "More Options"
        '
        'TreeContextMenu
        '
        Me.TreeContextMenu.Name = "CMenuSites"
        Me.TreeContextMenu.OwnerItem = Me.SortDropDown
        Me.TreeContextMenu.Size = New System.Drawing.Size(61, 4)
        '
        'PrimaryButton
        '
        Me.PrimaryButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrimaryButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        ' The form's client area is 664 high with 35 pixels of bottom padding, so docked content
        ' ends at 629. At y 633 and 23 high, the button ends at 656, inside that free strip.
        ' Anchored Bottom and Right, it keeps its 15-pixel gap to the right edge (800 + 75 = 875
        ' of 890) when the form is resized.
        Me.PrimaryButton.Location = New System.Drawing.Point(800, 633)
        Me.PrimaryButton.Name = "btnBrowse"
        Me.PrimaryButton.Size = New System.Drawing.Size(75, 23)
        ' Tab index 5 against the OK button's 4 puts OK before Cancel in the form-level tab order.
        Me.PrimaryButton.TabIndex = 5
        Me.PrimaryButton.Text = "Cancel"
        Me.PrimaryButton.UseVisualStyleBackColor = True
        '
        'IconList
        '
        Me.IconList.ImageStream = CType(resources.GetObject("UBawDXisHbDznlH5Oa.ImageStream"), System.Windows.Forms.ImageListStreamer)
        ' White pixels in these images are treated as transparent, unlike the toolbar images,
        ' which use Magenta.
        Me.IconList.TransparentColor = System.Drawing.Color.White
        Me.IconList.Images.SetKeyName(0, "")
        Me.IconList.Images.SetKeyName(1, "")
        Me.IconList.Images.SetKeyName(2, "")
        Me.IconList.Images.SetKeyName(3, "")
        '
        'SecondaryButton
        '
        Me.SecondaryButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SecondaryButton.DialogResult = System.Windows.Forms.DialogResult.OK
        ' The OK button ends at 719 + 75 = 794, leaving a 6-pixel gap before Cancel at 800. Both
        ' share the same anchor, so the gap holds at any width.
        Me.SecondaryButton.Location = New System.Drawing.Point(719, 633)
        Me.SecondaryButton.Name = "btnOK"
        Me.SecondaryButton.Size = New System.Drawing.Size(75, 23)
        Me.SecondaryButton.TabIndex = 4
        Me.SecondaryButton.Text = "OK"
        Me.SecondaryButton.UseVisualStyleBackColor = True
        '
        'MainTextBox
        '
        Me.MainTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' Anchored Top, Left and Right, this read-only box spans 87 to 672 at design width.
        ' Widening the form by some amount widens the box by the same amount, while the
        ' right-anchored controls starting at 678 shift right by it. The 6-pixel gap between them
        ' is kept.
        Me.MainTextBox.Location = New System.Drawing.Point(87, 4)
        Me.MainTextBox.Name = "BjVNg"
        Me.MainTextBox.ReadOnly = True
        Me.MainTextBox.Size = New System.Drawing.Size(585, 21)
        Me.MainTextBox.TabIndex = 1
        '
        'StatusLabel2
        '
        Me.StatusLabel2.AutoSize = True
        ' Arial 8.25 bold matches the other caption labels. The final Byte argument is the GDI
        ' character set passed to the Font constructor.
        Me.StatusLabel2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel2.Location = New System.Drawing.Point(3, 8)
        Me.StatusLabel2.Name = "Label10"
        Me.StatusLabel2.Size = New System.Drawing.Size(78, 13)
        Me.StatusLabel2.TabIndex = 0
        Me.StatusLabel2.Text = "Web Address"
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.SourceLink)
        Me.HeaderPanel.Controls.Add(Me.BrowseButton2)
        Me.HeaderPanel.Controls.Add(Me.NameTextBox)
        Me.HeaderPanel.Controls.Add(Me.CancelButton2)
        Me.HeaderPanel.Controls.Add(Me.RunButton)
        Me.HeaderPanel.Controls.Add(Me.FooterLabel)
        Me.HeaderPanel.Controls.Add(Me.NameTextBox2)
        Me.HeaderPanel.Controls.Add(Me.MainTextBox)
        Me.HeaderPanel.Controls.Add(Me.StatusLabel2)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPanel.Name = "pnlSiteSel"
        Me.HeaderPanel.Size = New System.Drawing.Size(886, 54)
        Me.HeaderPanel.TabIndex = 1
        '
        'SourceLink
        '
        Me.SourceLink.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceLink.AutoSize = True
        ' The link starts disabled, so it can't be clicked or focused. TabStop stays True, so it
        ' joins the tab order as soon as it is enabled.
        Me.SourceLink.Enabled = False
        Me.SourceLink.Location = New System.Drawing.Point(678, 32)
        Me.SourceLink.Name = "llItemSearch"
        Me.SourceLink.Size = New System.Drawing.Size(91, 13)
        Me.SourceLink.TabIndex = 13
        Me.SourceLink.TabStop = True
        Me.SourceLink.Text = "Advanced Search"
        '
        'BrowseButton2
        '
        Me.BrowseButton2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' The image-only button also starts disabled. Its 33-pixel width puts it from 639 to 672,
        ' between the keyword box ending at 633 and the link at 678.
        Me.BrowseButton2.Enabled = False
        Me.BrowseButton2.Image = Global.My.Resources.Resources.Search
        Me.BrowseButton2.Location = New System.Drawing.Point(639, 28)
        Me.BrowseButton2.Name = "btnItemSearch"
        Me.BrowseButton2.Size = New System.Drawing.Size(33, 23)
        Me.BrowseButton2.TabIndex = 12
        Me.BrowseButton2.UseVisualStyleBackColor = True
        '
        'NameTextBox
        '
        Me.NameTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' The grey italic "Search Keyword" below is the box's real Text, not a cue banner. Code
        ' reading NameTextBox.Text gets that phrase until something replaces it.
        Me.NameTextBox.Enabled = False
        Me.NameTextBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameTextBox.ForeColor = System.Drawing.Color.Gray
        Me.NameTextBox.Location = New System.Drawing.Point(463, 29)
        Me.NameTextBox.Name = "txtItemKeyword"
        Me.NameTextBox.Size = New System.Drawing.Size(170, 21)
        Me.NameTextBox.TabIndex = 11
        Me.NameTextBox.Text = "Search Keyword"
        '
        'CancelButton2
        '
        Me.CancelButton2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' At 108 by 44 and starting at y 5, this button spans both 25-pixel rows of the 54-pixel
        ' panel. ImageBeforeText with MiddleLeft puts the add icon at the left, followed by the
        ' caption.
        Me.CancelButton2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelButton2.Image = Global.My.Resources.Resources.AddIcon
        Me.CancelButton2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CancelButton2.Location = New System.Drawing.Point(775, 5)
        Me.CancelButton2.Name = "btnAddItem"
        Me.CancelButton2.Size = New System.Drawing.Size(108, 44)
        Me.CancelButton2.TabIndex = 8
        Me.CancelButton2.Text = "Add Item"
        Me.CancelButton2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CancelButton2.UseVisualStyleBackColor = True
        '
        'RunButton
        '
        Me.RunButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' RunButton sits at 424, 6 pixels after NameTextBox2 ends (87 + 331 = 418). It is anchored
        ' Top and Right, while the text box also stretches right, so the gap stays the same on
        ' resize.
        Me.RunButton.Image = Global.My.Resources.Resources.Arrow
        Me.RunButton.Location = New System.Drawing.Point(424, 28)
        Me.RunButton.Name = "btnSiteResolve"
        Me.RunButton.Size = New System.Drawing.Size(33, 23)
        Me.RunButton.TabIndex = 7
        Me.RunButton.UseVisualStyleBackColor = True
        '
        'FooterLabel
        '
        Me.FooterLabel.AutoSize = True
        ' This caption labels the editable address box on the second row; its y of 33 lines it up
        ' with that box's text at y 29.
        Me.FooterLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FooterLabel.Location = New System.Drawing.Point(4, 33)
        Me.FooterLabel.Name = "cbScope"
        Me.FooterLabel.Size = New System.Drawing.Size(45, 13)
        Me.FooterLabel.TabIndex = 5
        Me.FooterLabel.Text = "Subsite‎"
        '
        'NameTextBox2
        '
        Me.NameTextBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' The only editable box in HeaderPanel; its tab index 6 is followed by RunButton at 7, so
        ' Tab moves from the address straight to the arrow button.
        Me.NameTextBox2.Location = New System.Drawing.Point(87, 29)
        Me.NameTextBox2.Name = "txtSiteURL"
        Me.NameTextBox2.Size = New System.Drawing.Size(331, 21)
        Me.NameTextBox2.TabIndex = 6
        '
        'TitleLabel
        '
        Me.TitleLabel.BackColor = System.Drawing.SystemColors.Control
        ' Docked Fill inside SidePanel, whose padding is 4, 4, 4, 2. This gives the label 890 - 8
        ' = 882 by 38 - 6 = 32 pixels. Its text is read from the form's resource file, not written
        ' here.
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TitleLabel.Location = New System.Drawing.Point(4, 4)
        Me.TitleLabel.Name = "Label4"
        Me.TitleLabel.Size = New System.Drawing.Size(882, 32)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = resources.GetString("Label4.Text")
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.OuterSplitContainer)
        Me.ContentPanel.Controls.Add(Me.FooterPanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ContentPanel.Location = New System.Drawing.Point(0, 38)
        Me.ContentPanel.Name = "Panel3"
        ' A 4-pixel right padding leaves 890 - 4 = 886 pixels of width for both children, which is
        ' why they are 886 wide.
        Me.ContentPanel.Padding = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.ContentPanel.Size = New System.Drawing.Size(890, 294)
        Me.ContentPanel.TabIndex = 1
        '
        'OuterSplitContainer
        '
        Me.OuterSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OuterSplitContainer.Location = New System.Drawing.Point(0, 54)
        Me.OuterSplitContainer.Name = "HD7MvS"
        '
        'OuterSplitContainer.Panel1
        '
        Me.OuterSplitContainer.Panel1.Controls.Add(Me.PrimaryTree)
        ' With 2 pixels of left and bottom padding, the Fill-docked tree lands at (2, 0). It gets
        ' 249 - 2 = 247 by 240 - 2 = 238 pixels, as its Size below records.
        Me.OuterSplitContainer.Panel1.Padding = New System.Windows.Forms.Padding(2, 0, 0, 2)
        '
        'OuterSplitContainer.Panel2
        '
        Me.OuterSplitContainer.Panel2.Controls.Add(Me.MainTabControl)
        Me.OuterSplitContainer.Size = New System.Drawing.Size(886, 240)
        ' With the default 4-pixel splitter, Panel2 gets 886 - 249 - 4 = 633 pixels, the width
        ' recorded for MainTabControl. The value is held until EndInit, then checked against the
        ' final 886-pixel width.
        Me.OuterSplitContainer.SplitterDistance = 249
        Me.OuterSplitContainer.TabIndex = 6
        '
        'PrimaryTree
        '
        Me.PrimaryTree.Dock = System.Windows.Forms.DockStyle.Fill
        ' The four FolderTreeView instances in this method receive identical settings except for
        ' Dock, Location, Size, TabIndex, Visible and the list named by tabSelection.
        Me.PrimaryTree.FullRowSelect = False
        Me.PrimaryTree.MyEnum = Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Folder
        Me.PrimaryTree.HideSelection = False
        Me.PrimaryTree.ImageIndex = 0
        Me.PrimaryTree.LazyLoad = False
        Me.PrimaryTree.Location = New System.Drawing.Point(2, 0)
        Me.PrimaryTree.Name = "tyRM5lcurW6JsePoQA"
        ' ObjectModelOption, QueryString, SearchContext and WebServiceProxy are left as Nothing on
        ' every tree here. This method gives none of them a value.
        Me.PrimaryTree.ObjectModelOption = Nothing
        Me.PrimaryTree.QueryString = Nothing
        Me.PrimaryTree.SearchContext = Nothing
        Me.PrimaryTree.SearchType = Pelvera.SharePoint.Remoting.Search.SearchServiceType.SearchService
        Me.PrimaryTree.SelectedImageIndex = 0
        Me.PrimaryTree.ShowIcons = True
        Me.PrimaryTree.ShowLines = False
        Me.PrimaryTree.Size = New System.Drawing.Size(247, 238)
        Me.PrimaryTree.Sorted = True
        ' tabSelection joins this tree to ContentView, the list on the first tab to its right.
        ' Each other tree is likewise joined to the list in its own section.
        Me.PrimaryTree.tabSelection = Me.ContentView
        Me.PrimaryTree.TabIndex = 0
        Me.PrimaryTree.UseSearchService = True
        Me.PrimaryTree.WebId = New System.Guid("00000000-0000-0000-0000-000000000000")
        Me.PrimaryTree.WebServiceProxy = Nothing
        '
        'ContentView
        '
        Me.ContentView.Dock = System.Windows.Forms.DockStyle.Fill
        ' All four ItemListView instances start with the same FilterColumnIndex of -1, the same
        ' FilterText, and a results message enabled.
        Me.ContentView.FilterColumnIndex = -1
        Me.ContentView.FilterText = ""
        Me.ContentView.HideSelection = False
        Me.ContentView.Location = New System.Drawing.Point(0, 27)
        Me.ContentView.Name = "jKDvdYr"
        Me.ContentView.ShowingResultsMessage = True
        Me.ContentView.Size = New System.Drawing.Size(623, 185)
        Me.ContentView.TabIndex = 10
        Me.ContentView.UseCompatibleStateImageBehavior = False
        ' Details view shows one row per item with column headers. No columns are added to these
        ' list views in this method.
        Me.ContentView.View = System.Windows.Forms.View.Details
        '
        'MainTabControl
        '
        Me.MainTabControl.Controls.Add(Me.GeneralTabPage)
        Me.MainTabControl.Controls.Add(Me.ThirdTabPage)
        Me.MainTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTabControl.Location = New System.Drawing.Point(0, 0)
        Me.MainTabControl.Name = "tabSelection"
        Me.MainTabControl.SelectedIndex = 0
        Me.MainTabControl.Size = New System.Drawing.Size(633, 240)
        Me.MainTabControl.TabIndex = 0
        '
        'GeneralTabPage
        '
        Me.GeneralTabPage.Controls.Add(Me.ContentView)
        Me.GeneralTabPage.Controls.Add(Me.BottomToolStrip)
        Me.GeneralTabPage.Location = New System.Drawing.Point(4, 22)
        Me.GeneralTabPage.Name = "TabList"
        Me.GeneralTabPage.Padding = New System.Windows.Forms.Padding(0, 2, 2, 2)
        Me.GeneralTabPage.Size = New System.Drawing.Size(625, 214)
        Me.GeneralTabPage.TabIndex = 0
        Me.GeneralTabPage.Tag = "Lists"
        Me.GeneralTabPage.Text = "Site Content"
        Me.GeneralTabPage.UseVisualStyleBackColor = True
        '
        'BottomToolStrip
        '
        Me.BottomToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ' Right-aligned items are laid out from the right edge in collection order, so the first
        ' one listed is rightmost. Read left to right, the strip shows "Location:" at the left,
        ' then the Location drop-down, Up, a separator, Refresh, More Options and Filters at the
        ' far right.
        Me.BottomToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FilterDropDown, Me.ExtraActionsButton, Me.ToolbarNewButton, Me.MenuSeparator, Me.StatusToolLabel, Me.ToolbarOpenButton, Me.HistoryDropDown})
        Me.BottomToolStrip.Location = New System.Drawing.Point(0, 2)
        Me.BottomToolStrip.Name = "cListView2"
        Me.BottomToolStrip.Size = New System.Drawing.Size(623, 25)
        Me.BottomToolStrip.TabIndex = 9
        Me.BottomToolStrip.Text = "ToolStrip1"
        '
        'FilterDropDown
        '
        Me.FilterDropDown.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        ' The Filters drop-down holds three entries: "Folders", "Files" and "Set as default".
        Me.FilterDropDown.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenuItem, Me.EditMenuItem, Me.ViewMenuItem})
        Me.FilterDropDown.Image = Global.My.Resources.Resources.Filter
        Me.FilterDropDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.FilterDropDown.Name = "dDOSjcEFb3rZkWvNvcu"
        Me.FilterDropDown.Size = New System.Drawing.Size(62, 22)
        Me.FilterDropDown.Text = "Filters"
        '
        'FileMenuItem
        '
        Me.FileMenuItem.CheckOnClick = True
        Me.FileMenuItem.Name = "KmjHYOkR5T3A0YKzyT"
        Me.FileMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.FileMenuItem.Text = "Folders"
        '
        'EditMenuItem
        '
        Me.EditMenuItem.Name = "pCcF6M29g"
        Me.EditMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.EditMenuItem.Text = "Files"
        '
        'ViewMenuItem
        '
        Me.ViewMenuItem.Checked = True
        Me.ViewMenuItem.CheckOnClick = True
        Me.ViewMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ViewMenuItem.Name = "kWSMCgcYQog65K6ucI"
        Me.ViewMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ViewMenuItem.Text = "Set as default"
        '
        'ToolbarNewButton
        '
        Me.ToolbarNewButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolbarNewButton.Image = Global.My.Resources.Resources.Refresh
        Me.ToolbarNewButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolbarNewButton.Name = "BtnRefresh"
        Me.ToolbarNewButton.Size = New System.Drawing.Size(66, 22)
        Me.ToolbarNewButton.Text = "Refresh"
        '
        'MenuSeparator
        '
        Me.MenuSeparator.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.MenuSeparator.Name = "ToolStripSeparator2"
        Me.MenuSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'StatusToolLabel
        '
        Me.StatusToolLabel.Name = "ToolStripLabel2"
        Me.StatusToolLabel.Size = New System.Drawing.Size(69, 22)
        Me.StatusToolLabel.Text = "Location:"
        '
        'ToolbarOpenButton
        '
        Me.ToolbarOpenButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolbarOpenButton.Image = Global.My.Resources.Resources.UpFolder
        Me.ToolbarOpenButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolbarOpenButton.Name = "objUpFolder"
        Me.ToolbarOpenButton.Size = New System.Drawing.Size(42, 22)
        Me.ToolbarOpenButton.Text = "Up"
        '
        'HistoryDropDown
        '
        Me.HistoryDropDown.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.HistoryDropDown.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpMenuItem, Me.ExitMenuItem})
        Me.HistoryDropDown.Image = Global.My.Resources.Resources.Home
        Me.HistoryDropDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HistoryDropDown.Name = "dDSl6fWJrEAfjOmTZsj"
        Me.HistoryDropDown.Size = New System.Drawing.Size(69, 22)
        Me.HistoryDropDown.Text = "Location"
        '
        'HelpMenuItem
        '
        Me.HelpMenuItem.Enabled = False
        Me.HelpMenuItem.Name = "lblCurrentWeb"
        Me.HelpMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.HelpMenuItem.Text = "Current Subsite"
        '
        'ExitMenuItem
        '
        Me.ExitMenuItem.Enabled = False
        Me.ExitMenuItem.Name = "btbRootWeb"
        Me.ExitMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.ExitMenuItem.Text = "Root Subsite"
        '
        'ThirdTabPage
        '
        Me.ThirdTabPage.Controls.Add(Me.StatusToolStrip)
        Me.ThirdTabPage.Controls.Add(Me.ItemsView)
        Me.ThirdTabPage.Controls.Add(Me.OptionsPanel)
        Me.ThirdTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ThirdTabPage.Name = "TabSearch"
        Me.ThirdTabPage.Size = New System.Drawing.Size(625, 214)
        Me.ThirdTabPage.TabIndex = 1
        Me.ThirdTabPage.Text = "Search"
        Me.ThirdTabPage.UseVisualStyleBackColor = True
        '
        'StatusToolStrip
        '
        Me.StatusToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ' By the right-aligned ordering rule, Next is rightmost, then the zero-width label, the
        ' keyword box and Back. "or" stays at the left. Read left to right: "or", then Back, the
        ' box, the label and Next.
        Me.StatusToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolbarHelpButton, Me.VersionLabel, Me.FilterTextBox, Me.ApplyButton, Me.NavigationLabel})
        Me.StatusToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.StatusToolStrip.Name = "cListView"
        Me.StatusToolStrip.Size = New System.Drawing.Size(625, 25)
        Me.StatusToolStrip.TabIndex = 6
        Me.StatusToolStrip.Text = "ToolStrip1"
        '
        'ToolbarHelpButton
        '
        Me.ToolbarHelpButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        ' Next, the keyword box and Back all start disabled, so this strip shows only inactive
        ' controls and the "or" text until they are enabled.
        Me.ToolbarHelpButton.Enabled = False
        Me.ToolbarHelpButton.Image = Global.My.Resources.Resources._Next
        Me.ToolbarHelpButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolbarHelpButton.Name = "bAsLjwtoO"
        Me.ToolbarHelpButton.Size = New System.Drawing.Size(51, 22)
        Me.ToolbarHelpButton.Text = "Next"
        ' TextBeforeImage puts the word to the left of the forward arrow, mirroring Back, which
        ' keeps the default image-before-text order.
        Me.ToolbarHelpButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'VersionLabel
        '
        Me.VersionLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.VersionLabel.Name = "dq7dkZ3H"
        ' The label has no text, so it is 0 pixels wide. ToolStripLabel sizes itself from its
        ' text, so it takes room only once text is assigned.
        Me.VersionLabel.Size = New System.Drawing.Size(0, 22)
        '
        'FilterTextBox
        '
        Me.FilterTextBox.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        ' AutoSize is turned off so the box keeps exactly 75 by 25 instead of resizing itself to
        ' its font.
        Me.FilterTextBox.AutoSize = False
        Me.FilterTextBox.Enabled = False
        Me.FilterTextBox.Name = "tbSearchKeyword"
        Me.FilterTextBox.Size = New System.Drawing.Size(75, 25)
        '
        'ApplyButton
        '
        Me.ApplyButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ApplyButton.Enabled = False
        Me.ApplyButton.Image = Global.My.Resources.Resources.Previous
        Me.ApplyButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ApplyButton.Name = "DwCvkdSq64"
        Me.ApplyButton.Size = New System.Drawing.Size(52, 22)
        Me.ApplyButton.Text = "Back"
        '
        'NavigationLabel
        '
        Me.NavigationLabel.Name = "ToolStripLabel1"
        Me.NavigationLabel.Size = New System.Drawing.Size(13, 22)
        Me.NavigationLabel.Text = "or"
        '
        'ItemsView
        '
        Me.ItemsView.Dock = System.Windows.Forms.DockStyle.Bottom
        ' The search results list is bottom-docked rather than filled, so its height stays 191 and
        ' only its width follows the page.
        Me.ItemsView.FilterColumnIndex = -1
        Me.ItemsView.FilterText = ""
        Me.ItemsView.HideSelection = False
        Me.ItemsView.Location = New System.Drawing.Point(0, 23)
        Me.ItemsView.Name = "lC58UqFLpcTXocMcpDI"
        Me.ItemsView.ShowingResultsMessage = True
        Me.ItemsView.Size = New System.Drawing.Size(625, 191)
        Me.ItemsView.TabIndex = 0
        Me.ItemsView.UseCompatibleStateImageBehavior = False
        Me.ItemsView.View = System.Windows.Forms.View.Details
        '
        'OptionsPanel
        '
        Me.OptionsPanel.FullRowSelect = False
        Me.OptionsPanel.MyEnum = Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Folder
        Me.OptionsPanel.HideSelection = False
        Me.OptionsPanel.ImageIndex = 0
        Me.OptionsPanel.LazyLoad = False
        ' This tree is placed at (0, 28) with a fixed 142 by 178 size and no Dock. Resizing the
        ' page does not move or resize it.
        Me.OptionsPanel.Location = New System.Drawing.Point(0, 28)
        Me.OptionsPanel.Name = "VGPTHCd1Zj9XAo5mc4e"
        Me.OptionsPanel.ObjectModelOption = Nothing
        Me.OptionsPanel.QueryString = Nothing
        Me.OptionsPanel.SearchContext = Nothing
        Me.OptionsPanel.SearchType = Pelvera.SharePoint.Remoting.Search.SearchServiceType.SearchService
        Me.OptionsPanel.SelectedImageIndex = 0
        Me.OptionsPanel.ShowIcons = True
        Me.OptionsPanel.ShowLines = False
        Me.OptionsPanel.Size = New System.Drawing.Size(142, 178)
        Me.OptionsPanel.Sorted = True
        ' This tree's tabSelection points at ItemsView, the results list on the same page.
        Me.OptionsPanel.tabSelection = Me.ItemsView
        Me.OptionsPanel.TabIndex = 11
        Me.OptionsPanel.UseSearchService = True
        Me.OptionsPanel.WebId = New System.Guid("00000000-0000-0000-0000-000000000000")
        Me.OptionsPanel.WebServiceProxy = Nothing
        Me.OptionsPanel.Visible = False
        '
        'FooterPanel
        '
        Me.FooterPanel.Controls.Add(Me.ValueTextBox)
        Me.FooterPanel.Controls.Add(Me.DestinationLink)
        Me.FooterPanel.Controls.Add(Me.CloseButton)
        Me.FooterPanel.Controls.Add(Me.ExtraButton)
        Me.FooterPanel.Controls.Add(Me.CaptionLabel)
        Me.FooterPanel.Controls.Add(Me.InputTextBox)
        Me.FooterPanel.Controls.Add(Me.SearchTextBox)
        Me.FooterPanel.Controls.Add(Me.InfoLabel)
        Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FooterPanel.Location = New System.Drawing.Point(0, 0)
        Me.FooterPanel.Name = "pnlSiteLocationHeader"
        Me.FooterPanel.Size = New System.Drawing.Size(886, 54)
        Me.FooterPanel.TabIndex = 0
        '
        'ValueTextBox
        '
        Me.ValueTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' Like NameTextBox, the grey italic hint below is the box's actual Text, and the box
        ' starts disabled.
        Me.ValueTextBox.Enabled = False
        Me.ValueTextBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValueTextBox.ForeColor = System.Drawing.Color.Gray
        Me.ValueTextBox.Location = New System.Drawing.Point(463, 29)
        Me.ValueTextBox.Name = "tbItemKeyword"
        Me.ValueTextBox.Size = New System.Drawing.Size(170, 21)
        Me.ValueTextBox.TabIndex = 9
        Me.ValueTextBox.Text = "Search Keyword"
        '
        'DestinationLink
        '
        Me.DestinationLink.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DestinationLink.AutoSize = True
        ' Disabled at start but kept in the tab order once enabled, like SourceLink.
        Me.DestinationLink.Enabled = False
        Me.DestinationLink.Location = New System.Drawing.Point(678, 33)
        Me.DestinationLink.Name = "llAdvItemSearch"
        Me.DestinationLink.Size = New System.Drawing.Size(91, 13)
        Me.DestinationLink.TabIndex = 14
        Me.DestinationLink.TabStop = True
        Me.DestinationLink.Text = "Advanced Search"
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        ' The search button starts disabled. At 33 wide from 639, it ends at 672, where the
        ' read-only box above also ends.
        Me.CloseButton.Enabled = False
        Me.CloseButton.Image = Global.My.Resources.Resources.Search
        Me.CloseButton.Location = New System.Drawing.Point(639, 27)
        Me.CloseButton.Name = "btnItemAdvSearch"
        Me.CloseButton.Size = New System.Drawing.Size(33, 23)
        Me.CloseButton.TabIndex = 10
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ExtraButton
        '
        Me.ExtraButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' This arrow button follows the editable box: 77 + 341 = 418, then a 6-pixel gap to 424.
        Me.ExtraButton.Image = Global.My.Resources.Resources.Arrow
        Me.ExtraButton.Location = New System.Drawing.Point(424, 26)
        Me.ExtraButton.Name = "btnItemSearch1"
        Me.ExtraButton.Size = New System.Drawing.Size(33, 23)
        Me.ExtraButton.TabIndex = 8
        Me.ExtraButton.UseVisualStyleBackColor = True
        '
        'CaptionLabel
        '
        Me.CaptionLabel.AutoSize = True
        Me.CaptionLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionLabel.Location = New System.Drawing.Point(4, 33)
        Me.CaptionLabel.Name = "lblSearchItemType"
        Me.CaptionLabel.Size = New System.Drawing.Size(45, 13)
        Me.CaptionLabel.TabIndex = 6
        Me.CaptionLabel.Text = "Subsite‎"
        '
        'InputTextBox
        '
        Me.InputTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' The editable search box stretches with the form because it is anchored Left and Right.
        ' It is the only editable box in FooterPanel.
        Me.InputTextBox.Location = New System.Drawing.Point(77, 28)
        Me.InputTextBox.Name = "tbSearchText"
        Me.InputTextBox.Size = New System.Drawing.Size(341, 21)
        Me.InputTextBox.TabIndex = 7
        '
        'SearchTextBox
        '
        Me.SearchTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' The read-only top box spans 77 to 672, 595 pixels, level with the right edge of the
        ' button below it.
        Me.SearchTextBox.Location = New System.Drawing.Point(77, 3)
        Me.SearchTextBox.Name = "q9CkgcnFM9C5Y9smn"
        Me.SearchTextBox.ReadOnly = True
        Me.SearchTextBox.Size = New System.Drawing.Size(595, 21)
        Me.SearchTextBox.TabIndex = 1
        '
        'InfoLabel
        '
        Me.InfoLabel.AutoSize = True
        Me.InfoLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InfoLabel.Location = New System.Drawing.Point(3, 7)
        Me.InfoLabel.Name = "lblSiteLocationHeader"
        Me.InfoLabel.Size = New System.Drawing.Size(49, 13)
        Me.InfoLabel.TabIndex = 0
        Me.InfoLabel.Text = "Filename"
        '
        'NameColumnHeader
        '
        Me.NameColumnHeader.DisplayIndex = 0
        Me.NameColumnHeader.Text = "Filename"
        Me.NameColumnHeader.Width = 294
        '
        'SidePanel
        '
        Me.SidePanel.Controls.Add(Me.TitleLabel)
        Me.SidePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SidePanel.Location = New System.Drawing.Point(0, 0)
        Me.SidePanel.Name = "q1SELBOV3vBbjTQJGdi"
        Me.SidePanel.Padding = New System.Windows.Forms.Padding(4, 4, 4, 2)
        Me.SidePanel.Size = New System.Drawing.Size(890, 38)
        Me.SidePanel.TabIndex = 0
        '
        'MainSplitter
        '
        Me.MainSplitter.Dock = System.Windows.Forms.DockStyle.Top
        ' The splitter sits at y 332, right below the title strip and content panel (38 + 294).
        ' Dragging it resizes the Top-docked panel it borders, but that panel must stay at least
        ' 100 pixels (MinSize) and the remaining area at least 150 (MinExtra).
        Me.MainSplitter.Location = New System.Drawing.Point(0, 332)
        Me.MainSplitter.MinExtra = 150
        Me.MainSplitter.MinSize = 100
        Me.MainSplitter.Name = "Splitter1"
        Me.MainSplitter.Size = New System.Drawing.Size(890, 3)
        Me.MainSplitter.TabIndex = 2
        ' TabStop False keeps the 3-pixel splitter out of keyboard focus.
        Me.MainSplitter.TabStop = False
        '
        'TreePanel
        '
        Me.TreePanel.Controls.Add(Me.InnerSplitContainer)
        Me.TreePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreePanel.Location = New System.Drawing.Point(0, 54)
        Me.TreePanel.Name = "Panel4"
        Me.TreePanel.Size = New System.Drawing.Size(886, 243)
        Me.TreePanel.TabIndex = 2
        '
        'InnerSplitContainer
        '
        Me.InnerSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InnerSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.InnerSplitContainer.Name = "oQw9pcBKA6V37ltFaR3"
        '
        'InnerSplitContainer.Panel1
        '
        Me.InnerSplitContainer.Panel1.Controls.Add(Me.SecondaryTree)
        ' The same 2-pixel left and bottom padding as in the upper split gives the tree 248 - 2 =
        ' 246 by 243 - 2 = 241 pixels.
        Me.InnerSplitContainer.Panel1.Padding = New System.Windows.Forms.Padding(2, 0, 0, 2)
        '
        'InnerSplitContainer.Panel2
        '
        Me.InnerSplitContainer.Panel2.Controls.Add(Me.DetailTabControl)
        Me.InnerSplitContainer.Size = New System.Drawing.Size(886, 243)
        ' With the 4-pixel splitter, the right panel gets 886 - 248 - 4 = 634 pixels, which is
        ' DetailTabControl's recorded width.
        Me.InnerSplitContainer.SplitterDistance = 248
        Me.InnerSplitContainer.TabIndex = 20
        '
        'SecondaryTree
        '
        Me.SecondaryTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SecondaryTree.FullRowSelect = False
        Me.SecondaryTree.MyEnum = Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Folder
        Me.SecondaryTree.HideSelection = False
        Me.SecondaryTree.ImageIndex = 0
        Me.SecondaryTree.LazyLoad = False
        Me.SecondaryTree.Location = New System.Drawing.Point(2, 0)
        Me.SecondaryTree.Name = "wncDQCi"
        Me.SecondaryTree.ObjectModelOption = Nothing
        Me.SecondaryTree.QueryString = Nothing
        Me.SecondaryTree.SearchContext = Nothing
        Me.SecondaryTree.SearchType = Pelvera.SharePoint.Remoting.Search.SearchServiceType.SearchService
        Me.SecondaryTree.SelectedImageIndex = 0
        Me.SecondaryTree.ShowIcons = True
        Me.SecondaryTree.ShowLines = False
        Me.SecondaryTree.Size = New System.Drawing.Size(246, 241)
        Me.SecondaryTree.Sorted = True
        ' SecondaryTree is joined to ItemList, the list on the lower area's "Site Content" tab.
        Me.SecondaryTree.tabSelection = Me.ItemList
        Me.SecondaryTree.TabIndex = 0
        Me.SecondaryTree.UseSearchService = True
        Me.SecondaryTree.WebId = New System.Guid("00000000-0000-0000-0000-000000000000")
        Me.SecondaryTree.WebServiceProxy = Nothing
        '
        'ItemList
        '
        Me.ItemList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemList.FilterColumnIndex = -1
        Me.ItemList.FilterText = ""
        Me.ItemList.HideSelection = False
        Me.ItemList.Location = New System.Drawing.Point(0, 27)
        Me.ItemList.Name = "kWSMCg17ujZ1fUZlgcmOJ"
        Me.ItemList.ShowingResultsMessage = True
        Me.ItemList.Size = New System.Drawing.Size(624, 188)
        Me.ItemList.TabIndex = 7
        Me.ItemList.UseCompatibleStateImageBehavior = False
        Me.ItemList.View = System.Windows.Forms.View.Details
        '
        'DetailTabControl
        '
        Me.DetailTabControl.Controls.Add(Me.FirstTabPage)
        Me.DetailTabControl.Controls.Add(Me.SecondTabPage)
        Me.DetailTabControl.Controls.Add(Me.SettingsTab)
        Me.DetailTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailTabControl.Location = New System.Drawing.Point(0, 0)
        Me.DetailTabControl.Name = "QyrFMItxa5EMMVWToJC"
        Me.DetailTabControl.SelectedIndex = 0
        Me.DetailTabControl.Size = New System.Drawing.Size(634, 243)
        Me.DetailTabControl.TabIndex = 0
        '
        'FirstTabPage
        '
        Me.FirstTabPage.Controls.Add(Me.ListPanel)
        ' Children of this page without their own Font inherit this one. The grid sets its own
        ' cell font through its default cell style.
        Me.FirstTabPage.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FirstTabPage.Location = New System.Drawing.Point(4, 22)
        Me.FirstTabPage.Name = "TabUserAccounts"
        Me.FirstTabPage.Size = New System.Drawing.Size(626, 217)
        Me.FirstTabPage.TabIndex = 0
        Me.FirstTabPage.Tag = "Lists"
        Me.FirstTabPage.Text = "User Accounts"
        Me.FirstTabPage.UseVisualStyleBackColor = True
        '
        'ListPanel
        '
        Me.ListPanel.Controls.Add(Me.GridView)
        Me.ListPanel.Controls.Add(Me.MainToolStrip)
        Me.ListPanel.Controls.Add(Me.ToolbarPanel)
        Me.ListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListPanel.Location = New System.Drawing.Point(0, 0)
        Me.ListPanel.Name = "SearchPanelUser"
        Me.ListPanel.Size = New System.Drawing.Size(626, 217)
        Me.ListPanel.TabIndex = 0
        '
        'GridView
        '
        Me.GridView.AllowUserToAddRows = False
        Me.GridView.AllowUserToDeleteRows = False
        Me.GridView.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        ' Every other row is drawn on WhiteSmoke. In the grid's style order, this takes precedence
        ' over RowsDefaultCellStyle but not over a row's or cell's own style.
        Me.GridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.GridView.BackgroundColor = System.Drawing.SystemColors.Window
        ' Header height follows the header text; with AutoSize the user can't drag it.
        Me.GridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        ' Columns appear in this order. Id comes first but is hidden, so the button column is the
        ' leftmost visible one. Six columns stay visible: Remove (40), Owner (default 100), Note
        ' (300), Version (300), Encoding (100) and Order (150). That totals 990 pixels in a
        ' 596-pixel grid, so the grid scrolls horizontally.
        Me.GridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.IdColumn, Me.RemoveButtonColumn, Me.OwnerColumn, Me.NoteColumn, Me.VersionColumn, Me.ChecksumColumn, Me.LengthColumn, Me.EncodingColumn, Me.ParentColumn, Me.OrderColumn, Me.GroupColumn, Me.ScopeColumn, Me.RatingColumn, Me.LocationColumn, Me.ReferenceColumn, Me.FormatColumn, Me.ChannelColumn, Me.RegionColumn, Me.LabelColumn})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        ' The 3, 2, 3, 2 padding applies to every cell whose column or row style does not set its
        ' own. In a 50-pixel row, 46 pixels remain for wrapped text.
        DataGridViewCellStyle2.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        ' The selection background is the menu bar colour rather than the highlight colour, and
        ' the selection text stays the normal control text colour.
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.MenuBar
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GridView.DefaultCellStyle = DataGridViewCellStyle2
        Me.GridView.Dock = System.Windows.Forms.DockStyle.Fill
        ' Editing can start only from code, and the grid and every column are also ReadOnly. Cells
        ' therefore can't be edited at all unless ReadOnly is cleared first.
        Me.GridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.GridView.GridColor = System.Drawing.SystemColors.Control
        Me.GridView.Location = New System.Drawing.Point(0, 25)
        ' With MultiSelect off and FullRowSelect below, at most one whole row is selected at a
        ' time, so SelectedRows holds at most one entry.
        Me.GridView.MultiSelect = False
        Me.GridView.Name = "Dh8iloGSZPSfgubppi4"
        Me.GridView.ReadOnly = True
        ' Row headers are hidden, so the leftmost visible cell in each row is the button column.
        Me.GridView.RowHeadersVisible = False
        Me.GridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        ' Top-left alignment with wrapping applies to all rows. Long text flows down inside the
        ' 50-pixel row instead of being cut off on one line.
        Me.GridView.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.GridView.RowTemplate.Height = 50
        Me.GridView.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GridView.Size = New System.Drawing.Size(596, 192)
        ' StandardTab makes Tab leave the grid for the next control instead of moving between
        ' cells.
        Me.GridView.StandardTab = True
        Me.GridView.TabIndex = 1
        '
        'MainToolStrip
        '
        Me.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ' "Include user accounts" is the left label but starts hidden. Of the two right-aligned
        ' buttons, "Select all" is rightmost and "De-select" sits to its left.
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripTitle, Me.ToolbarButton, Me.ToolbarActionButton})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "ToolStrip"
        ' System rendering draws this strip with the system look, unlike the other toolbars, which
        ' keep their default renderer.
        Me.MainToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MainToolStrip.Size = New System.Drawing.Size(596, 25)
        Me.MainToolStrip.TabIndex = 0
        Me.MainToolStrip.Text = "ToolStrip"
        '
        'ToolStripTitle
        '
        Me.ToolStripTitle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripTitle.Name = "tabPerasarkaras"
        Me.ToolStripTitle.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripTitle.Text = "Include user accounts"
        Me.ToolStripTitle.Visible = False
        '
        'ToolbarButton
        '
        Me.ToolbarButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        ' Unlike the other toolbar images, which come from My.Resources, these two images are read
        ' from the form's own resource file by entry name.
        Me.ToolbarButton.Image = CType(resources.GetObject("VKcTfrzwy6WxpgH.Image"), System.Drawing.Image)
        Me.ToolbarButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolbarButton.Name = "VKcTfrzwy6WxpgH"
        Me.ToolbarButton.Size = New System.Drawing.Size(87, 22)
        Me.ToolbarButton.Text = "Select all"
        '
        'ToolbarActionButton
        '
        Me.ToolbarActionButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolbarActionButton.Image = CType(resources.GetObject("t9yeIR1UJuxLCTQbok4.Image"), System.Drawing.Image)
        Me.ToolbarActionButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolbarActionButton.Name = "t9yeIR1UJuxLCTQbok4"
        Me.ToolbarActionButton.Size = New System.Drawing.Size(70, 22)
        Me.ToolbarActionButton.Text = "De-select"
        '
        'ToolbarPanel
        '
        Me.ToolbarPanel.Controls.Add(Me.btnAdd)
        Me.ToolbarPanel.Controls.Add(Me.CancelButton)
        Me.ToolbarPanel.Controls.Add(Me.BrowseButton)
        Me.ToolbarPanel.Controls.Add(Me.ApplyButton2)
        Me.ToolbarPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolbarPanel.Location = New System.Drawing.Point(596, 0)
        Me.ToolbarPanel.Name = "xbx35IaFG0bZy"
        Me.ToolbarPanel.Size = New System.Drawing.Size(30, 217)
        Me.ToolbarPanel.TabIndex = 2
        '
        'btnAdd
        '
        Me.btnAdd.Enabled = False
        Me.btnAdd.ImageIndex = 3
        ' ImageIndex 3 is resolved against IconList, so this button shows the fourth image in that
        ' stream.
        Me.btnAdd.ImageList = Me.IconList
        Me.btnAdd.Location = New System.Drawing.Point(5, 116)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(21, 24)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Enabled = False
        Me.CancelButton.ImageIndex = 2
        Me.CancelButton.ImageList = Me.IconList
        Me.CancelButton.Location = New System.Drawing.Point(5, 86)
        Me.CancelButton.Name = "v4xdpEph2On7f"
        Me.CancelButton.Size = New System.Drawing.Size(21, 24)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'BrowseButton
        '
        Me.BrowseButton.Enabled = False
        Me.BrowseButton.ImageIndex = 1
        Me.BrowseButton.ImageList = Me.IconList
        Me.BrowseButton.Location = New System.Drawing.Point(5, 56)
        Me.BrowseButton.Name = "RmILEJpPv4rQQSLuzKf"
        Me.BrowseButton.Size = New System.Drawing.Size(21, 24)
        Me.BrowseButton.TabIndex = 1
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'ApplyButton2
        '
        Me.ApplyButton2.Enabled = False
        Me.ApplyButton2.ImageIndex = 0
        Me.ApplyButton2.ImageList = Me.IconList
        Me.ApplyButton2.Location = New System.Drawing.Point(5, 26)
        Me.ApplyButton2.Name = "HpWmGopWOhVnAD2GSaN"
        Me.ApplyButton2.Size = New System.Drawing.Size(21, 24)
        Me.ApplyButton2.TabIndex = 0
        Me.ApplyButton2.UseVisualStyleBackColor = True
        '
        'SecondTabPage
        '
        Me.SecondTabPage.Controls.Add(Me.ItemList)
        Me.SecondTabPage.Controls.Add(Me.SecondaryToolStrip)
        Me.SecondTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SecondTabPage.Name = "TabSearch1"
        Me.SecondTabPage.Padding = New System.Windows.Forms.Padding(0, 2, 2, 2)
        Me.SecondTabPage.Size = New System.Drawing.Size(626, 217)
        Me.SecondTabPage.TabIndex = 1
        Me.SecondTabPage.Tag = "Lists"
        Me.SecondTabPage.Text = "Site Content"
        Me.SecondTabPage.UseVisualStyleBackColor = True
        '
        'SecondaryToolStrip
        '
        Me.SecondaryToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ' This strip repeats BottomToolStrip's layout item for item. SortDropDown takes the place
        ' of ExtraActionsButton, so its right-to-left order is Filters, More Options, Refresh,
        ' separator, Up and Location, with "Location:" at the left.
        Me.SecondaryToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LanguageDropDown, Me.SortDropDown, Me.ToolbarCopyButton, Me.ToolbarSeparator, Me.ToolbarLabel, Me.ToolbarPasteButton, Me.ViewDropDown})
        Me.SecondaryToolStrip.Location = New System.Drawing.Point(0, 2)
        Me.SecondaryToolStrip.Name = "xk0gAgOFNEgp41yhQ2S"
        Me.SecondaryToolStrip.Size = New System.Drawing.Size(624, 25)
        Me.SecondaryToolStrip.TabIndex = 9
        Me.SecondaryToolStrip.Text = "ToolStrip1"
        '
        'LanguageDropDown
        '
        Me.LanguageDropDown.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        ' A second Filters drop-down with the same three entries as the upper one. "Folders"
        ' toggles on click, and "Set as default" starts checked.
        Me.LanguageDropDown.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsMenuItem, Me.AboutMenuItem, Me.ToolsMenuItem})
        Me.LanguageDropDown.Image = Global.My.Resources.Resources.Filter
        Me.LanguageDropDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.LanguageDropDown.Name = "n0nm5fVeQB8RvigwNyD"
        Me.LanguageDropDown.Size = New System.Drawing.Size(62, 22)
        Me.LanguageDropDown.Text = "Filters"
        '
        'OptionsMenuItem
        '
        Me.OptionsMenuItem.CheckOnClick = True
        Me.OptionsMenuItem.Name = "BWowN4"
        Me.OptionsMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.OptionsMenuItem.Text = "Folders"
        '
        'AboutMenuItem
        '
        Me.AboutMenuItem.Name = "uIEXpePbCXLbBAGMVt"
        Me.AboutMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.AboutMenuItem.Text = "Files"
        '
        'ToolsMenuItem
        '
        Me.ToolsMenuItem.Checked = True
        Me.ToolsMenuItem.CheckOnClick = True
        Me.ToolsMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolsMenuItem.Name = "rgeZN4"
        Me.ToolsMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ToolsMenuItem.Text = "Set as default"
        '
        'ToolbarCopyButton
        '
        Me.ToolbarCopyButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolbarCopyButton.Image = Global.My.Resources.Resources.Refresh
        Me.ToolbarCopyButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolbarCopyButton.Name = "nuirbOQ8k2ueOpK4va7"
        Me.ToolbarCopyButton.Size = New System.Drawing.Size(66, 22)
        Me.ToolbarCopyButton.Text = "Refresh"
        '
        'ToolbarSeparator
        '
        Me.ToolbarSeparator.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolbarSeparator.Name = "eLl2iaghGFrjF"
        Me.ToolbarSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'ToolbarLabel
        '
        Me.ToolbarLabel.Name = "yP8ntGO1k7vHaL09325"
        Me.ToolbarLabel.Size = New System.Drawing.Size(69, 22)
        Me.ToolbarLabel.Text = "Location:"
        '
        'ToolbarPasteButton
        '
        Me.ToolbarPasteButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolbarPasteButton.Image = Global.My.Resources.Resources.UpFolder
        Me.ToolbarPasteButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolbarPasteButton.Name = "MWBTm6FQkFE"
        Me.ToolbarPasteButton.Size = New System.Drawing.Size(42, 22)
        Me.ToolbarPasteButton.Text = "Up"
        '
        'ViewDropDown
        '
        Me.ViewDropDown.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ViewDropDown.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WindowMenuItem, Me.HelpTopicMenuItem})
        Me.ViewDropDown.Image = Global.My.Resources.Resources.Home
        Me.ViewDropDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ViewDropDown.Name = "Mbm3ViBvxH8"
        Me.ViewDropDown.Size = New System.Drawing.Size(69, 22)
        Me.ViewDropDown.Text = "Location"
        '
        'WindowMenuItem
        '
        Me.WindowMenuItem.Enabled = False
        Me.WindowMenuItem.Name = "I1UId9zYc31"
        Me.WindowMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.WindowMenuItem.Text = "Current Subsite"
        '
        'HelpTopicMenuItem
        '
        Me.HelpTopicMenuItem.Enabled = False
        Me.HelpTopicMenuItem.Name = "YEYYKmVEP5TULG"
        Me.HelpTopicMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.HelpTopicMenuItem.Text = "Root Subsite"
        '
        'SettingsTab
        '
        Me.SettingsTab.Controls.Add(Me.SourceView)
        ' SourceView is added first so MainToolStrip2 docks first at the top. The list then fills
        ' from y 25 at 217 - 25 = 192 high. The tree added last is not docked.
        Me.SettingsTab.Controls.Add(Me.MainToolStrip2)
        Me.SettingsTab.Controls.Add(Me.DetailsPanel)
        Me.SettingsTab.Location = New System.Drawing.Point(4, 22)
        Me.SettingsTab.Name = "TabService"
        Me.SettingsTab.Size = New System.Drawing.Size(626, 217)
        Me.SettingsTab.TabIndex = 2
        Me.SettingsTab.Text = "Search"
        Me.SettingsTab.UseVisualStyleBackColor = True
        '
        'SourceView
        '
        Me.SourceView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceView.FilterColumnIndex = -1
        Me.SourceView.FilterText = ""
        Me.SourceView.HideSelection = False
        Me.SourceView.Location = New System.Drawing.Point(0, 25)
        Me.SourceView.Name = "BrowseForFolderDialog1"
        Me.SourceView.ShowingResultsMessage = True
        Me.SourceView.Size = New System.Drawing.Size(626, 192)
        Me.SourceView.TabIndex = 4
        Me.SourceView.UseCompatibleStateImageBehavior = False
        Me.SourceView.View = System.Windows.Forms.View.Details
        '
        'MainToolStrip2
        '
        Me.MainToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ' Same layout as the upper Search toolbar. Next is rightmost, then an empty label, a
        ' keyword box and Back, with "or" at the left, and the first four start disabled.
        Me.MainToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportButton, Me.StatusLabel, Me.SecondaryFilterBox, Me.ClearButton, Me.CountLabel})
        Me.MainToolStrip2.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip2.Name = "tlsServiceSearchSec"
        Me.MainToolStrip2.Size = New System.Drawing.Size(626, 25)
        Me.MainToolStrip2.TabIndex = 6
        Me.MainToolStrip2.Text = "ToolStrip1"
        '
        'ExportButton
        '
        Me.ExportButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ExportButton.Enabled = False
        Me.ExportButton.Image = Global.My.Resources.Resources._Next
        Me.ExportButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExportButton.Name = "WH2mPoSNVHRRGJf"
        Me.ExportButton.Size = New System.Drawing.Size(51, 22)
        Me.ExportButton.Text = "Next"
        Me.ExportButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'StatusLabel
        '
        Me.StatusLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.StatusLabel.Name = "n6jg2"
        Me.StatusLabel.Size = New System.Drawing.Size(0, 22)
        '
        'SecondaryFilterBox
        '
        Me.SecondaryFilterBox.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SecondaryFilterBox.AutoSize = False
        Me.SecondaryFilterBox.Enabled = False
        Me.SecondaryFilterBox.Name = "ilGEnMtxcxjbiWi"
        Me.SecondaryFilterBox.Size = New System.Drawing.Size(75, 25)
        '
        'ClearButton
        '
        Me.ClearButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ClearButton.Enabled = False
        Me.ClearButton.Image = Global.My.Resources.Resources.Previous
        Me.ClearButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ClearButton.Name = "QqPFhowmBH"
        Me.ClearButton.Size = New System.Drawing.Size(52, 22)
        Me.ClearButton.Text = "Back"
        '
        'CountLabel
        '
        Me.CountLabel.Name = "CWenZag34FgFo"
        Me.CountLabel.Size = New System.Drawing.Size(13, 22)
        Me.CountLabel.Text = "or"
        '
        'DetailsPanel
        '
        Me.DetailsPanel.FullRowSelect = False
        Me.DetailsPanel.MyEnum = Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Folder
        Me.DetailsPanel.HideSelection = False
        Me.DetailsPanel.ImageIndex = 0
        Me.DetailsPanel.LazyLoad = False
        Me.DetailsPanel.Location = New System.Drawing.Point(0, 28)
        ' The tree's Name comes from a call instead of a literal. Name is the key that
        ' Controls.Find and the string indexer of a Controls collection match on, so those lookups
        ' depend on what DetailsTreeName returns.
        Me.DetailsPanel.Name = Resources2.Strings2.DetailsTreeName()
        Me.DetailsPanel.ObjectModelOption = Nothing
        Me.DetailsPanel.QueryString = Nothing
        Me.DetailsPanel.SearchContext = Nothing
        Me.DetailsPanel.SearchType = Pelvera.SharePoint.Remoting.Search.SearchServiceType.SearchService
        Me.DetailsPanel.SelectedImageIndex = 0
        Me.DetailsPanel.ShowIcons = True
        Me.DetailsPanel.ShowLines = False
        Me.DetailsPanel.Size = New System.Drawing.Size(142, 188)
        Me.DetailsPanel.Sorted = True
        ' This hidden tree is joined to SourceView, the list on the same lower Search page.
        Me.DetailsPanel.tabSelection = Me.SourceView
        Me.DetailsPanel.TabIndex = 5
        Me.DetailsPanel.UseSearchService = True
        Me.DetailsPanel.WebId = New System.Guid("00000000-0000-0000-0000-000000000000")
        Me.DetailsPanel.WebServiceProxy = Nothing
        Me.DetailsPanel.Visible = False
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.TreePanel)
        Me.DetailPanel.Controls.Add(Me.HeaderPanel)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(0, 332)
        ' Like DetailsPanel, this panel's Name is produced at run time by a Resources2.Strings2
        ' call.
        Me.DetailPanel.Name = Resources2.Strings2.DetailPanelName()
        Me.DetailPanel.Padding = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.DetailPanel.Size = New System.Drawing.Size(890, 297)
        Me.DetailPanel.TabIndex = 3
        '
        'NameColumn
        '
        Me.NameColumn.DisplayIndex = 0
        Me.NameColumn.Text = "Filename"
        Me.NameColumn.Width = 317
        '
        'SizeColumn2
        '
        Me.SizeColumn2.Text = "Filename"
        Me.SizeColumn2.Width = 367
        '
        'SizeColumnHeader
        '
        Me.SizeColumnHeader.DisplayIndex = 0
        Me.SizeColumnHeader.Text = "Filename"
        Me.SizeColumnHeader.Width = 200
        '
        'SelectColumn
        '
        Me.SelectColumn.DataPropertyName = Resources2.Strings2.DataColumnKey()
        Me.SelectColumn.HeaderText = Resources2.Strings2.DataColumnKey()
        Me.SelectColumn.Name = Resources2.Strings2.GetNameColumnName()
        Me.SelectColumn.ReadOnly = True
        ' With Programmatic sorting, clicking the header sorts nothing by itself. Code must call
        ' Sort and set the glyph.
        Me.SelectColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.SelectColumn.Visible = False
        '
        'NumberColumn
        '
        Me.NumberColumn.DataPropertyName = Resources2.Strings2.NumberField()
        Me.NumberColumn.HeaderText = Resources2.Strings2.NumberField()
        Me.NumberColumn.Name = Resources2.Strings2.NumberColumnName()
        Me.NumberColumn.ReadOnly = True
        ' NotSortable removes the sort glyph and ignores header clicks for sorting.
        Me.NumberColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NumberColumn.Width = 300
        '
        'TitleColumn
        '
        Me.TitleColumn.DataPropertyName = Resources2.Strings2.TitleField()
        Me.TitleColumn.HeaderText = Resources2.Strings2.TitleField()
        Me.TitleColumn.Name = Resources2.Strings2.TitleColumnName()
        Me.TitleColumn.ReadOnly = True
        Me.TitleColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TitleColumn.Width = 300
        '
        'UrlColumn
        '
        Me.UrlColumn.DataPropertyName = Resources2.Strings2.UrlField()
        Me.UrlColumn.HeaderText = Resources2.Strings2.UrlField()
        Me.UrlColumn.Name = Resources2.Strings2.UrlColumnName()
        Me.UrlColumn.ReadOnly = True
        Me.UrlColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UrlColumn.Width = 300
        '
        'StatusColumn
        '
        Me.StatusColumn.DataPropertyName = Resources2.Strings2.StatusField()
        Me.StatusColumn.HeaderText = Resources2.Strings2.StatusField()
        Me.StatusColumn.Name = Resources2.Strings2.StatusColumnName()
        Me.StatusColumn.ReadOnly = True
        ' A hidden column stays in Columns and still binds through DataPropertyName. Its cell
        ' values remain readable from code even though nothing shows on screen.
        Me.StatusColumn.Visible = False
        '
        'PriorityColumn
        '
        Me.PriorityColumn.DataPropertyName = Resources2.Strings2.PriorityField()
        Me.PriorityColumn.HeaderText = Resources2.Strings2.PriorityField()
        Me.PriorityColumn.Name = Resources2.Strings2.PriorityColumnName()
        Me.PriorityColumn.ReadOnly = True
        Me.PriorityColumn.Visible = False
        '
        'CategoryColumn
        '
        Me.CategoryColumn.DataPropertyName = Resources2.Strings2.CategoryField()
        Me.CategoryColumn.HeaderText = Resources2.Strings2.CategoryField()
        Me.CategoryColumn.Name = Resources2.Strings2.CategoryColumnName()
        Me.CategoryColumn.ReadOnly = True
        '
        'AuthorColumn
        '
        Me.AuthorColumn.DataPropertyName = Resources2.Strings2.AuthorField()
        Me.AuthorColumn.HeaderText = Resources2.Strings2.AuthorField()
        Me.AuthorColumn.Name = Resources2.Strings2.AuthorColumnName()
        Me.AuthorColumn.ReadOnly = True
        Me.AuthorColumn.Visible = False
        Me.AuthorColumn.Width = 150
        '
        'CreatedColumn
        '
        Me.CreatedColumn.DataPropertyName = Resources2.Strings2.CreatedField()
        Me.CreatedColumn.HeaderText = Resources2.Strings2.CreatedField()
        Me.CreatedColumn.Name = Resources2.Strings2.CreatedColumnName()
        Me.CreatedColumn.ReadOnly = True
        Me.CreatedColumn.Visible = False
        '
        'ModifiedColumn
        '
        Me.ModifiedColumn.DataPropertyName = Resources2.Strings2.ModifiedField()
        Me.ModifiedColumn.HeaderText = Resources2.Strings2.ModifiedHeader()
        Me.ModifiedColumn.Name = Resources2.Strings2.ModifiedColumnName()
        Me.ModifiedColumn.ReadOnly = True
        Me.ModifiedColumn.Visible = False
        '
        'SizeColumn
        '
        Me.SizeColumn.DataPropertyName = Resources2.Strings2.ModifiedField()
        Me.SizeColumn.HeaderText = Resources2.Strings2.ModifiedHeader()
        Me.SizeColumn.Name = Resources2.Strings2.SizeColumnName()
        Me.SizeColumn.ReadOnly = True
        Me.SizeColumn.Visible = False
        '
        'PathColumn
        '
        Me.PathColumn.DataPropertyName = Resources2.Strings2.PathField()
        Me.PathColumn.HeaderText = Resources2.Strings2.PathField()
        Me.PathColumn.Name = Resources2.Strings2.PathColumnName()
        Me.PathColumn.ReadOnly = True
        Me.PathColumn.Visible = False
        '
        'TypeColumn
        '
        Me.TypeColumn.DataPropertyName = Resources2.Strings2.TypeField()
        Me.TypeColumn.HeaderText = Resources2.Strings2.TypeField()
        Me.TypeColumn.Name = Resources2.Strings2.TypeColumnName()
        Me.TypeColumn.ReadOnly = True
        Me.TypeColumn.Visible = False
        '
        'DepthColumn
        '
        Me.DepthColumn.DataPropertyName = Resources2.Strings2.DepthField()
        Me.DepthColumn.HeaderText = Resources2.Strings2.DepthHeader()
        Me.DepthColumn.Name = Resources2.Strings2.DepthColumnName()
        Me.DepthColumn.ReadOnly = True
        Me.DepthColumn.Visible = False
        '
        'TagColumn
        '
        Me.TagColumn.DataPropertyName = Resources2.Strings2.TagField()
        Me.TagColumn.HeaderText = Resources2.Strings2.TagHeader()
        Me.TagColumn.Name = Resources2.Strings2.TagColumnName()
        Me.TagColumn.ReadOnly = True
        Me.TagColumn.Visible = False
        '
        'LanguageColumn
        '
        Me.LanguageColumn.DataPropertyName = Resources2.Strings2.LanguageField()
        Me.LanguageColumn.HeaderText = Resources2.Strings2.LanguageHeader()
        Me.LanguageColumn.Name = Resources2.Strings2.LanguageColumnName()
        Me.LanguageColumn.ReadOnly = True
        Me.LanguageColumn.Visible = False
        '
        'SourceColumn
        '
        Me.SourceColumn.DataPropertyName = Resources2.Strings2.SourceField()
        Me.SourceColumn.HeaderText = Resources2.Strings2.SourceHeader()
        Me.SourceColumn.Name = Resources2.Strings2.SourceColumnName()
        Me.SourceColumn.ReadOnly = True
        Me.SourceColumn.Visible = False
        '
        'IdColumn
        '
        Me.IdColumn.DataPropertyName = Resources2.Strings2.DataColumnKey()
        ' IdColumn uses the same value for DataPropertyName, HeaderText and Name. Columns can
        ' therefore be indexed with the same key used to bind it.
        Me.IdColumn.HeaderText = Resources2.Strings2.DataColumnKey()
        Me.IdColumn.Name = Resources2.Strings2.DataColumnKey()
        Me.IdColumn.ReadOnly = True
        ' IdColumn is first in the grid, hidden, and sortable only from code, like the identically
        ' bound SelectColumn.
        Me.IdColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.IdColumn.Visible = False
        '
        'RemoveButtonColumn
        '
        Me.RemoveButtonColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        ' A button column shows each row's bound value as the button's caption. The value is taken
        ' from the property named by RemoveField.
        Me.RemoveButtonColumn.DataPropertyName = Resources2.Strings2.RemoveField()
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        ' In a 50-pixel row, the 8-pixel top and bottom padding leaves a 34-pixel-high button. The
        ' 2-pixel side padding leaves 36 of the column's 40 pixels.
        DataGridViewCellStyle4.Padding = New System.Windows.Forms.Padding(2, 8, 2, 8)
        Me.RemoveButtonColumn.DefaultCellStyle = DataGridViewCellStyle4
        Me.RemoveButtonColumn.FillWeight = 50.0!
        Me.RemoveButtonColumn.HeaderText = ""
        Me.RemoveButtonColumn.Name = Resources2.Strings2.RemoveColumnName()
        Me.RemoveButtonColumn.ReadOnly = True
        Me.RemoveButtonColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.RemoveButtonColumn.Width = 40
        '
        'OwnerColumn
        '
        Me.OwnerColumn.DataPropertyName = Resources2.Strings2.TitleField()
        Me.OwnerColumn.HeaderText = Resources2.Strings2.TitleField()
        Me.OwnerColumn.Name = Resources2.Strings2.OwnerColumnName()
        Me.OwnerColumn.ReadOnly = True
        '
        'NoteColumn
        '
        Me.NoteColumn.DataPropertyName = Resources2.Strings2.NumberField()
        ' NoteColumn binds to the same property as NumberColumn but has its own header, and its
        ' Name comes from NextRowCellKey.
        Me.NoteColumn.HeaderText = Resources2.Strings2.NoteHeader()
        Me.NoteColumn.Name = Resources2.Strings2.NextRowCellKey()
        Me.NoteColumn.ReadOnly = True
        Me.NoteColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NoteColumn.Width = 300
        '
        'VersionColumn
        '
        Me.VersionColumn.DataPropertyName = Resources2.Strings2.UrlField()
        ' VersionColumn binds to the same property as UrlColumn under a different header, at a
        ' fixed 300-pixel width.
        Me.VersionColumn.HeaderText = Resources2.Strings2.VersionHeader()
        Me.VersionColumn.Name = Resources2.Strings2.VersionColumnName()
        Me.VersionColumn.ReadOnly = True
        Me.VersionColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.VersionColumn.Width = 300
        '
        'ChecksumColumn
        '
        Me.ChecksumColumn.DataPropertyName = Resources2.Strings2.StatusField()
        Me.ChecksumColumn.HeaderText = Resources2.Strings2.StatusField()
        Me.ChecksumColumn.Name = Resources2.Strings2.ChecksumColumnName()
        Me.ChecksumColumn.ReadOnly = True
        Me.ChecksumColumn.Visible = False
        '
        'LengthColumn
        '
        Me.LengthColumn.DataPropertyName = Resources2.Strings2.PriorityField()
        Me.LengthColumn.HeaderText = Resources2.Strings2.PriorityField()
        Me.LengthColumn.Name = Resources2.Strings2.LengthColumnName()
        Me.LengthColumn.ReadOnly = True
        Me.LengthColumn.Visible = False
        '
        'EncodingColumn
        '
        Me.EncodingColumn.DataPropertyName = Resources2.Strings2.EncodingField()
        ' EncodingColumn is one of the six visible grid columns and keeps the default width of
        ' 100.
        Me.EncodingColumn.HeaderText = Resources2.Strings2.EncodingHeader()
        Me.EncodingColumn.Name = Resources2.Strings2.EncodingColumnName()
        Me.EncodingColumn.ReadOnly = True
        '
        'ParentColumn
        '
        Me.ParentColumn.DataPropertyName = Resources2.Strings2.ParentField()
        Me.ParentColumn.HeaderText = Resources2.Strings2.ParentHeader()
        Me.ParentColumn.Name = Resources2.Strings2.ParentColumnName()
        Me.ParentColumn.ReadOnly = True
        Me.ParentColumn.Visible = False
        '
        'OrderColumn
        '
        Me.OrderColumn.DataPropertyName = Resources2.Strings2.CategoryField()
        Me.OrderColumn.HeaderText = Resources2.Strings2.CategoryField()
        Me.OrderColumn.Name = Resources2.Strings2.OrderColumnName()
        Me.OrderColumn.ReadOnly = True
        ' OrderColumn is visible at 150 pixels, making it the last visible column at the right of
        ' the grid.
        Me.OrderColumn.Width = 150
        '
        'GroupColumn
        '
        Me.GroupColumn.DataPropertyName = Resources2.Strings2.AuthorField()
        Me.GroupColumn.HeaderText = Resources2.Strings2.AuthorField()
        Me.GroupColumn.Name = Resources2.Strings2.GroupColumnName()
        Me.GroupColumn.ReadOnly = True
        Me.GroupColumn.Visible = False
        '
        'ScopeColumn
        '
        Me.ScopeColumn.DataPropertyName = Resources2.Strings2.CreatedField()
        Me.ScopeColumn.HeaderText = Resources2.Strings2.CreatedField()
        Me.ScopeColumn.Name = Resources2.Strings2.ScopeColumnName()
        Me.ScopeColumn.ReadOnly = True
        Me.ScopeColumn.Visible = False
        '
        'RatingColumn
        '
        Me.RatingColumn.DataPropertyName = Resources2.Strings2.ModifiedField()
        Me.RatingColumn.HeaderText = Resources2.Strings2.ModifiedHeader()
        Me.RatingColumn.Name = Resources2.Strings2.RatingColumnName()
        Me.RatingColumn.ReadOnly = True
        Me.RatingColumn.Visible = False
        '
        'LocationColumn
        '
        Me.LocationColumn.DataPropertyName = Resources2.Strings2.PathField()
        Me.LocationColumn.HeaderText = Resources2.Strings2.PathField()
        Me.LocationColumn.Name = Resources2.Strings2.LocationColumnName()
        Me.LocationColumn.ReadOnly = True
        Me.LocationColumn.Visible = False
        '
        'ReferenceColumn
        '
        Me.ReferenceColumn.DataPropertyName = Resources2.Strings2.TypeField()
        Me.ReferenceColumn.HeaderText = Resources2.Strings2.TypeField()
        Me.ReferenceColumn.Name = Resources2.Strings2.ReferenceColumnName()
        Me.ReferenceColumn.ReadOnly = True
        Me.ReferenceColumn.Visible = False
        '
        'FormatColumn
        '
        Me.FormatColumn.DataPropertyName = Resources2.Strings2.DepthField()
        Me.FormatColumn.HeaderText = Resources2.Strings2.DepthHeader()
        Me.FormatColumn.Name = Resources2.Strings2.FormatColumnName()
        Me.FormatColumn.ReadOnly = True
        Me.FormatColumn.Visible = False
        '
        'ChannelColumn
        '
        Me.ChannelColumn.DataPropertyName = Resources2.Strings2.TagField()
        Me.ChannelColumn.HeaderText = Resources2.Strings2.TagHeader()
        Me.ChannelColumn.Name = Resources2.Strings2.ChannelColumnName()
        Me.ChannelColumn.ReadOnly = True
        Me.ChannelColumn.Visible = False
        '
        'RegionColumn
        '
        Me.RegionColumn.DataPropertyName = Resources2.Strings2.LanguageField()
        Me.RegionColumn.HeaderText = Resources2.Strings2.LanguageHeader()
        Me.RegionColumn.Name = Resources2.Strings2.RegionColumnName()
        Me.RegionColumn.ReadOnly = True
        Me.RegionColumn.Visible = False
        '
        'LabelColumn
        '
        Me.LabelColumn.DataPropertyName = Resources2.Strings2.SourceField()
        Me.LabelColumn.HeaderText = Resources2.Strings2.SourceHeader()
        ' Unlike the other columns, LabelColumn's Name is taken from SourceHeader, the same call
        ' that gives its header text.
        Me.LabelColumn.Name = Resources2.Strings2.SourceHeader()
        Me.LabelColumn.ReadOnly = True
        Me.LabelColumn.Visible = False
        '
        'RefWikuPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(890, 664)
        ' Docking starts from the last control added, so SidePanel is placed first at the top and
        ' ContentPanel directly below it. The OK and Cancel buttons are not docked; they keep
        ' their anchored positions in the bottom padding.
        Me.Controls.Add(Me.SecondaryButton)
        Me.Controls.Add(Me.MainSplitter)
        Me.Controls.Add(Me.PrimaryButton)
        Me.Controls.Add(Me.DetailPanel)
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.SidePanel)
        ' Every control without its own Font inherits Arial 8.25 from the form. This includes the
        ' list views, trees and toolbars.
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ' KeyPreview makes the form's key events fire before those of the focused control, so
        ' form-level key handling sees keys first.
        Me.KeyPreview = True
        ' With no maximize or minimize box, no taskbar entry and no icon, the window behaves as a
        ' modal dialog.
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        ' The window can't be dragged smaller than 716 by 493, including borders.
        Me.MinimumSize = New System.Drawing.Size(716, 493)
        Me.Name = "RefWikuPage"
        ' The 35-pixel bottom padding keeps every docked panel above y 629 of the 664-pixel client
        ' area, leaving the strip where the OK and Cancel buttons sit.
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 35)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        ' CenterParent centres the form over its owner when it is shown with an owner, for example
        ' through ShowDialog.
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "XPlica Items Collector"
        ' Each container is resumed without an immediate layout. Where child sizes may have
        ' changed from AutoSize or toolbar items, PerformLayout then forces one pass. Children are
        ' resumed before or alongside their parents, matching the suspends at the top.
        Me.HeaderPanel.ResumeLayout(False)
        Me.HeaderPanel.PerformLayout()
        Me.ContentPanel.ResumeLayout(False)
        Me.OuterSplitContainer.Panel1.ResumeLayout(False)
        Me.OuterSplitContainer.Panel2.ResumeLayout(False)
        ' EndInit applies the held SplitterDistance of 249 against the finished 886-pixel width.
        CType(Me.OuterSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OuterSplitContainer.ResumeLayout(False)
        Me.MainTabControl.ResumeLayout(False)
        Me.GeneralTabPage.ResumeLayout(False)
        Me.GeneralTabPage.PerformLayout()
        Me.BottomToolStrip.ResumeLayout(False)
        Me.BottomToolStrip.PerformLayout()
        Me.ThirdTabPage.ResumeLayout(False)
        Me.ThirdTabPage.PerformLayout()
        Me.StatusToolStrip.ResumeLayout(False)
        Me.StatusToolStrip.PerformLayout()
        Me.FooterPanel.ResumeLayout(False)
        Me.FooterPanel.PerformLayout()
        Me.SidePanel.ResumeLayout(False)
        Me.TreePanel.ResumeLayout(False)
        Me.InnerSplitContainer.Panel1.ResumeLayout(False)
        Me.InnerSplitContainer.Panel2.ResumeLayout(False)
        ' EndInit lets the lower split container apply its 248-pixel splitter distance.
        CType(Me.InnerSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InnerSplitContainer.ResumeLayout(False)
        Me.DetailTabControl.ResumeLayout(False)
        Me.FirstTabPage.ResumeLayout(False)
        Me.ListPanel.ResumeLayout(False)
        Me.ListPanel.PerformLayout()
        ' EndInit closes the grid's initialization after all columns and styles are in place.
        CType(Me.GridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.ToolbarPanel.ResumeLayout(False)
        Me.SecondTabPage.ResumeLayout(False)
        Me.SecondTabPage.PerformLayout()
        Me.SecondaryToolStrip.ResumeLayout(False)
        Me.SecondaryToolStrip.PerformLayout()
        Me.SettingsTab.ResumeLayout(False)
        Me.SettingsTab.PerformLayout()
        Me.MainToolStrip2.ResumeLayout(False)
        Me.MainToolStrip2.PerformLayout()
        Me.DetailPanel.ResumeLayout(False)
        ' The form is resumed last without forcing layout. Its own docking of the title strip,
        ' panels and splitter runs on its next layout pass.
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
