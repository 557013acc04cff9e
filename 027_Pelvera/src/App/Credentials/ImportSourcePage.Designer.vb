Namespace App.Credentials
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportSourcePage
    Inherits ReportData.WizardPageBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportSourcePage))
        Me.PathLabel = New System.Windows.Forms.Label()
        Me.PathTextBox = New System.Windows.Forms.TextBox()
        Me.PathPanel = New System.Windows.Forms.Panel()
        Me.MenuButton = New System.Windows.Forms.Button()
        Me.DetailsButton = New System.Windows.Forms.Button()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.FileOpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.OptionsPanel = New System.Windows.Forms.Panel()
        Me.SpareButton = New System.Windows.Forms.Button()
        Me.HeaderOptionsPanel = New System.Windows.Forms.Panel()
        Me.FirstRowHeaderRadio = New System.Windows.Forms.RadioButton()
        Me.CustomHeaderRadio = New System.Windows.Forms.RadioButton()
        Me.NoHeaderRadio = New System.Windows.Forms.RadioButton()
        Me.HeaderHintLabel = New System.Windows.Forms.Label()
        Me.SelectAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.FormatLabel = New System.Windows.Forms.Label()
        Me.DateFormatComboBox = New System.Windows.Forms.ComboBox()
        Me.NumberFormatComboBox = New System.Windows.Forms.ComboBox()
        Me.ColumnModePanel = New System.Windows.Forms.Panel()
        Me.ColumnsAllRadio = New System.Windows.Forms.RadioButton()
        Me.ColumnsSelectedRadio = New System.Windows.Forms.RadioButton()
        Me.ColumnsCheckAllRadio = New System.Windows.Forms.RadioButton()
        Me.DefaultModeRadio = New System.Windows.Forms.RadioButton()
        Me.ColumnsHintLabel = New System.Windows.Forms.Label()
        Me.ColumnsHeadingLabel = New System.Windows.Forms.Label()
        Me.ColumnCheckList = New System.Windows.Forms.CheckedListBox()
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.SheetPanel = New System.Windows.Forms.Panel()
        Me.AddSheetButton = New System.Windows.Forms.Button()
        Me.SheetComboBox = New System.Windows.Forms.ComboBox()
        Me.SheetLabel = New System.Windows.Forms.Label()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.PreviewButton = New System.Windows.Forms.Button()
        Me.FooterGroupBox = New System.Windows.Forms.GroupBox()
        Me.GroupContentPanel = New System.Windows.Forms.Panel()
        Me.ReplacePanel = New System.Windows.Forms.Panel()
        Me.RememberPathCheckBox = New System.Windows.Forms.CheckBox()
        Me.ActionContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SampleTextMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SampleBinaryMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreviewUrlPanel = New System.Windows.Forms.Panel()
        Me.HelpLinkPictureBox = New System.Windows.Forms.PictureBox()
        Me.ConnectionNoteLabel = New System.Windows.Forms.Label()
        Me.SiteCredentialsPanel = New System.Windows.Forms.Panel()
        Me.ManageProfilesButton = New System.Windows.Forms.Button()
        Me.ServerComboBox = New System.Windows.Forms.ComboBox()
        Me.ServerLabel = New System.Windows.Forms.Label()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.SiteUrlLabel = New System.Windows.Forms.Label()
        Me.AuthDescriptionLabel = New System.Windows.Forms.Label()
        Me.CustomCredentialsRadio = New System.Windows.Forms.RadioButton()
        Me.AuthHintLabel = New System.Windows.Forms.Label()
        Me.CurrentUserRadio = New System.Windows.Forms.RadioButton()
        Me.DatabaseTitleLabel = New System.Windows.Forms.Label()
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.PathPanel.SuspendLayout()
        Me.OptionsPanel.SuspendLayout()
        Me.HeaderOptionsPanel.SuspendLayout()
        Me.ColumnModePanel.SuspendLayout()
        Me.FooterPanel.SuspendLayout()
        Me.SheetPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.FooterGroupBox.SuspendLayout()
        Me.ReplacePanel.SuspendLayout()
        Me.ActionContextMenu.SuspendLayout()
        Me.PreviewUrlPanel.SuspendLayout()
        CType(Me.HelpLinkPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SiteCredentialsPanel.SuspendLayout()
        Me.SuspendLayout()
        'PathLabel
        Me.PathLabel.AutoSize = True
        Me.PathLabel.Location = New System.Drawing.Point(2, 6)
        Me.PathLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.PathLabel.Name = "PathLabel"
        Me.PathLabel.Size = New System.Drawing.Size(60, 13)
        Me.PathLabel.TabIndex = 0
        Me.PathLabel.Text = "Source file"
        'PathTextBox
        Me.PathTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PathTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.PathTextBox.Location = New System.Drawing.Point(74, 3)
        Me.PathTextBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PathTextBox.Name = "PathTextBox"
        Me.PathTextBox.ReadOnly = True
        Me.PathTextBox.Size = New System.Drawing.Size(386, 21)
        Me.PathTextBox.TabIndex = 1
        'PathPanel
        Me.PathPanel.Controls.Add(Me.MenuButton)
        Me.PathPanel.Controls.Add(Me.DetailsButton)
        Me.PathPanel.Controls.Add(Me.PathLabel)
        Me.PathPanel.Controls.Add(Me.PathTextBox)
        Me.PathPanel.Controls.Add(Me.BrowseButton)
        Me.PathPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PathPanel.Location = New System.Drawing.Point(0, 0)
        Me.PathPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PathPanel.Name = "PathPanel"
        Me.PathPanel.Size = New System.Drawing.Size(630, 27)
        Me.PathPanel.TabIndex = 0
        'MenuButton
        Me.MenuButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MenuButton.Image = CType(resources.GetObject("hdg.Image"), System.Drawing.Image)
        Me.MenuButton.Location = New System.Drawing.Point(495, 2)
        Me.MenuButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MenuButton.Name = "MenuButton"
        Me.MenuButton.Size = New System.Drawing.Size(35, 24)
        Me.MenuButton.TabIndex = 5
        Me.MenuButton.UseVisualStyleBackColor = True
        'DetailsButton
        Me.DetailsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DetailsButton.Enabled = False
        Me.DetailsButton.Location = New System.Drawing.Point(534, 1)
        Me.DetailsButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.DetailsButton.Name = "DetailsButton"
        Me.DetailsButton.Size = New System.Drawing.Size(95, 24)
        Me.DetailsButton.TabIndex = 3
        Me.DetailsButton.Text = "Load file"
        Me.DetailsButton.UseVisualStyleBackColor = True
        Me.DetailsButton.Visible = False
        'BrowseButton
        Me.BrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseButton.Location = New System.Drawing.Point(464, 2)
        Me.BrowseButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = "..."
        Me.BrowseButton.UseVisualStyleBackColor = True
        'FileOpenDialog
        Me.FileOpenDialog.Filter = "Excel(*.xls,*.xlsx)|*.xls*"
        Me.FileOpenDialog.Title = "Select a excel file"
        'OptionsPanel
        Me.OptionsPanel.Controls.Add(Me.SpareButton)
        Me.OptionsPanel.Controls.Add(Me.HeaderOptionsPanel)
        Me.OptionsPanel.Controls.Add(Me.HeaderHintLabel)
        Me.OptionsPanel.Controls.Add(Me.SelectAllCheckBox)
        Me.OptionsPanel.Controls.Add(Me.FormatLabel)
        Me.OptionsPanel.Controls.Add(Me.DateFormatComboBox)
        Me.OptionsPanel.Controls.Add(Me.NumberFormatComboBox)
        Me.OptionsPanel.Controls.Add(Me.ColumnModePanel)
        Me.OptionsPanel.Controls.Add(Me.ColumnsHintLabel)
        Me.OptionsPanel.Controls.Add(Me.ColumnsHeadingLabel)
        Me.OptionsPanel.Controls.Add(Me.ColumnCheckList)
        Me.OptionsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptionsPanel.Enabled = False
        Me.OptionsPanel.Location = New System.Drawing.Point(0, 74)
        Me.OptionsPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.OptionsPanel.Name = "OptionsPanel"
        Me.OptionsPanel.Size = New System.Drawing.Size(630, 233)
        Me.OptionsPanel.TabIndex = 3
        'SpareButton
        Me.SpareButton.Enabled = False
        Me.SpareButton.Location = New System.Drawing.Point(521, 209)
        Me.SpareButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SpareButton.Name = "SpareButton"
        Me.SpareButton.Size = New System.Drawing.Size(107, 23)
        Me.SpareButton.TabIndex = 57
        Me.SpareButton.Text = "Copy from existing"
        Me.SpareButton.UseVisualStyleBackColor = True
        Me.SpareButton.Visible = False
        'HeaderOptionsPanel
        Me.HeaderOptionsPanel.Controls.Add(Me.FirstRowHeaderRadio)
        Me.HeaderOptionsPanel.Controls.Add(Me.CustomHeaderRadio)
        Me.HeaderOptionsPanel.Controls.Add(Me.NoHeaderRadio)
        Me.HeaderOptionsPanel.Location = New System.Drawing.Point(7, 124)
        Me.HeaderOptionsPanel.Name = "HeaderOptionsPanel"
        Me.HeaderOptionsPanel.Size = New System.Drawing.Size(614, 70)
        Me.HeaderOptionsPanel.TabIndex = 54
        Me.HeaderOptionsPanel.Visible = False
        'FirstRowHeaderRadio
        Me.FirstRowHeaderRadio.AutoSize = True
        Me.FirstRowHeaderRadio.Location = New System.Drawing.Point(3, 3)
        Me.FirstRowHeaderRadio.Name = "FirstRowHeaderRadio"
        Me.FirstRowHeaderRadio.Size = New System.Drawing.Size(250, 17)
        Me.FirstRowHeaderRadio.TabIndex = 51
        Me.FirstRowHeaderRadio.Text = "Update imported records and insert new records"
        Me.FirstRowHeaderRadio.UseVisualStyleBackColor = True
        'CustomHeaderRadio
        Me.CustomHeaderRadio.AutoSize = True
        Me.CustomHeaderRadio.Location = New System.Drawing.Point(3, 22)
        Me.CustomHeaderRadio.Name = "CustomHeaderRadio"
        Me.CustomHeaderRadio.Size = New System.Drawing.Size(531, 17)
        Me.CustomHeaderRadio.TabIndex = 52
        Me.CustomHeaderRadio.Text = "Update imported records and delete other records that are not imported in this loa" & _
            "d process"
        Me.CustomHeaderRadio.UseVisualStyleBackColor = True
        'NoHeaderRadio
        Me.NoHeaderRadio.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.NoHeaderRadio.Checked = True
        Me.NoHeaderRadio.Location = New System.Drawing.Point(3, 40)
        Me.NoHeaderRadio.Name = "NoHeaderRadio"
        Me.NoHeaderRadio.Size = New System.Drawing.Size(605, 30)
        Me.NoHeaderRadio.TabIndex = 53
        Me.NoHeaderRadio.TabStop = True
        Me.NoHeaderRadio.Text = "Insert only new records and leave the existing records without update"
        Me.NoHeaderRadio.UseVisualStyleBackColor = True
        'HeaderHintLabel
        Me.HeaderHintLabel.AutoSize = True
        Me.HeaderHintLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderHintLabel.Location = New System.Drawing.Point(2, 109)
        Me.HeaderHintLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.HeaderHintLabel.Name = "HeaderHintLabel"
        Me.HeaderHintLabel.Size = New System.Drawing.Size(456, 13)
        Me.HeaderHintLabel.TabIndex = 50
        Me.HeaderHintLabel.Text = "Select the loading option for the following fields to avoid duplicates record cre" & _
            "ation"
        Me.HeaderHintLabel.Visible = False
        'SelectAllCheckBox
        Me.SelectAllCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectAllCheckBox.AutoSize = True
        Me.SelectAllCheckBox.Location = New System.Drawing.Point(554, 93)
        Me.SelectAllCheckBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SelectAllCheckBox.Name = "SelectAllCheckBox"
        Me.SelectAllCheckBox.Size = New System.Drawing.Size(68, 17)
        Me.SelectAllCheckBox.TabIndex = 8
        Me.SelectAllCheckBox.Text = "Uncheck"
        Me.SelectAllCheckBox.UseVisualStyleBackColor = True
        'FormatLabel
        Me.FormatLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FormatLabel.AutoSize = True
        Me.FormatLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormatLabel.Location = New System.Drawing.Point(2, 215)
        Me.FormatLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormatLabel.Name = "FormatLabel"
        Me.FormatLabel.Size = New System.Drawing.Size(134, 13)
        Me.FormatLabel.TabIndex = 11
        Me.FormatLabel.Text = "Date format in list is as"
        'DateFormatComboBox
        Me.DateFormatComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DateFormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DateFormatComboBox.FormattingEnabled = True
        Me.DateFormatComboBox.Items.AddRange(New Object() {"", "01/01/4712 BC", "12/30/1899", "01/01/1800", "01/01/1852", "01/01/1990", "01/01/0100", "12/31/9999", "01/01/1999", "01/01/1600", "01/01/1601", "01/01/1970", "01/01/1742", "01/01/1857", "01/01/1900"})
        Me.DateFormatComboBox.Location = New System.Drawing.Point(253, 212)
        Me.DateFormatComboBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.DateFormatComboBox.Name = "DateFormatComboBox"
        Me.DateFormatComboBox.Size = New System.Drawing.Size(83, 21)
        Me.DateFormatComboBox.TabIndex = 10
        'NumberFormatComboBox
        Me.NumberFormatComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NumberFormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NumberFormatComboBox.FormattingEnabled = True
        Me.NumberFormatComboBox.Items.AddRange(New Object() {"int8", "uint8", "int16", "uint16", "int24", "uint24", "int32", "uint32", "decimal", "real7", "real15", "currency", "date", "datetime", "calculated", "text8", "longtext", "enumeration", "counter", "boolean", "image", "binary", "pickerFromList", "pickerFromUrl"})
        Me.NumberFormatComboBox.Location = New System.Drawing.Point(138, 212)
        Me.NumberFormatComboBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.NumberFormatComboBox.Name = "NumberFormatComboBox"
        Me.NumberFormatComboBox.Size = New System.Drawing.Size(110, 21)
        Me.NumberFormatComboBox.TabIndex = 9
        'ColumnModePanel
        Me.ColumnModePanel.Controls.Add(Me.ColumnsAllRadio)
        Me.ColumnModePanel.Controls.Add(Me.ColumnsSelectedRadio)
        Me.ColumnModePanel.Controls.Add(Me.ColumnsCheckAllRadio)
        Me.ColumnModePanel.Controls.Add(Me.DefaultModeRadio)
        Me.ColumnModePanel.Location = New System.Drawing.Point(11, 17)
        Me.ColumnModePanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ColumnModePanel.Name = "ColumnModePanel"
        Me.ColumnModePanel.Size = New System.Drawing.Size(199, 92)
        Me.ColumnModePanel.TabIndex = 5
        'ColumnsAllRadio
        Me.ColumnsAllRadio.AutoSize = True
        Me.ColumnsAllRadio.Dock = System.Windows.Forms.DockStyle.Top
        Me.ColumnsAllRadio.Location = New System.Drawing.Point(0, 66)
        Me.ColumnsAllRadio.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ColumnsAllRadio.Name = "ColumnsAllRadio"
        Me.ColumnsAllRadio.Padding = New System.Windows.Forms.Padding(0, 3, 0, 2)
        Me.ColumnsAllRadio.Size = New System.Drawing.Size(199, 22)
        Me.ColumnsAllRadio.TabIndex = 4
        Me.ColumnsAllRadio.Text = "Remove unwanted files"
        Me.ColumnsAllRadio.UseVisualStyleBackColor = True
        'ColumnsSelectedRadio
        Me.ColumnsSelectedRadio.AutoSize = True
        Me.ColumnsSelectedRadio.Dock = System.Windows.Forms.DockStyle.Top
        Me.ColumnsSelectedRadio.Location = New System.Drawing.Point(0, 44)
        Me.ColumnsSelectedRadio.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ColumnsSelectedRadio.Name = "ColumnsSelectedRadio"
        Me.ColumnsSelectedRadio.Padding = New System.Windows.Forms.Padding(0, 3, 0, 2)
        Me.ColumnsSelectedRadio.Size = New System.Drawing.Size(199, 22)
        Me.ColumnsSelectedRadio.TabIndex = 3
        Me.ColumnsSelectedRadio.Text = "Add files"
        Me.ColumnsSelectedRadio.UseVisualStyleBackColor = True
        'ColumnsCheckAllRadio
        Me.ColumnsCheckAllRadio.AutoSize = True
        Me.ColumnsCheckAllRadio.Dock = System.Windows.Forms.DockStyle.Top
        Me.ColumnsCheckAllRadio.Location = New System.Drawing.Point(0, 22)
        Me.ColumnsCheckAllRadio.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ColumnsCheckAllRadio.Name = "ColumnsCheckAllRadio"
        Me.ColumnsCheckAllRadio.Padding = New System.Windows.Forms.Padding(0, 3, 0, 2)
        Me.ColumnsCheckAllRadio.Size = New System.Drawing.Size(199, 22)
        Me.ColumnsCheckAllRadio.TabIndex = 2
        Me.ColumnsCheckAllRadio.Text = "Replace files"
        Me.ColumnsCheckAllRadio.UseVisualStyleBackColor = True
        'DefaultModeRadio
        Me.DefaultModeRadio.AutoSize = True
        Me.DefaultModeRadio.Checked = True
        Me.DefaultModeRadio.Dock = System.Windows.Forms.DockStyle.Top
        Me.DefaultModeRadio.Location = New System.Drawing.Point(0, 0)
        Me.DefaultModeRadio.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.DefaultModeRadio.Name = "DefaultModeRadio"
        Me.DefaultModeRadio.Padding = New System.Windows.Forms.Padding(0, 3, 0, 2)
        Me.DefaultModeRadio.Size = New System.Drawing.Size(199, 22)
        Me.DefaultModeRadio.TabIndex = 1
        Me.DefaultModeRadio.TabStop = True
        Me.DefaultModeRadio.Text = "Do not change files in this library"
        Me.DefaultModeRadio.UseVisualStyleBackColor = True
        'ColumnsHintLabel
        Me.ColumnsHintLabel.AutoSize = True
        Me.ColumnsHintLabel.Location = New System.Drawing.Point(215, 2)
        Me.ColumnsHintLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ColumnsHintLabel.Name = "ColumnsHintLabel"
        Me.ColumnsHintLabel.Size = New System.Drawing.Size(126, 13)
        Me.ColumnsHintLabel.TabIndex = 6
        Me.ColumnsHintLabel.Text = "Update document libraries"
        'ColumnsHeadingLabel
        Me.ColumnsHeadingLabel.AutoSize = True
        Me.ColumnsHeadingLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColumnsHeadingLabel.Location = New System.Drawing.Point(2, 3)
        Me.ColumnsHeadingLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ColumnsHeadingLabel.Name = "ColumnsHeadingLabel"
        Me.ColumnsHeadingLabel.Size = New System.Drawing.Size(171, 13)
        Me.ColumnsHeadingLabel.TabIndex = 4
        Me.ColumnsHeadingLabel.Text = "Select fields to be exported"
        'ColumnCheckList
        Me.ColumnCheckList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColumnCheckList.FormattingEnabled = True
        Me.ColumnCheckList.IntegralHeight = False
        Me.ColumnCheckList.Location = New System.Drawing.Point(217, 18)
        Me.ColumnCheckList.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ColumnCheckList.Name = "ColumnCheckList"
        Me.ColumnCheckList.Size = New System.Drawing.Size(333, 91)
        Me.ColumnCheckList.TabIndex = 7
        'FooterPanel
        Me.FooterPanel.Controls.Add(Me.SheetPanel)
        Me.FooterPanel.Controls.Add(Me.ActionPanel)
        Me.FooterPanel.Controls.Add(Me.FooterGroupBox)
        Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FooterPanel.Location = New System.Drawing.Point(0, 45)
        Me.FooterPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.FooterPanel.Name = "FooterPanel"
        Me.FooterPanel.Size = New System.Drawing.Size(630, 29)
        Me.FooterPanel.TabIndex = 4
        'SheetPanel
        Me.SheetPanel.Controls.Add(Me.AddSheetButton)
        Me.SheetPanel.Controls.Add(Me.SheetComboBox)
        Me.SheetPanel.Controls.Add(Me.SheetLabel)
        Me.SheetPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetPanel.Enabled = False
        Me.SheetPanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SheetPanel.Name = "SheetPanel"
        Me.SheetPanel.Size = New System.Drawing.Size(464, 27)
        Me.SheetPanel.TabIndex = 8
        'AddSheetButton
        Me.AddSheetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddSheetButton.Location = New System.Drawing.Point(433, 1)
        Me.AddSheetButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.AddSheetButton.Name = "AddSheetButton"
        Me.AddSheetButton.Size = New System.Drawing.Size(27, 24)
        Me.AddSheetButton.TabIndex = 3
        Me.AddSheetButton.Text = "..."
        Me.AddSheetButton.UseVisualStyleBackColor = True
        'SheetComboBox
        Me.SheetComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SheetComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SheetComboBox.FormattingEnabled = True
        Me.SheetComboBox.Location = New System.Drawing.Point(74, 3)
        Me.SheetComboBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SheetComboBox.Name = "SheetComboBox"
        Me.SheetComboBox.Size = New System.Drawing.Size(355, 21)
        Me.SheetComboBox.TabIndex = 1
        'SheetLabel
        Me.SheetLabel.AutoSize = True
        Me.SheetLabel.Location = New System.Drawing.Point(2, 6)
        Me.SheetLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.SheetLabel.Name = "SheetLabel"
        Me.SheetLabel.Size = New System.Drawing.Size(72, 13)
        Me.SheetLabel.TabIndex = 0
        Me.SheetLabel.Text = "Folder path"
        'ActionPanel
        Me.ActionPanel.Controls.Add(Me.StatusLabel)
        Me.ActionPanel.Controls.Add(Me.ClearButton)
        Me.ActionPanel.Controls.Add(Me.PreviewButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ActionPanel.Location = New System.Drawing.Point(464, 0)
        Me.ActionPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(166, 27)
        Me.ActionPanel.TabIndex = 7
        'StatusLabel
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(236, 7)
        Me.StatusLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 6
        'ClearButton
        Me.ClearButton.Enabled = False
        Me.ClearButton.Location = New System.Drawing.Point(87, 2)
        Me.ClearButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(77, 23)
        Me.ClearButton.TabIndex = 3
        Me.ClearButton.Text = "Cancel load"
        Me.ClearButton.UseVisualStyleBackColor = True
        'PreviewButton
        Me.PreviewButton.Enabled = False
        Me.PreviewButton.Location = New System.Drawing.Point(5, 3)
        Me.PreviewButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PreviewButton.Name = "PreviewButton"
        Me.PreviewButton.Size = New System.Drawing.Size(77, 23)
        Me.PreviewButton.TabIndex = 0
        Me.PreviewButton.Text = "Preview data"
        Me.PreviewButton.UseVisualStyleBackColor = True
        'FooterGroupBox
        Me.FooterGroupBox.Controls.Add(Me.GroupContentPanel)
        Me.FooterGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FooterGroupBox.Location = New System.Drawing.Point(0, 27)
        Me.FooterGroupBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.FooterGroupBox.Name = "FooterGroupBox"
        Me.FooterGroupBox.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.FooterGroupBox.Size = New System.Drawing.Size(630, 2)
        Me.FooterGroupBox.TabIndex = 9
        Me.FooterGroupBox.TabStop = False
        'GroupContentPanel
        Me.GroupContentPanel.Location = New System.Drawing.Point(0, 2)
        Me.GroupContentPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupContentPanel.Name = "GroupContentPanel"
        Me.GroupContentPanel.Size = New System.Drawing.Size(533, 19)
        Me.GroupContentPanel.TabIndex = 5
        'ReplacePanel
        Me.ReplacePanel.Controls.Add(Me.RememberPathCheckBox)
        Me.ReplacePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ReplacePanel.Location = New System.Drawing.Point(0, 27)
        Me.ReplacePanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ReplacePanel.Name = "ReplacePanel"
        Me.ReplacePanel.Size = New System.Drawing.Size(630, 18)
        Me.ReplacePanel.TabIndex = 1
        'RememberPathCheckBox
        Me.RememberPathCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RememberPathCheckBox.AutoSize = True
        Me.RememberPathCheckBox.Checked = True
        Me.RememberPathCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RememberPathCheckBox.Location = New System.Drawing.Point(74, 0)
        Me.RememberPathCheckBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.RememberPathCheckBox.Name = "RememberPathCheckBox"
        Me.RememberPathCheckBox.Size = New System.Drawing.Size(214, 17)
        Me.RememberPathCheckBox.TabIndex = 50
        Me.RememberPathCheckBox.Text = "Use default location for document libraries"
        Me.RememberPathCheckBox.UseVisualStyleBackColor = True
        'ActionContextMenu
        Me.ActionContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SampleTextMenuItem, Me.SampleBinaryMenuItem})
        Me.ActionContextMenu.Name = "tagContextMenuStrip"
        Me.ActionContextMenu.Size = New System.Drawing.Size(111, 48)
        'SampleTextMenuItem
        Me.SampleTextMenuItem.Name = "SampleTextMenuItem"
        Me.SampleTextMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.SampleTextMenuItem.Text = "Example"
        'SampleBinaryMenuItem
        Me.SampleBinaryMenuItem.Name = "SampleBinaryMenuItem"
        Me.SampleBinaryMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.SampleBinaryMenuItem.Text = "Empty"
        'PreviewUrlPanel
        Me.PreviewUrlPanel.Controls.Add(Me.HelpLinkPictureBox)
        Me.PreviewUrlPanel.Controls.Add(Me.ConnectionNoteLabel)
        Me.PreviewUrlPanel.Controls.Add(Me.SiteCredentialsPanel)
        Me.PreviewUrlPanel.Controls.Add(Me.AuthDescriptionLabel)
        Me.PreviewUrlPanel.Controls.Add(Me.CustomCredentialsRadio)
        Me.PreviewUrlPanel.Controls.Add(Me.AuthHintLabel)
        Me.PreviewUrlPanel.Controls.Add(Me.CurrentUserRadio)
        Me.PreviewUrlPanel.Controls.Add(Me.DatabaseTitleLabel)
        Me.PreviewUrlPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PreviewUrlPanel.Location = New System.Drawing.Point(0, 74)
        Me.PreviewUrlPanel.Name = "PreviewUrlPanel"
        Me.PreviewUrlPanel.Size = New System.Drawing.Size(630, 233)
        Me.PreviewUrlPanel.TabIndex = 20
        Me.PreviewUrlPanel.Visible = False
        'HelpLinkPictureBox
        Me.HelpLinkPictureBox.Image = Global.My.Resources.Resources.ViewSampleFilesIcon
        Me.HelpLinkPictureBox.Location = New System.Drawing.Point(300, 114)
        Me.HelpLinkPictureBox.Name = "HelpLinkPictureBox"
        Me.HelpLinkPictureBox.Size = New System.Drawing.Size(18, 17)
        Me.HelpLinkPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.HelpLinkPictureBox.TabIndex = 46
        Me.HelpLinkPictureBox.TabStop = False
        Me.HelpLinkPictureBox.Visible = False
        'ConnectionNoteLabel
        Me.ConnectionNoteLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConnectionNoteLabel.Location = New System.Drawing.Point(22, 206)
        Me.ConnectionNoteLabel.Name = "ConnectionNoteLabel"
        Me.ConnectionNoteLabel.Size = New System.Drawing.Size(606, 26)
        Me.ConnectionNoteLabel.TabIndex = 50
        Me.ConnectionNoteLabel.Text = "If your SharePoint server is configured to generate thumbnail image or preview im" & _
            "age for photo or video, video length, you can select them"
        'SiteCredentialsPanel
        Me.SiteCredentialsPanel.Controls.Add(Me.ManageProfilesButton)
        Me.SiteCredentialsPanel.Controls.Add(Me.ServerComboBox)
        Me.SiteCredentialsPanel.Controls.Add(Me.ServerLabel)
        Me.SiteCredentialsPanel.Controls.Add(Me.PasswordTextBox)
        Me.SiteCredentialsPanel.Controls.Add(Me.PasswordLabel)
        Me.SiteCredentialsPanel.Controls.Add(Me.SiteUrlLabel)
        Me.SiteCredentialsPanel.Enabled = False
        Me.SiteCredentialsPanel.Location = New System.Drawing.Point(74, 130)
        Me.SiteCredentialsPanel.Name = "SiteCredentialsPanel"
        Me.SiteCredentialsPanel.Size = New System.Drawing.Size(386, 75)
        Me.SiteCredentialsPanel.TabIndex = 49
        'ManageProfilesButton
        Me.ManageProfilesButton.ImageKey = "CSLInfo.bmp"
        Me.ManageProfilesButton.Location = New System.Drawing.Point(338, 4)
        Me.ManageProfilesButton.Name = "ManageProfilesButton"
        Me.ManageProfilesButton.Size = New System.Drawing.Size(28, 23)
        Me.ManageProfilesButton.TabIndex = 16
        Me.ManageProfilesButton.Text = "..."
        Me.ManageProfilesButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ManageProfilesButton.UseVisualStyleBackColor = True
        'ServerComboBox
        Me.ServerComboBox.FormattingEnabled = True
        Me.ServerComboBox.Location = New System.Drawing.Point(75, 5)
        Me.ServerComboBox.Name = "ServerComboBox"
        Me.ServerComboBox.Size = New System.Drawing.Size(257, 21)
        Me.ServerComboBox.TabIndex = 1
        'ServerLabel
        Me.ServerLabel.AutoSize = True
        Me.ServerLabel.Location = New System.Drawing.Point(73, 29)
        Me.ServerLabel.Name = "ServerLabel"
        Me.ServerLabel.Size = New System.Drawing.Size(259, 13)
        Me.ServerLabel.TabIndex = 9
        Me.ServerLabel.Text = "https://www.intranet.example /sites/new site1"
        'PasswordTextBox
        Me.PasswordTextBox.Location = New System.Drawing.Point(75, 50)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(257, 21)
        Me.PasswordTextBox.TabIndex = 10
        Me.PasswordTextBox.UseSystemPasswordChar = True
        'PasswordLabel
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(3, 53)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(57, 13)
        Me.PasswordLabel.TabIndex = 2
        Me.PasswordLabel.Text = "Password"
        'SiteUrlLabel
        Me.SiteUrlLabel.AutoSize = True
        Me.SiteUrlLabel.Location = New System.Drawing.Point(3, 8)
        Me.SiteUrlLabel.Name = "SiteUrlLabel"
        Me.SiteUrlLabel.Size = New System.Drawing.Size(62, 13)
        Me.SiteUrlLabel.TabIndex = 0
        Me.SiteUrlLabel.Text = "Site URL:"
        'AuthDescriptionLabel
        Me.AuthDescriptionLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AuthDescriptionLabel.Location = New System.Drawing.Point(22, 88)
        Me.AuthDescriptionLabel.Name = "AuthDescriptionLabel"
        Me.AuthDescriptionLabel.Size = New System.Drawing.Size(597, 45)
        Me.AuthDescriptionLabel.TabIndex = 48
        Me.AuthDescriptionLabel.Text = "In SharePoint 2013, when you publish a document, the browser displays the document" & _
            " using Microsoft Office Web Apps. In this option, you can select the relative UR" & _
            "L’s in which metadata are to be displayed."
        'CustomCredentialsRadio
        Me.CustomCredentialsRadio.AutoSize = True
        Me.CustomCredentialsRadio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CustomCredentialsRadio.Location = New System.Drawing.Point(5, 67)
        Me.CustomCredentialsRadio.Name = "CustomCredentialsRadio"
        Me.CustomCredentialsRadio.Size = New System.Drawing.Size(324, 17)
        Me.CustomCredentialsRadio.TabIndex = 47
        Me.CustomCredentialsRadio.Text = "Specify the site URL and password to view the results in Office Web Apps"
        Me.CustomCredentialsRadio.UseVisualStyleBackColor = True
        'AuthHintLabel
        Me.AuthHintLabel.AutoSize = True
        Me.AuthHintLabel.Location = New System.Drawing.Point(22, 44)
        Me.AuthHintLabel.Name = "AuthHintLabel"
        Me.AuthHintLabel.Size = New System.Drawing.Size(313, 13)
        Me.AuthHintLabel.TabIndex = 46
        Me.AuthHintLabel.Text = "Select the columns (or fields) you wish to appear in the results."
        'CurrentUserRadio
        Me.CurrentUserRadio.AutoSize = True
        Me.CurrentUserRadio.Checked = True
        Me.CurrentUserRadio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentUserRadio.Location = New System.Drawing.Point(5, 24)
        Me.CurrentUserRadio.Name = "CurrentUserRadio"
        Me.CurrentUserRadio.Size = New System.Drawing.Size(377, 17)
        Me.CurrentUserRadio.TabIndex = 45
        Me.CurrentUserRadio.TabStop = True
        Me.CurrentUserRadio.Text = "Specify the relative URL’s in which the metadata are to be displayed"
        Me.CurrentUserRadio.UseVisualStyleBackColor = True
        'DatabaseTitleLabel
        Me.DatabaseTitleLabel.AutoSize = True
        Me.DatabaseTitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DatabaseTitleLabel.Location = New System.Drawing.Point(2, 3)
        Me.DatabaseTitleLabel.Name = "DatabaseTitleLabel"
        Me.DatabaseTitleLabel.Size = New System.Drawing.Size(140, 13)
        Me.DatabaseTitleLabel.TabIndex = 5
        Me.DatabaseTitleLabel.Text = "Metadata preview URLs"
        'HelpToolTip
        Me.HelpToolTip.IsBalloon = True
        'ImportSourcePage
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.OptionsPanel)
        Me.Controls.Add(Me.PreviewUrlPanel)
        Me.Controls.Add(Me.FooterPanel)
        Me.Controls.Add(Me.ReplacePanel)
        Me.Controls.Add(Me.PathPanel)
        Me.SetPageDescription(Global.App.Wizard.Strings2.DefaultPageDescription())
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "ImportSourcePage"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.SetPageTitle("Specify Import Options")
        Me.PathPanel.ResumeLayout(False)
        Me.PathPanel.PerformLayout()
        Me.OptionsPanel.ResumeLayout(False)
        Me.OptionsPanel.PerformLayout()
        Me.HeaderOptionsPanel.ResumeLayout(False)
        Me.HeaderOptionsPanel.PerformLayout()
        Me.ColumnModePanel.ResumeLayout(False)
        Me.ColumnModePanel.PerformLayout()
        Me.FooterPanel.ResumeLayout(False)
        Me.SheetPanel.ResumeLayout(False)
        Me.SheetPanel.PerformLayout()
        Me.ActionPanel.ResumeLayout(False)
        Me.ActionPanel.PerformLayout()
        Me.FooterGroupBox.ResumeLayout(False)
        Me.ReplacePanel.ResumeLayout(False)
        Me.ReplacePanel.PerformLayout()
        Me.ActionContextMenu.ResumeLayout(False)
        Me.PreviewUrlPanel.ResumeLayout(False)
        Me.PreviewUrlPanel.PerformLayout()
        CType(Me.HelpLinkPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SiteCredentialsPanel.ResumeLayout(False)
        Me.SiteCredentialsPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PathLabel As System.Windows.Forms.Label
    Friend WithEvents PathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PathPanel As System.Windows.Forms.Panel
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents FileOpenDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents OptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents SelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ColumnCheckList As System.Windows.Forms.CheckedListBox
    Friend WithEvents ColumnsAllRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnsSelectedRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnsCheckAllRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DefaultModeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnsHeadingLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnsHintLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnModePanel As System.Windows.Forms.Panel
    Friend WithEvents DateFormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents NumberFormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FormatLabel As System.Windows.Forms.Label
    Friend WithEvents FooterPanel As System.Windows.Forms.Panel
    Friend WithEvents SheetPanel As System.Windows.Forms.Panel
    Friend WithEvents SheetComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SheetLabel As System.Windows.Forms.Label
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents PreviewButton As System.Windows.Forms.Button
    Friend WithEvents FooterGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents DetailsButton As System.Windows.Forms.Button
    Friend WithEvents GroupContentPanel As System.Windows.Forms.Panel
    Friend WithEvents ReplacePanel As System.Windows.Forms.Panel
    Friend WithEvents RememberPathCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MenuButton As System.Windows.Forms.Button
    Friend WithEvents ActionContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SampleTextMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SampleBinaryMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddSheetButton As System.Windows.Forms.Button
    Friend WithEvents PreviewUrlPanel As System.Windows.Forms.Panel
    Friend WithEvents HelpLinkPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ConnectionNoteLabel As System.Windows.Forms.Label
    Private WithEvents SiteCredentialsPanel As System.Windows.Forms.Panel
    Friend WithEvents ManageProfilesButton As System.Windows.Forms.Button
    Friend WithEvents ServerComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ServerLabel As System.Windows.Forms.Label
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Private WithEvents SiteUrlLabel As System.Windows.Forms.Label
    Friend WithEvents AuthDescriptionLabel As System.Windows.Forms.Label
    Private WithEvents CustomCredentialsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents AuthHintLabel As System.Windows.Forms.Label
    Private WithEvents CurrentUserRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DatabaseTitleLabel As System.Windows.Forms.Label
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents NoHeaderRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CustomHeaderRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FirstRowHeaderRadio As System.Windows.Forms.RadioButton
    Friend WithEvents HeaderHintLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents SpareButton As System.Windows.Forms.Button

End Class
End Namespace
