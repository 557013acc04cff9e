Imports WizardFramework

Namespace AdvancedSearchRuleWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BatchExportPage
    Inherits WizardPageBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle2 = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BatchExportPage))
        Me.ShowBatchFileButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ShowCSVFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowXLSFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.DetailPanel = New System.Windows.Forms.Panel()
        Me.PathValuePanel = New System.Windows.Forms.Panel()
        Me.DestinationPathTextBox = New System.Windows.Forms.TextBox()
        Me.PathComboBox = New System.Windows.Forms.ComboBox()
        Me.URLValuePanel = New System.Windows.Forms.Panel()
        Me.URLTextBox = New System.Windows.Forms.TextBox()
        Me.URLComboBox = New System.Windows.Forms.ComboBox()
        Me.ShowHelpFilePictureBox = New System.Windows.Forms.PictureBox()
        Me.BrowseForSelectItemsDialogButton = New System.Windows.Forms.Button()
        Me.ItemsToSearchPanel = New System.Windows.Forms.Panel()
        Me.SearchLabel = New System.Windows.Forms.Label()
        Me.ItemsToSearchGridPanel = New System.Windows.Forms.Panel()
        Me.SelectAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.ItemsToImportGrid = New System.Windows.Forms.DataGridView()
        Me.FolderTraversalOptionCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TitleColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FolderTraversalDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FolderTraversalButtonColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.ItemTypeDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.EditButton = New System.Windows.Forms.Button()
        Me.RemoveAllButton = New System.Windows.Forms.Button()
        Me.AdvancedFilterImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.SheetNamePanel = New System.Windows.Forms.Panel()
        Me.showHiddenSheetButton = New System.Windows.Forms.Button()
        Me.SheetNameCombo = New System.Windows.Forms.ComboBox()
        Me.SheetNameLabel = New System.Windows.Forms.Label()
        Me.ButtonsPanel = New System.Windows.Forms.Panel()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.ViewExtractedMetadataButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.PathLabel = New System.Windows.Forms.Label()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.BrowseForBatchFileButton = New System.Windows.Forms.Button()
        Me.FileNameTextBox = New System.Windows.Forms.TextBox()
        Me.URLOption = New System.Windows.Forms.RadioButton()
        Me.BatchOption = New System.Windows.Forms.RadioButton()
        Me.ExternalMetadataFileSelectorDialog = New System.Windows.Forms.OpenFileDialog()
        Me.DestinationPathSelectorDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.ButtonImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.BalloonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Dim ToolStrip As System.Windows.Forms.ToolStrip
        ToolStrip = New System.Windows.Forms.ToolStrip()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        ToolStrip.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.PathValuePanel.SuspendLayout()
        Me.URLValuePanel.SuspendLayout()
        CType(Me.ShowHelpFilePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ItemsToSearchPanel.SuspendLayout()
        Me.ItemsToSearchGridPanel.SuspendLayout()
        CType(Me.ItemsToImportGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SheetNamePanel.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip
        '
        ToolStrip.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ToolStrip.Dock = System.Windows.Forms.DockStyle.None
        ToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowBatchFileButton})
        ToolStrip.Location = New System.Drawing.Point(601, 1)
        ToolStrip.Name = "ToolStrip"
        ToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        ToolStrip.Size = New System.Drawing.Size(32, 25)
        ToolStrip.TabIndex = 3
        ToolStrip.Text = "ToolStrip"
        '
        'ShowBatchFileButton
        '
        Me.ShowBatchFileButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShowBatchFileButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowCSVFile, Me.ShowXLSFile})
        Me.ShowBatchFileButton.Image = My.Resources.Resources.ViewSampleFilesIcon
        Me.ShowBatchFileButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ShowBatchFileButton.Name = "ShowBatchFileButton"
        Me.ShowBatchFileButton.Size = New System.Drawing.Size(29, 22)
        Me.ShowBatchFileButton.Text = "View"
        Me.ShowBatchFileButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ShowBatchFileButton.ToolTipText = "View Sample Batch Files"
        '
        'ShowCSVFile
        '
        Me.ShowCSVFile.Name = "ShowCSVFile"
        Me.ShowCSVFile.Size = New System.Drawing.Size(95, 22)
        Me.ShowCSVFile.Text = "CSV File"
        '
        'ShowXLSFile
        '
        Me.ShowXLSFile.Name = "ShowXLSFile"
        Me.ShowXLSFile.Size = New System.Drawing.Size(95, 22)
        Me.ShowXLSFile.Text = "XLSX File"
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.PathValuePanel)
        Me.DetailPanel.Controls.Add(Me.URLValuePanel)
        Me.DetailPanel.Controls.Add(Me.ShowHelpFilePictureBox)
        Me.DetailPanel.Controls.Add(ToolStrip)
        Me.DetailPanel.Controls.Add(Me.BrowseForSelectItemsDialogButton)
        Me.DetailPanel.Controls.Add(Me.ItemsToSearchPanel)
        Me.DetailPanel.Controls.Add(Me.ActionPanel)
        Me.DetailPanel.Controls.Add(Me.AddButton)
        Me.DetailPanel.Controls.Add(Me.PathLabel)
        Me.DetailPanel.Controls.Add(Me.BrowseButton)
        Me.DetailPanel.Controls.Add(Me.BrowseForBatchFileButton)
        Me.DetailPanel.Controls.Add(Me.FileNameTextBox)
        Me.DetailPanel.Controls.Add(Me.URLOption)
        Me.DetailPanel.Controls.Add(Me.BatchOption)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(0, 0)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(634, 286)
        Me.DetailPanel.TabIndex = 0
        '
        'PathValuePanel
        '
        Me.PathValuePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PathValuePanel.Controls.Add(Me.DestinationPathTextBox)
        Me.PathValuePanel.Controls.Add(Me.PathComboBox)
        Me.PathValuePanel.Location = New System.Drawing.Point(105, 84)
        Me.PathValuePanel.Name = "PathValuePanel"
        Me.PathValuePanel.Size = New System.Drawing.Size(464, 21)
        Me.PathValuePanel.TabIndex = 66
        '
        'DestinationPathTextBox
        '
        Me.DestinationPathTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.DestinationPathTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.DestinationPathTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DestinationPathTextBox.Enabled = False
        Me.DestinationPathTextBox.Location = New System.Drawing.Point(0, 0)
        Me.DestinationPathTextBox.Name = "DestinationPathTextBox"
        Me.DestinationPathTextBox.Size = New System.Drawing.Size(464, 20)
        Me.DestinationPathTextBox.TabIndex = 0
        '
        'PathComboBox
        '
        Me.PathComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PathComboBox.FormattingEnabled = True
        Me.PathComboBox.Location = New System.Drawing.Point(0, 0)
        Me.PathComboBox.Name = "PathComboBox"
        Me.PathComboBox.Size = New System.Drawing.Size(464, 21)
        Me.PathComboBox.TabIndex = 1
        Me.PathComboBox.Visible = False
        '
        'URLValuePanel
        '
        Me.URLValuePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.URLValuePanel.Controls.Add(Me.URLTextBox)
        Me.URLValuePanel.Controls.Add(Me.URLComboBox)
        Me.URLValuePanel.Location = New System.Drawing.Point(105, 60)
        Me.URLValuePanel.Name = "URLValuePanel"
        Me.URLValuePanel.Size = New System.Drawing.Size(464, 21)
        Me.URLValuePanel.TabIndex = 65
        '
        'URLTextBox
        '
        Me.URLTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.URLTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.URLTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.URLTextBox.Enabled = False
        Me.URLTextBox.Location = New System.Drawing.Point(0, 0)
        Me.URLTextBox.Name = "URLTextBox"
        Me.URLTextBox.Size = New System.Drawing.Size(464, 20)
        Me.URLTextBox.TabIndex = 0
        '
        'URLComboBox
        '
        Me.URLComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.URLComboBox.FormattingEnabled = True
        Me.URLComboBox.Location = New System.Drawing.Point(0, 0)
        Me.URLComboBox.Name = "URLComboBox"
        Me.URLComboBox.Size = New System.Drawing.Size(464, 21)
        Me.URLComboBox.TabIndex = 1
        Me.URLComboBox.Visible = False
        '
        'ShowHelpFilePictureBox
        '
        Me.ShowHelpFilePictureBox.Enabled = False
        Me.ShowHelpFilePictureBox.Image = My.Resources.Resources.ViewSampleFilesIcon
        Me.ShowHelpFilePictureBox.Location = New System.Drawing.Point(604, 61)
        Me.ShowHelpFilePictureBox.Name = "ShowHelpFilePictureBox"
        Me.ShowHelpFilePictureBox.Size = New System.Drawing.Size(16, 16)
        Me.ShowHelpFilePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ShowHelpFilePictureBox.TabIndex = 64
        Me.ShowHelpFilePictureBox.TabStop = False
        Me.ToolTip.SetToolTip(Me.ShowHelpFilePictureBox, "Click for help")
        '
        'BrowseForSelectItemsDialogButton
        '
        Me.BrowseForSelectItemsDialogButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseForSelectItemsDialogButton.Enabled = False
        Me.BrowseForSelectItemsDialogButton.Location = New System.Drawing.Point(571, 58)
        Me.BrowseForSelectItemsDialogButton.Name = "BrowseForSelectItemsDialogButton"
        Me.BrowseForSelectItemsDialogButton.Size = New System.Drawing.Size(27, 23)
        Me.BrowseForSelectItemsDialogButton.TabIndex = 5
        Me.BrowseForSelectItemsDialogButton.Text = "..."
        Me.ToolTip.SetToolTip(Me.BrowseForSelectItemsDialogButton, "Browse")
        Me.BrowseForSelectItemsDialogButton.UseVisualStyleBackColor = True
        '
        'ItemsToSearchPanel
        '
        Me.ItemsToSearchPanel.Controls.Add(Me.SearchLabel)
        Me.ItemsToSearchPanel.Controls.Add(Me.ItemsToSearchGridPanel)
        Me.ItemsToSearchPanel.Controls.Add(Me.Panel1)
        Me.ItemsToSearchPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ItemsToSearchPanel.Enabled = False
        Me.ItemsToSearchPanel.Location = New System.Drawing.Point(0, 134)
        Me.ItemsToSearchPanel.Name = "ItemsToSearchPanel"
        Me.ItemsToSearchPanel.Size = New System.Drawing.Size(634, 152)
        Me.ItemsToSearchPanel.TabIndex = 9
        '
        'SearchLabel
        '
        Me.SearchLabel.AutoSize = True
        Me.SearchLabel.Location = New System.Drawing.Point(19, 8)
        Me.SearchLabel.Name = "SearchLabel"
        Me.SearchLabel.Size = New System.Drawing.Size(82, 13)
        Me.SearchLabel.TabIndex = 0
        Me.SearchLabel.Text = "Source Objects"
        '
        'ItemsToSearchGridPanel
        '
        Me.ItemsToSearchGridPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemsToSearchGridPanel.Controls.Add(Me.SelectAllCheckBox)
        Me.ItemsToSearchGridPanel.Controls.Add(Me.ItemsToImportGrid)
        Me.ItemsToSearchGridPanel.Location = New System.Drawing.Point(105, 3)
        Me.ItemsToSearchGridPanel.Name = "ItemsToSearchGridPanel"
        Me.ItemsToSearchGridPanel.Size = New System.Drawing.Size(461, 146)
        Me.ItemsToSearchGridPanel.TabIndex = 1
        '
        'SelectAllCheckBox
        '
        Me.SelectAllCheckBox.AutoSize = True
        Me.SelectAllCheckBox.Location = New System.Drawing.Point(9, 6)
        Me.SelectAllCheckBox.Name = "SelectAllCheckBox"
        Me.SelectAllCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.SelectAllCheckBox.TabIndex = 1
        Me.SelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'ItemsToImportGrid
        '
        Me.ItemsToImportGrid.AllowUserToAddRows = False
        Me.ItemsToImportGrid.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ItemsToImportGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.ItemsToImportGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.ItemsToImportGrid.BackgroundColor = System.Drawing.SystemColors.Window
        Me.ItemsToImportGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ItemsToImportGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ItemsToImportGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FolderTraversalOptionCheckBoxColumn, Me.SNo, Me.SourceDataGridViewColumn, Me.TitleColumn, Me.DestinationDataGridViewColumn, Me.FolderTraversalDataGridViewColumn, Me.FolderTraversalButtonColumn, Me.ItemTypeDataGridViewColumn})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.MenuBar
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsToImportGrid.DefaultCellStyle = DataGridViewCellStyle4
        Me.ItemsToImportGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemsToImportGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ItemsToImportGrid.GridColor = System.Drawing.SystemColors.Control
        Me.ItemsToImportGrid.Location = New System.Drawing.Point(0, 0)
        Me.ItemsToImportGrid.MultiSelect = False
        Me.ItemsToImportGrid.Name = "ItemsToImportGrid"
        Me.ItemsToImportGrid.ReadOnly = True
        Me.ItemsToImportGrid.RowHeadersVisible = False
        Me.ItemsToImportGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsToImportGrid.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.ItemsToImportGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ItemsToImportGrid.Size = New System.Drawing.Size(461, 146)
        Me.ItemsToImportGrid.StandardTab = True
        Me.ItemsToImportGrid.TabIndex = 0
        '
        'FolderTraversalOptionCheckBoxColumn
        '
        Me.FolderTraversalOptionCheckBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.FolderTraversalOptionCheckBoxColumn.DataPropertyName = "IsSelected"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle2.NullValue = False
        Me.FolderTraversalOptionCheckBoxColumn.DefaultCellStyle = DataGridViewCellStyle2
        Me.FolderTraversalOptionCheckBoxColumn.Frozen = True
        Me.FolderTraversalOptionCheckBoxColumn.HeaderText = ""
        Me.FolderTraversalOptionCheckBoxColumn.Name = "FolderTraversalOptionCheckBoxColumn"
        Me.FolderTraversalOptionCheckBoxColumn.ReadOnly = True
        Me.FolderTraversalOptionCheckBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FolderTraversalOptionCheckBoxColumn.Width = 40
        '
        'SNo
        '
        Me.SNo.DataPropertyName = "SNo"
        Me.SNo.HeaderText = "SNo"
        Me.SNo.Name = "SNo"
        Me.SNo.ReadOnly = True
        Me.SNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.SNo.Visible = False
        Me.SNo.Width = 5
        '
        'SourceDataGridViewColumn
        '
        Me.SourceDataGridViewColumn.DataPropertyName = "Source"
        Me.SourceDataGridViewColumn.HeaderText = "Source"
        Me.SourceDataGridViewColumn.Name = "DisplaySource"
        Me.SourceDataGridViewColumn.ReadOnly = True
        Me.SourceDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SourceDataGridViewColumn.Width = 215
        '
        'TitleColumn
        '
        Me.TitleColumn.DataPropertyName = "Title"
        Me.TitleColumn.HeaderText = "Title"
        Me.TitleColumn.Name = "Title"
        Me.TitleColumn.ReadOnly = True
        Me.TitleColumn.Visible = False
        Me.TitleColumn.Width = 10
        '
        'DestinationDataGridViewColumn
        '
        Me.DestinationDataGridViewColumn.DataPropertyName = "Destination"
        Me.DestinationDataGridViewColumn.HeaderText = "Destination"
        Me.DestinationDataGridViewColumn.Name = "DisplayDestination"
        Me.DestinationDataGridViewColumn.ReadOnly = True
        Me.DestinationDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DestinationDataGridViewColumn.Width = 222
        '
        'FolderTraversalDataGridViewColumn
        '
        Me.FolderTraversalDataGridViewColumn.DataPropertyName = "FolderTraversalFlag"
        Me.FolderTraversalDataGridViewColumn.HeaderText = "FolderTraversalFlag"
        Me.FolderTraversalDataGridViewColumn.Name = "FolderTraversalFlag"
        Me.FolderTraversalDataGridViewColumn.ReadOnly = True
        Me.FolderTraversalDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FolderTraversalDataGridViewColumn.Visible = False
        Me.FolderTraversalDataGridViewColumn.Width = 10
        '
        'FolderTraversalButtonColumn
        '
        Me.FolderTraversalButtonColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.FolderTraversalButtonColumn.DataPropertyName = "FolderTraversalButton"
        Me.FolderTraversalButtonColumn.HeaderText = ""
        Me.FolderTraversalButtonColumn.MinimumWidth = 3
        Me.FolderTraversalButtonColumn.Name = "FolderTraversalButtonColumn"
        Me.FolderTraversalButtonColumn.ReadOnly = True
        Me.FolderTraversalButtonColumn.Visible = False
        Me.FolderTraversalButtonColumn.Width = 10
        '
        'ItemTypeDataGridViewColumn
        '
        Me.ItemTypeDataGridViewColumn.DataPropertyName = "ItemType"
        Me.ItemTypeDataGridViewColumn.HeaderText = "ItemType"
        Me.ItemTypeDataGridViewColumn.Name = "ItemType"
        Me.ItemTypeDataGridViewColumn.ReadOnly = True
        Me.ItemTypeDataGridViewColumn.Visible = False
        Me.ItemTypeDataGridViewColumn.Width = 5
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.EditButton)
        Me.Panel1.Controls.Add(Me.RemoveAllButton)
        Me.Panel1.Controls.Add(Me.RemoveButton)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(566, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(68, 152)
        Me.Panel1.TabIndex = 1
        '
        'EditButton
        '
        Me.EditButton.Image = My.Resources.Resources.Edit_Icon
        Me.EditButton.Location = New System.Drawing.Point(5, 3)
        Me.EditButton.Name = "EditButton"
        Me.EditButton.Size = New System.Drawing.Size(27, 23)
        Me.EditButton.TabIndex = 0
        Me.ToolTip.SetToolTip(Me.EditButton, "Edit Source Objects")
        Me.EditButton.UseVisualStyleBackColor = True
        '
        'RemoveAllButton
        '
        Me.RemoveAllButton.ImageIndex = 5
        Me.RemoveAllButton.ImageList = Me.AdvancedFilterImageList
        Me.RemoveAllButton.Location = New System.Drawing.Point(5, 50)
        Me.RemoveAllButton.Name = "RemoveAllButton"
        Me.RemoveAllButton.Size = New System.Drawing.Size(27, 23)
        Me.RemoveAllButton.TabIndex = 2
        Me.ToolTip.SetToolTip(Me.RemoveAllButton, "Remove All")
        Me.RemoveAllButton.UseVisualStyleBackColor = True
        '
        'AdvancedFilterImageList
        '
        Me.AdvancedFilterImageList.ImageStream = CType(resources.GetObject("AdvancedFilterImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.AdvancedFilterImageList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.AdvancedFilterImageList.Images.SetKeyName(0, "")
        Me.AdvancedFilterImageList.Images.SetKeyName(1, "")
        Me.AdvancedFilterImageList.Images.SetKeyName(2, "")
        Me.AdvancedFilterImageList.Images.SetKeyName(3, "")
        Me.AdvancedFilterImageList.Images.SetKeyName(4, "")
        Me.AdvancedFilterImageList.Images.SetKeyName(5, "")
        '
        'RemoveButton
        '
        Me.RemoveButton.ImageIndex = 3
        Me.RemoveButton.ImageList = Me.AdvancedFilterImageList
        Me.RemoveButton.Location = New System.Drawing.Point(5, 26)
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(27, 23)
        Me.RemoveButton.TabIndex = 1
        Me.ToolTip.SetToolTip(Me.RemoveButton, "Remove Selected Source Object")
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'ActionPanel
        '
        Me.ActionPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActionPanel.Controls.Add(Me.SheetNamePanel)
        Me.ActionPanel.Controls.Add(Me.ButtonsPanel)
        Me.ActionPanel.Location = New System.Drawing.Point(7, 27)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(619, 29)
        Me.ActionPanel.TabIndex = 1
        '
        'SheetNamePanel
        '
        Me.SheetNamePanel.Controls.Add(Me.showHiddenSheetButton)
        Me.SheetNamePanel.Controls.Add(Me.SheetNameCombo)
        Me.SheetNamePanel.Controls.Add(Me.SheetNameLabel)
        Me.SheetNamePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetNamePanel.Enabled = False
        Me.SheetNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetNamePanel.Name = "SheetNamePanel"
        Me.SheetNamePanel.Size = New System.Drawing.Size(439, 29)
        Me.SheetNamePanel.TabIndex = 0
        '
        'showHiddenSheetButton
        '
        Me.showHiddenSheetButton.Location = New System.Drawing.Point(405, 1)
        Me.showHiddenSheetButton.Name = "showHiddenSheetButton"
        Me.showHiddenSheetButton.Size = New System.Drawing.Size(28, 23)
        Me.showHiddenSheetButton.TabIndex = 2
        Me.showHiddenSheetButton.Text = "..."
        Me.ToolTip.SetToolTip(Me.showHiddenSheetButton, "Browse")
        Me.showHiddenSheetButton.UseVisualStyleBackColor = True
        '
        'SheetNameCombo
        '
        Me.SheetNameCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SheetNameCombo.FormattingEnabled = True
        Me.SheetNameCombo.Location = New System.Drawing.Point(98, 3)
        Me.SheetNameCombo.Name = "SheetNameCombo"
        Me.SheetNameCombo.Size = New System.Drawing.Size(289, 21)
        Me.SheetNameCombo.TabIndex = 1
        '
        'SheetNameLabel
        '
        Me.SheetNameLabel.AutoSize = True
        Me.SheetNameLabel.Location = New System.Drawing.Point(12, 6)
        Me.SheetNameLabel.Name = "SheetNameLabel"
        Me.SheetNameLabel.Size = New System.Drawing.Size(72, 13)
        Me.SheetNameLabel.TabIndex = 0
        Me.SheetNameLabel.Text = "Sheet Name :"
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.StatusLabel)
        Me.ButtonsPanel.Controls.Add(Me.ClearButton)
        Me.ButtonsPanel.Controls.Add(Me.ViewExtractedMetadataButton)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonsPanel.Location = New System.Drawing.Point(439, 0)
        Me.ButtonsPanel.Name = "ButtonsPanel"
        Me.ButtonsPanel.Size = New System.Drawing.Size(180, 29)
        Me.ButtonsPanel.TabIndex = 4
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(165, 8)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 2
        Me.StatusLabel.Visible = False
        '
        'ClearButton
        '
        Me.ClearButton.Enabled = False
        Me.ClearButton.Location = New System.Drawing.Point(78, 2)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(75, 23)
        Me.ClearButton.TabIndex = 1
        Me.ClearButton.Text = "&Clear"
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'ViewExtractedMetadataButton
        '
        Me.ViewExtractedMetadataButton.Enabled = False
        Me.ViewExtractedMetadataButton.Location = New System.Drawing.Point(0, 2)
        Me.ViewExtractedMetadataButton.Name = "ViewExtractedMetadataButton"
        Me.ViewExtractedMetadataButton.Size = New System.Drawing.Size(75, 23)
        Me.ViewExtractedMetadataButton.TabIndex = 0
        Me.ViewExtractedMetadataButton.Text = "&View"
        Me.ViewExtractedMetadataButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddButton.Enabled = False
        Me.AddButton.Location = New System.Drawing.Point(494, 108)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(75, 23)
        Me.AddButton.TabIndex = 8
        Me.AddButton.Text = "&Add"
        Me.ToolTip.SetToolTip(Me.AddButton, "Add Source Objects")
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'PathLabel
        '
        Me.PathLabel.AutoSize = True
        Me.PathLabel.Enabled = False
        Me.PathLabel.Location = New System.Drawing.Point(19, 87)
        Me.PathLabel.Name = "PathLabel"
        Me.PathLabel.Size = New System.Drawing.Size(80, 13)
        Me.PathLabel.TabIndex = 6
        Me.PathLabel.Text = "Destination Path"
        '
        'BrowseButton
        '
        Me.BrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseButton.Enabled = False
        Me.BrowseButton.Location = New System.Drawing.Point(571, 82)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(27, 23)
        Me.BrowseButton.TabIndex = 7
        Me.BrowseButton.Text = "..."
        Me.ToolTip.SetToolTip(Me.BrowseButton, "Browse destination path")
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'BrowseForBatchFileButton
        '
        Me.BrowseForBatchFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseForBatchFileButton.Location = New System.Drawing.Point(568, 4)
        Me.BrowseForBatchFileButton.Name = "BrowseForBatchFileButton"
        Me.BrowseForBatchFileButton.Size = New System.Drawing.Size(27, 23)
        Me.BrowseForBatchFileButton.TabIndex = 2
        Me.BrowseForBatchFileButton.Text = "..."
        Me.ToolTip.SetToolTip(Me.BrowseForBatchFileButton, "Browse Source file")
        Me.BrowseForBatchFileButton.UseVisualStyleBackColor = True
        '
        'FileNameTextBox
        '
        Me.FileNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileNameTextBox.Location = New System.Drawing.Point(105, 5)
        Me.FileNameTextBox.Name = "FileNameTextBox"
        Me.FileNameTextBox.ReadOnly = True
        Me.FileNameTextBox.Size = New System.Drawing.Size(461, 20)
        Me.FileNameTextBox.TabIndex = 1
        '
        'URLOption
        '
        Me.URLOption.AutoSize = True
        Me.URLOption.Location = New System.Drawing.Point(3, 60)
        Me.URLOption.Name = "URLOption"
        Me.URLOption.Size = New System.Drawing.Size(97, 17)
        Me.URLOption.TabIndex = 4
        Me.URLOption.TabStop = True
        Me.URLOption.Text = "By &Live objects"
        Me.URLOption.UseVisualStyleBackColor = True
        '
        'BatchOption
        '
        Me.BatchOption.AutoSize = True
        Me.BatchOption.Location = New System.Drawing.Point(3, 3)
        Me.BatchOption.Name = "BatchOption"
        Me.BatchOption.Size = New System.Drawing.Size(72, 17)
        Me.BatchOption.TabIndex = 0
        Me.BatchOption.TabStop = True
        Me.BatchOption.Text = "By &Batch"
        Me.BatchOption.UseVisualStyleBackColor = True
        '
        'ExternalMetadataFileSelectorDialog
        '
        Me.ExternalMetadataFileSelectorDialog.Filter = "Supported Formats(*.csv)|*.csv|Supported Formats(*.xlsx)|*.xlsx|All Files(*.*)|*.*"
        Me.ExternalMetadataFileSelectorDialog.Title = "Browse File"
        '
        'ButtonImageList
        '
        Me.ButtonImageList.ImageStream = CType(resources.GetObject("ButtonImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.ButtonImageList.Images.SetKeyName(0, "")
        '
        'BalloonToolTip
        '
        Me.BalloonToolTip.AutoPopDelay = 10000
        Me.BalloonToolTip.InitialDelay = 100
        Me.BalloonToolTip.IsBalloon = True
        Me.BalloonToolTip.ReshowDelay = 100
        Me.BalloonToolTip.ShowAlways = True
        Me.BalloonToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.BalloonToolTip.ToolTipTitle = "Import Iter"
        '
        'BatchExportPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DetailPanel)
        Me.ToolTipText = resources.GetString("$this.ToolTipText")
        Me.Name = "BasicSearchDefinitionView"
        Me.Size = New System.Drawing.Size(634, 286)
        Me.Title = "Define Source and Destination Objects"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        ToolStrip.ResumeLayout(False)
        ToolStrip.PerformLayout()
        Me.DetailPanel.ResumeLayout(False)
        Me.DetailPanel.PerformLayout()
        Me.PathValuePanel.ResumeLayout(False)
        Me.PathValuePanel.PerformLayout()
        Me.URLValuePanel.ResumeLayout(False)
        Me.URLValuePanel.PerformLayout()
        CType(Me.ShowHelpFilePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ItemsToSearchPanel.ResumeLayout(False)
        Me.ItemsToSearchPanel.PerformLayout()
        Me.ItemsToSearchGridPanel.ResumeLayout(False)
        Me.ItemsToSearchGridPanel.PerformLayout()
        CType(Me.ItemsToImportGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.SheetNamePanel.ResumeLayout(False)
        Me.SheetNamePanel.PerformLayout()
        Me.ButtonsPanel.ResumeLayout(False)
        Me.ButtonsPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents URLOption As System.Windows.Forms.RadioButton
    Friend WithEvents BatchOption As System.Windows.Forms.RadioButton
    Friend WithEvents FileNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseForBatchFileButton As System.Windows.Forms.Button
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents ExternalMetadataFileSelectorDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PathLabel As System.Windows.Forms.Label
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents DestinationPathSelectorDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ItemsToImportGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents SheetNamePanel As System.Windows.Forms.Panel
    Friend WithEvents showHiddenSheetButton As System.Windows.Forms.Button
    Friend WithEvents SheetNameCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SheetNameLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents ViewExtractedMetadataButton As System.Windows.Forms.Button
    Friend WithEvents ItemsToSearchPanel As System.Windows.Forms.Panel
    Friend WithEvents BrowseForSelectItemsDialogButton As System.Windows.Forms.Button
    Friend WithEvents RemoveAllButton As System.Windows.Forms.Button
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents ShowBatchFileButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ShowCSVFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowXLSFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdvancedFilterImageList As System.Windows.Forms.ImageList
    Friend WithEvents SelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SearchLabel As System.Windows.Forms.Label
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents ButtonImageList As System.Windows.Forms.ImageList
    Friend WithEvents ItemsToSearchGridPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents BalloonToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ShowHelpFilePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents FolderTraversalOptionCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents SNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TitleColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FolderTraversalDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FolderTraversalButtonColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents ItemTypeDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents URLValuePanel As System.Windows.Forms.Panel
    Friend WithEvents URLComboBox As System.Windows.Forms.ComboBox
    Private WithEvents URLTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PathValuePanel As System.Windows.Forms.Panel
    Friend WithEvents PathComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DestinationPathTextBox As System.Windows.Forms.TextBox
End Class
End Namespace
