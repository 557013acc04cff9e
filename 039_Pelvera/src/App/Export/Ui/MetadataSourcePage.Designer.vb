Namespace App.Export.Ui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataSourcePage
    Inherits WizardFramework.WizardPageBase

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MetadataSourcePage))
        Me.SheetPanel = New System.Windows.Forms.Panel()
        Me.AddSheetButton = New System.Windows.Forms.Button()
        Me.SheetComboBox = New System.Windows.Forms.ComboBox()
        Me.SheetLabel = New System.Windows.Forms.Label()
        Me.FilePanel = New System.Windows.Forms.Panel()
        Me.SampleButton = New System.Windows.Forms.Button()
        Me.FileLabel = New System.Windows.Forms.Label()
        Me.FilePathTextBox = New System.Windows.Forms.TextBox()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.StatusPanel = New System.Windows.Forms.Panel()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.ConfigureButton = New System.Windows.Forms.Button()
        Me.SourceFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SourcePanel = New System.Windows.Forms.Panel()
        Me.WarningLabel = New System.Windows.Forms.Label()
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.FirstModePanel = New System.Windows.Forms.Panel()
        Me.FirstOptionsPanel = New System.Windows.Forms.Panel()
        Me.ManageFirstButton = New System.Windows.Forms.Button()
        Me.RefreshFirstButton = New System.Windows.Forms.Button()
        Me.ButtonImages = New System.Windows.Forms.ImageList(Me.components)
        Me.FirstSheetComboBox = New System.Windows.Forms.ComboBox()
        Me.AlternateModeRadio = New System.Windows.Forms.RadioButton()
        Me.DefaultModeRadio = New System.Windows.Forms.RadioButton()
        Me.SecondModePanel = New System.Windows.Forms.Panel()
        Me.PrimaryModeRadio = New System.Windows.Forms.RadioButton()
        Me.SecondOptionsPanel = New System.Windows.Forms.Panel()
        Me.ManageSecondaryButton = New System.Windows.Forms.Button()
        Me.RefreshSecondaryButton = New System.Windows.Forms.Button()
        Me.SecondSheetComboBox = New System.Windows.Forms.ComboBox()
        Me.AlternateSecondRadio = New System.Windows.Forms.RadioButton()
        Me.SecondaryModeRadio = New System.Windows.Forms.RadioButton()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.FolderOptionsPanel = New System.Windows.Forms.Panel()
        Me.CreateRootFolderRadio = New System.Windows.Forms.RadioButton()
        Me.FlatFolderRadio = New System.Windows.Forms.RadioButton()
        Me.CreateUnavailableFoldersCheckBox = New System.Windows.Forms.CheckBox()
        Me.InfoIcon = New System.Windows.Forms.PictureBox()
        Me.FolderHintLabel = New System.Windows.Forms.Label()
        Me.DividerGroupBox = New System.Windows.Forms.GroupBox()
        Me.SampleMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SaveSampleMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAltSampleMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SheetPanel.SuspendLayout()
        Me.FilePanel.SuspendLayout()
        Me.StatusPanel.SuspendLayout()
        Me.SourcePanel.SuspendLayout()
        Me.FirstModePanel.SuspendLayout()
        Me.FirstOptionsPanel.SuspendLayout()
        Me.SecondModePanel.SuspendLayout()
        Me.SecondOptionsPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.FolderOptionsPanel.SuspendLayout()
        CType(Me.InfoIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SampleMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'SheetPanel
        '
        Me.SheetPanel.Controls.Add(Me.AddSheetButton)
        Me.SheetPanel.Controls.Add(Me.SheetComboBox)
        Me.SheetPanel.Controls.Add(Me.SheetLabel)
        Me.SheetPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetPanel.Enabled = False
        Me.SheetPanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetPanel.Name = "SheetPanel"
        Me.SheetPanel.Size = New System.Drawing.Size(383, 29)
        Me.SheetPanel.TabIndex = 0
        '
        'AddSheetButton
        '
        Me.AddSheetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddSheetButton.Location = New System.Drawing.Point(351, 3)
        Me.AddSheetButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.AddSheetButton.Name = "AddSheetButton"
        Me.AddSheetButton.Size = New System.Drawing.Size(27, 24)
        Me.AddSheetButton.TabIndex = 4
        Me.AddSheetButton.Text = "..."
        Me.AddSheetButton.UseVisualStyleBackColor = True
        '
        'SheetComboBox
        '
        Me.SheetComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SheetComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SheetComboBox.FormattingEnabled = True
        Me.SheetComboBox.Location = New System.Drawing.Point(75, 3)
        Me.SheetComboBox.Name = "SheetComboBox"
        Me.SheetComboBox.Size = New System.Drawing.Size(274, 21)
        Me.SheetComboBox.TabIndex = 1
        '
        'SheetLabel
        '
        Me.SheetLabel.AutoSize = True
        Me.SheetLabel.Location = New System.Drawing.Point(3, 6)
        Me.SheetLabel.Name = "SheetLabel"
        Me.SheetLabel.Size = New System.Drawing.Size(72, 13)
        Me.SheetLabel.TabIndex = 0
        Me.SheetLabel.Text = "Sheet name:"
        '
        'FilePanel
        '
        Me.FilePanel.Controls.Add(Me.SampleButton)
        Me.FilePanel.Controls.Add(Me.FileLabel)
        Me.FilePanel.Controls.Add(Me.FilePathTextBox)
        Me.FilePanel.Controls.Add(Me.BrowseButton)
        Me.FilePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FilePanel.Location = New System.Drawing.Point(0, 0)
        Me.FilePanel.Name = "FilePanel"
        Me.FilePanel.Size = New System.Drawing.Size(630, 27)
        Me.FilePanel.TabIndex = 0
        '
        'SampleButton
        '
        Me.SampleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SampleButton.Image = Global.My.Resources.Resources.OpenSampleFile
        Me.SampleButton.Location = New System.Drawing.Point(574, 3)
        Me.SampleButton.Name = "SampleButton"
        Me.SampleButton.Size = New System.Drawing.Size(35, 24)
        Me.SampleButton.TabIndex = 6
        Me.SampleButton.UseVisualStyleBackColor = True
        '
        'FileLabel
        '
        Me.FileLabel.AutoSize = True
        Me.FileLabel.Location = New System.Drawing.Point(3, 6)
        Me.FileLabel.Name = "FileLabel"
        Me.FileLabel.Size = New System.Drawing.Size(60, 13)
        Me.FileLabel.TabIndex = 0
        Me.FileLabel.Text = "Excel file:"
        '
        'FilePathTextBox
        '
        Me.FilePathTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilePathTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.FilePathTextBox.Location = New System.Drawing.Point(75, 3)
        Me.FilePathTextBox.Name = "FilePathTextBox"
        Me.FilePathTextBox.ReadOnly = True
        Me.FilePathTextBox.Size = New System.Drawing.Size(464, 20)
        Me.FilePathTextBox.TabIndex = 1
        '
        'BrowseButton
        '
        Me.BrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseButton.Location = New System.Drawing.Point(541, 3)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(27, 23)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = "..."
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'StatusPanel
        '
        Me.StatusPanel.Controls.Add(Me.StatusLabel)
        Me.StatusPanel.Controls.Add(Me.ClearButton)
        Me.StatusPanel.Controls.Add(Me.ConfigureButton)
        Me.StatusPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.StatusPanel.Location = New System.Drawing.Point(383, 0)
        Me.StatusPanel.Name = "StatusPanel"
        Me.StatusPanel.Size = New System.Drawing.Size(247, 29)
        Me.StatusPanel.TabIndex = 4
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(176, 8)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 6
        '
        'ClearButton
        '
        Me.ClearButton.Enabled = False
        Me.ClearButton.Location = New System.Drawing.Point(81, 3)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(75, 23)
        Me.ClearButton.TabIndex = 3
        Me.ClearButton.Text = "Remove"
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'ConfigureButton
        '
        Me.ConfigureButton.Enabled = False
        Me.ConfigureButton.Location = New System.Drawing.Point(0, 3)
        Me.ConfigureButton.Name = "ConfigureButton"
        Me.ConfigureButton.Size = New System.Drawing.Size(75, 23)
        Me.ConfigureButton.TabIndex = 0
        Me.ConfigureButton.Text = "Preview..."
        Me.ConfigureButton.UseVisualStyleBackColor = True
        '
        'SourceFileDialog
        '
        Me.SourceFileDialog.Filter = "Excel 97-2003 files (*.xls)|*.xls|Excel 2007 files (*.xlsx)|*.xlsx"
        Me.SourceFileDialog.Title = "Open the Excel file"
        '
        'SourcePanel
        '
        Me.SourcePanel.Controls.Add(Me.SheetPanel)
        Me.SourcePanel.Controls.Add(Me.StatusPanel)
        Me.SourcePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourcePanel.Location = New System.Drawing.Point(0, 27)
        Me.SourcePanel.Name = "SourcePanel"
        Me.SourcePanel.Size = New System.Drawing.Size(630, 29)
        Me.SourcePanel.TabIndex = 1
        '
        'WarningLabel
        '
        Me.WarningLabel.AutoSize = True
        Me.WarningLabel.Location = New System.Drawing.Point(3, 71)
        Me.WarningLabel.Name = "WarningLabel"
        Me.WarningLabel.Size = New System.Drawing.Size(124, 13)
        Me.WarningLabel.TabIndex = 2
        Me.WarningLabel.Text = "Query Metadata from:"
        Me.WarningLabel.Visible = False
        '
        'InfoLabel
        '
        Me.InfoLabel.AutoSize = True
        Me.InfoLabel.Location = New System.Drawing.Point(3, 155)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(143, 13)
        Me.InfoLabel.TabIndex = 3
        Me.InfoLabel.Text = "Group Metadata export via:"
        Me.InfoLabel.Visible = False
        '
        'FirstModePanel
        '
        Me.FirstModePanel.Controls.Add(Me.FirstOptionsPanel)
        Me.FirstModePanel.Controls.Add(Me.AlternateModeRadio)
        Me.FirstModePanel.Controls.Add(Me.DefaultModeRadio)
        Me.FirstModePanel.Location = New System.Drawing.Point(75, 87)
        Me.FirstModePanel.Name = "FirstModePanel"
        Me.FirstModePanel.Size = New System.Drawing.Size(486, 60)
        Me.FirstModePanel.TabIndex = 4
        Me.FirstModePanel.Visible = False
        '
        'FirstOptionsPanel
        '
        Me.FirstOptionsPanel.Controls.Add(Me.ManageFirstButton)
        Me.FirstOptionsPanel.Controls.Add(Me.RefreshFirstButton)
        Me.FirstOptionsPanel.Controls.Add(Me.FirstSheetComboBox)
        Me.FirstOptionsPanel.Enabled = False
        Me.FirstOptionsPanel.Location = New System.Drawing.Point(209, 26)
        Me.FirstOptionsPanel.Name = "FirstOptionsPanel"
        Me.FirstOptionsPanel.Size = New System.Drawing.Size(273, 27)
        Me.FirstOptionsPanel.TabIndex = 17
        Me.FirstOptionsPanel.Visible = False
        '
        'ManageFirstButton
        '
        Me.ManageFirstButton.ImageKey = "Add"
        Me.ManageFirstButton.Location = New System.Drawing.Point(208, 2)
        Me.ManageFirstButton.Name = "ManageFirstButton"
        Me.ManageFirstButton.Size = New System.Drawing.Size(27, 24)
        Me.ManageFirstButton.TabIndex = 16
        Me.ManageFirstButton.Text = "..."
        Me.ManageFirstButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ManageFirstButton.UseVisualStyleBackColor = True
        Me.ManageFirstButton.Visible = False
        '
        'RefreshFirstButton
        '
        Me.RefreshFirstButton.ImageKey = "Add_20x18.png"
        Me.RefreshFirstButton.ImageList = Me.ButtonImages
        Me.RefreshFirstButton.Location = New System.Drawing.Point(240, 2)
        Me.RefreshFirstButton.Name = "RefreshFirstButton"
        Me.RefreshFirstButton.Size = New System.Drawing.Size(24, 24)
        Me.RefreshFirstButton.TabIndex = 15
        Me.RefreshFirstButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.RefreshFirstButton.UseVisualStyleBackColor = True
        Me.RefreshFirstButton.Visible = False
        '
        'ButtonImages
        '
        Me.ButtonImages.ImageStream = CType(resources.GetObject("ButtonImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImages.TransparentColor = System.Drawing.Color.Magenta
        Me.ButtonImages.Images.SetKeyName(0, "Add_20x18.png")
        '
        'FirstSheetComboBox
        '
        Me.FirstSheetComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FirstSheetComboBox.FormattingEnabled = True
        Me.FirstSheetComboBox.Location = New System.Drawing.Point(2, 3)
        Me.FirstSheetComboBox.Name = "FirstSheetComboBox"
        Me.FirstSheetComboBox.Size = New System.Drawing.Size(205, 21)
        Me.FirstSheetComboBox.TabIndex = 1
        '
        'AlternateModeRadio
        '
        Me.AlternateModeRadio.AutoSize = True
        Me.AlternateModeRadio.Location = New System.Drawing.Point(3, 30)
        Me.AlternateModeRadio.Name = "AlternateModeRadio"
        Me.AlternateModeRadio.Size = New System.Drawing.Size(193, 17)
        Me.AlternateModeRadio.TabIndex = 16
        Me.AlternateModeRadio.Text = "Retrieve and select from a dataview"
        Me.AlternateModeRadio.UseVisualStyleBackColor = True
        Me.AlternateModeRadio.Visible = False
        '
        'DefaultModeRadio
        '
        Me.DefaultModeRadio.AutoSize = True
        Me.DefaultModeRadio.Checked = True
        Me.DefaultModeRadio.Location = New System.Drawing.Point(3, 3)
        Me.DefaultModeRadio.Name = "DefaultModeRadio"
        Me.DefaultModeRadio.Size = New System.Drawing.Size(261, 17)
        Me.DefaultModeRadio.TabIndex = 15
        Me.DefaultModeRadio.TabStop = True
        Me.DefaultModeRadio.Text = "Item level, display list of metadata as columns"
        Me.DefaultModeRadio.UseVisualStyleBackColor = True
        Me.DefaultModeRadio.Visible = False
        '
        'SecondModePanel
        '
        Me.SecondModePanel.Controls.Add(Me.PrimaryModeRadio)
        Me.SecondModePanel.Controls.Add(Me.SecondOptionsPanel)
        Me.SecondModePanel.Controls.Add(Me.AlternateSecondRadio)
        Me.SecondModePanel.Controls.Add(Me.SecondaryModeRadio)
        Me.SecondModePanel.Location = New System.Drawing.Point(75, 171)
        Me.SecondModePanel.Name = "SecondModePanel"
        Me.SecondModePanel.Size = New System.Drawing.Size(489, 80)
        Me.SecondModePanel.TabIndex = 5
        Me.SecondModePanel.Visible = False
        '
        'PrimaryModeRadio
        '
        Me.PrimaryModeRadio.AutoSize = True
        Me.PrimaryModeRadio.Checked = True
        Me.PrimaryModeRadio.Location = New System.Drawing.Point(3, 3)
        Me.PrimaryModeRadio.Name = "PrimaryModeRadio"
        Me.PrimaryModeRadio.Size = New System.Drawing.Size(258, 17)
        Me.PrimaryModeRadio.TabIndex = 18
        Me.PrimaryModeRadio.TabStop = True
        Me.PrimaryModeRadio.Text = "Grouped by Library, List as column names"
        Me.PrimaryModeRadio.UseVisualStyleBackColor = True
        Me.PrimaryModeRadio.Visible = False
        '
        'SecondOptionsPanel
        '
        Me.SecondOptionsPanel.Controls.Add(Me.ManageSecondaryButton)
        Me.SecondOptionsPanel.Controls.Add(Me.RefreshSecondaryButton)
        Me.SecondOptionsPanel.Controls.Add(Me.SecondSheetComboBox)
        Me.SecondOptionsPanel.Enabled = False
        Me.SecondOptionsPanel.Location = New System.Drawing.Point(209, 49)
        Me.SecondOptionsPanel.Name = "SecondOptionsPanel"
        Me.SecondOptionsPanel.Size = New System.Drawing.Size(272, 27)
        Me.SecondOptionsPanel.TabIndex = 17
        Me.SecondOptionsPanel.Visible = False
        '
        'ManageSecondaryButton
        '
        Me.ManageSecondaryButton.ImageKey = "Add"
        Me.ManageSecondaryButton.Location = New System.Drawing.Point(208, 2)
        Me.ManageSecondaryButton.Name = "ManageSecondaryButton"
        Me.ManageSecondaryButton.Size = New System.Drawing.Size(27, 24)
        Me.ManageSecondaryButton.TabIndex = 17
        Me.ManageSecondaryButton.Text = "..."
        Me.ManageSecondaryButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ManageSecondaryButton.UseVisualStyleBackColor = True
        Me.ManageSecondaryButton.Visible = False
        '
        'RefreshSecondaryButton
        '
        Me.RefreshSecondaryButton.ImageKey = "Add_20x18.png"
        Me.RefreshSecondaryButton.ImageList = Me.ButtonImages
        Me.RefreshSecondaryButton.Location = New System.Drawing.Point(240, 2)
        Me.RefreshSecondaryButton.Name = "RefreshSecondaryButton"
        Me.RefreshSecondaryButton.Size = New System.Drawing.Size(24, 24)
        Me.RefreshSecondaryButton.TabIndex = 15
        Me.RefreshSecondaryButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.RefreshSecondaryButton.UseVisualStyleBackColor = True
        Me.RefreshSecondaryButton.Visible = False
        '
        'SecondSheetComboBox
        '
        Me.SecondSheetComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SecondSheetComboBox.FormattingEnabled = True
        Me.SecondSheetComboBox.Location = New System.Drawing.Point(2, 3)
        Me.SecondSheetComboBox.Name = "SecondSheetComboBox"
        Me.SecondSheetComboBox.Size = New System.Drawing.Size(205, 21)
        Me.SecondSheetComboBox.TabIndex = 1
        Me.SecondSheetComboBox.Visible = False
        '
        'AlternateSecondRadio
        '
        Me.AlternateSecondRadio.AutoSize = True
        Me.AlternateSecondRadio.Location = New System.Drawing.Point(3, 53)
        Me.AlternateSecondRadio.Name = "AlternateSecondRadio"
        Me.AlternateSecondRadio.Size = New System.Drawing.Size(193, 17)
        Me.AlternateSecondRadio.TabIndex = 16
        Me.AlternateSecondRadio.Text = "Retrieve and select from a dataview"
        Me.AlternateSecondRadio.UseVisualStyleBackColor = True
        Me.AlternateSecondRadio.Visible = False
        '
        'SecondaryModeRadio
        '
        Me.SecondaryModeRadio.AutoSize = True
        Me.SecondaryModeRadio.Location = New System.Drawing.Point(3, 26)
        Me.SecondaryModeRadio.Name = "SecondaryModeRadio"
        Me.SecondaryModeRadio.Size = New System.Drawing.Size(261, 17)
        Me.SecondaryModeRadio.TabIndex = 15
        Me.SecondaryModeRadio.Text = "Item level, display list of metadata as columns"
        Me.SecondaryModeRadio.UseVisualStyleBackColor = True
        Me.SecondaryModeRadio.Visible = False
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.FolderOptionsPanel)
        Me.ContentPanel.Controls.Add(Me.CreateUnavailableFoldersCheckBox)
        Me.ContentPanel.Controls.Add(Me.InfoIcon)
        Me.ContentPanel.Controls.Add(Me.FolderHintLabel)
        Me.ContentPanel.Controls.Add(Me.DividerGroupBox)
        Me.ContentPanel.Controls.Add(Me.WarningLabel)
        Me.ContentPanel.Controls.Add(Me.SecondModePanel)
        Me.ContentPanel.Controls.Add(Me.InfoLabel)
        Me.ContentPanel.Controls.Add(Me.FirstModePanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(0, 56)
        Me.ContentPanel.Name = "ContentPanel"
        Me.ContentPanel.Size = New System.Drawing.Size(630, 251)
        Me.ContentPanel.TabIndex = 6
        '
        'FolderOptionsPanel
        '
        Me.FolderOptionsPanel.Controls.Add(Me.CreateRootFolderRadio)
        Me.FolderOptionsPanel.Controls.Add(Me.FlatFolderRadio)
        Me.FolderOptionsPanel.Location = New System.Drawing.Point(333, 8)
        Me.FolderOptionsPanel.Name = "FolderOptionsPanel"
        Me.FolderOptionsPanel.Size = New System.Drawing.Size(96, 31)
        Me.FolderOptionsPanel.TabIndex = 7
        '
        'CreateRootFolderRadio
        '
        Me.CreateRootFolderRadio.AutoSize = True
        Me.CreateRootFolderRadio.Checked = True
        Me.CreateRootFolderRadio.Location = New System.Drawing.Point(3, 7)
        Me.CreateRootFolderRadio.Name = "CreateRootFolderRadio"
        Me.CreateRootFolderRadio.Size = New System.Drawing.Size(43, 17)
        Me.CreateRootFolderRadio.TabIndex = 13
        Me.CreateRootFolderRadio.TabStop = True
        Me.CreateRootFolderRadio.Text = "Files"
        Me.CreateRootFolderRadio.UseVisualStyleBackColor = True
        '
        'FlatFolderRadio
        '
        Me.FlatFolderRadio.AutoSize = True
        Me.FlatFolderRadio.Location = New System.Drawing.Point(55, 7)
        Me.FlatFolderRadio.Name = "FlatFolderRadio"
        Me.FlatFolderRadio.Size = New System.Drawing.Size(39, 17)
        Me.FlatFolderRadio.TabIndex = 14
        Me.FlatFolderRadio.Text = "All"
        Me.FlatFolderRadio.UseVisualStyleBackColor = True
        '
        'CreateUnavailableFoldersCheckBox
        '
        Me.CreateUnavailableFoldersCheckBox.Location = New System.Drawing.Point(6, 43)
        Me.CreateUnavailableFoldersCheckBox.Name = "CreateUnavailableFoldersCheckBox"
        Me.CreateUnavailableFoldersCheckBox.Size = New System.Drawing.Size(395, 22)
        Me.CreateUnavailableFoldersCheckBox.TabIndex = 15
        Me.CreateUnavailableFoldersCheckBox.Text = "Create folders with metadata value in case the folder already exists."
        Me.CreateUnavailableFoldersCheckBox.UseVisualStyleBackColor = True
        '
        'InfoIcon
        '
        Me.InfoIcon.Location = New System.Drawing.Point(436, 16)
        Me.InfoIcon.Name = "InfoIcon"
        Me.InfoIcon.Size = New System.Drawing.Size(16, 16)
        Me.InfoIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.InfoIcon.TabIndex = 12
        Me.InfoIcon.TabStop = False
        Me.HelpToolTip.SetToolTip(Me.InfoIcon, resources.GetString("InfoIcon.ToolTip"))
        '
        'FolderHintLabel
        '
        Me.FolderHintLabel.AutoSize = True
        Me.FolderHintLabel.Location = New System.Drawing.Point(3, 17)
        Me.FolderHintLabel.Name = "FolderHintLabel"
        Me.FolderHintLabel.Size = New System.Drawing.Size(317, 13)
        Me.FolderHintLabel.TabIndex = 11
        Me.FolderHintLabel.Text = "When creating folders, determine naming collision with existing folders via: "
        '
        'DividerGroupBox
        '
        Me.DividerGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.DividerGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.DividerGroupBox.Name = "DividerGroupBox"
        Me.DividerGroupBox.Size = New System.Drawing.Size(630, 2)
        Me.DividerGroupBox.TabIndex = 10
        Me.DividerGroupBox.TabStop = False
        '
        'SampleMenu
        '
        Me.SampleMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveSampleMenuItem, Me.SaveAltSampleMenuItem})
        Me.SampleMenu.Name = "SampleMenu"
        Me.SampleMenu.Size = New System.Drawing.Size(117, 48)
        Me.SampleMenu.Text = "SmexExportContext"
        '
        'SaveSampleMenuItem
        '
        Me.SaveSampleMenuItem.Name = "SaveSampleMenuItem"
        Me.SaveSampleMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.SaveSampleMenuItem.Text = "Metadata.xml"
        '
        'SaveAltSampleMenuItem
        '
        Me.SaveAltSampleMenuItem.Name = "SaveAltSampleMenuItem"
        Me.SaveAltSampleMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.SaveAltSampleMenuItem.Text = "Content.xml"
        '
        'MetadataSourcePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.SourcePanel)
        Me.Controls.Add(Me.FilePanel)
        SetPageTitle(ResourceStrings.PageTitle())
        Me.Font = New System.Drawing.Font(ResourceStrings.DefaultFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "MetadataSourcePage"
        Me.Size = New System.Drawing.Size(630, 307)
        SetPageDescription(ResourceStrings.PageDescription())
        Me.SheetPanel.ResumeLayout(False)
        Me.SheetPanel.PerformLayout()
        Me.FilePanel.ResumeLayout(False)
        Me.FilePanel.PerformLayout()
        Me.StatusPanel.ResumeLayout(False)
        Me.StatusPanel.PerformLayout()
        Me.SourcePanel.ResumeLayout(False)
        Me.FirstModePanel.ResumeLayout(False)
        Me.FirstModePanel.PerformLayout()
        Me.FirstOptionsPanel.ResumeLayout(False)
        Me.SecondModePanel.ResumeLayout(False)
        Me.SecondModePanel.PerformLayout()
        Me.SecondOptionsPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.ContentPanel.PerformLayout()
        Me.FolderOptionsPanel.ResumeLayout(False)
        Me.FolderOptionsPanel.PerformLayout()
        CType(Me.InfoIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SampleMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SheetPanel As System.Windows.Forms.Panel
    Friend WithEvents SheetComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SheetLabel As System.Windows.Forms.Label
    Friend WithEvents FilePanel As System.Windows.Forms.Panel
    Friend WithEvents FileLabel As System.Windows.Forms.Label
    Friend WithEvents FilePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents StatusPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents ConfigureButton As System.Windows.Forms.Button
    Friend WithEvents SourceFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SourcePanel As System.Windows.Forms.Panel
    Friend WithEvents WarningLabel As System.Windows.Forms.Label
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents FirstModePanel As System.Windows.Forms.Panel
    Friend WithEvents FirstOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents RefreshFirstButton As System.Windows.Forms.Button
    Friend WithEvents FirstSheetComboBox As System.Windows.Forms.ComboBox
    Private WithEvents AlternateModeRadio As System.Windows.Forms.RadioButton
    Private WithEvents DefaultModeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonImages As System.Windows.Forms.ImageList
    Friend WithEvents SecondModePanel As System.Windows.Forms.Panel
    Friend WithEvents SecondOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents RefreshSecondaryButton As System.Windows.Forms.Button
    Friend WithEvents SecondSheetComboBox As System.Windows.Forms.ComboBox
    Private WithEvents AlternateSecondRadio As System.Windows.Forms.RadioButton
    Private WithEvents SecondaryModeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ManageFirstButton As System.Windows.Forms.Button
    Friend WithEvents ManageSecondaryButton As System.Windows.Forms.Button
    Private WithEvents PrimaryModeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents DividerGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SampleButton As System.Windows.Forms.Button
    Friend WithEvents SampleMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SaveSampleMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAltSampleMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddSheetButton As System.Windows.Forms.Button
    Friend WithEvents InfoIcon As System.Windows.Forms.PictureBox
    Friend WithEvents FlatFolderRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CreateRootFolderRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FolderHintLabel As System.Windows.Forms.Label
    Friend WithEvents CreateUnavailableFoldersCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents FolderOptionsPanel As System.Windows.Forms.Panel
End Class
End Namespace
