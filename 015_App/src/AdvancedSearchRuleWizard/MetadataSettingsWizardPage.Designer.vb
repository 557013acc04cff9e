Namespace AdvancedSearchRuleWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataSettingsWizardPage
    Inherits Global.WizardViews.WizardPageBase

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"", ""}, -1)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"", ""}, -1)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MetadataSettingsWizardPage))
        Me.FileSystemFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.CreateUnavailableFolderOption = New System.Windows.Forms.CheckBox()
        Me.CreateLMFCCheckBox = New System.Windows.Forms.CheckBox()
        Me.MetadataFileSettingsPanel = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.FileFormatOptionComboBox = New System.Windows.Forms.ComboBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.AppendMetadataFileRadioButton = New System.Windows.Forms.RadioButton()
        Me.OverwriteMetadataRadioButton = New System.Windows.Forms.RadioButton()
        Me.TagTimestampMetadataRadioButton = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.FileOptionsComboBox = New System.Windows.Forms.ComboBox()
        Me.MetadataFileExportPathTextBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ListFolderLocationOption = New System.Windows.Forms.RadioButton()
        Me.FileOptionLabel = New System.Windows.Forms.Label()
        Me.DifferentLocationOption = New System.Windows.Forms.RadioButton()
        Me.ColumnMappingListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EditHeaderNameButton = New System.Windows.Forms.Button()
        Me.NewHeaderLabel = New System.Windows.Forms.Label()
        Me.ExportFieldDefinitionXmlFileCheckBox = New System.Windows.Forms.CheckBox()
        Me.FieldDefinitionImageBox = New System.Windows.Forms.PictureBox()
        Me.BalloonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MetadataFileSettingsPanel.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.FieldDefinitionImageBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CreateUnavailableFolderOption
        '
        Me.CreateUnavailableFolderOption.AutoSize = True
        Me.CreateUnavailableFolderOption.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CreateUnavailableFolderOption.Checked = True
        Me.CreateUnavailableFolderOption.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CreateUnavailableFolderOption.Location = New System.Drawing.Point(185, 323)
        Me.CreateUnavailableFolderOption.Name = "CreateUnavailableFolderOption"
        Me.CreateUnavailableFolderOption.Size = New System.Drawing.Size(194, 17)
        Me.CreateUnavailableFolderOption.TabIndex = 5
        Me.CreateUnavailableFolderOption.Text = "Create unavailable folder in the destination"
        Me.CreateUnavailableFolderOption.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CreateUnavailableFolderOption.UseVisualStyleBackColor = True
        Me.CreateUnavailableFolderOption.Visible = False
        '
        'CreateLMFCCheckBox
        '
        Me.CreateLMFCCheckBox.AutoSize = True
        Me.CreateLMFCCheckBox.Location = New System.Drawing.Point(233, 301)
        Me.CreateLMFCCheckBox.Name = "CreateLMFCCheckBox"
        Me.CreateLMFCCheckBox.Size = New System.Drawing.Size(318, 17)
        Me.CreateLMFCCheckBox.TabIndex = 13
        Me.CreateLMFCCheckBox.Text = "Create .metadata file when starting import process with .PL3 file"
        Me.CreateLMFCCheckBox.UseVisualStyleBackColor = True
        Me.CreateLMFCCheckBox.Visible = False
        '
        'MetadataFileSettingsPanel
        '
        Me.MetadataFileSettingsPanel.Controls.Add(Me.Label3)
        Me.MetadataFileSettingsPanel.Controls.Add(Me.FileFormatOptionComboBox)
        Me.MetadataFileSettingsPanel.Controls.Add(Me.Panel3)
        Me.MetadataFileSettingsPanel.Controls.Add(Me.Panel2)
        Me.MetadataFileSettingsPanel.Controls.Add(Me.Label5)
        Me.MetadataFileSettingsPanel.Controls.Add(Me.ListFolderLocationOption)
        Me.MetadataFileSettingsPanel.Controls.Add(Me.FileOptionLabel)
        Me.MetadataFileSettingsPanel.Controls.Add(Me.DifferentLocationOption)
        Me.MetadataFileSettingsPanel.Controls.Add(Me.ColumnMappingListView)
        Me.MetadataFileSettingsPanel.Controls.Add(Me.EditHeaderNameButton)
        Me.MetadataFileSettingsPanel.Controls.Add(Me.NewHeaderLabel)
        Me.MetadataFileSettingsPanel.Controls.Add(Me.ExportFieldDefinitionXmlFileCheckBox)
        Me.MetadataFileSettingsPanel.Controls.Add(Me.FieldDefinitionImageBox)
        Me.MetadataFileSettingsPanel.Controls.Add(Me.CreateLMFCCheckBox)
        Me.MetadataFileSettingsPanel.Controls.Add(Me.CreateUnavailableFolderOption)
        Me.MetadataFileSettingsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MetadataFileSettingsPanel.Location = New System.Drawing.Point(0, 0)
        Me.MetadataFileSettingsPanel.Name = "MetadataFileSettingsPanel"
        Me.MetadataFileSettingsPanel.Size = New System.Drawing.Size(638, 347)
        Me.MetadataFileSettingsPanel.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(332, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(201, 13)
        Me.Label3.TabIndex = 112
        Me.Label3.Text = "\list.csv or \list.tsv will be created, e.g. : "
        '
        'FileFormatOptionComboBox
        '
        Me.FileFormatOptionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileFormatOptionComboBox.Enabled = False
        Me.FileFormatOptionComboBox.FormattingEnabled = True
        Me.FileFormatOptionComboBox.Items.AddRange(New Object() {".CSV", ".TSV", ".XML"})
        Me.FileFormatOptionComboBox.Location = New System.Drawing.Point(278, 43)
        Me.FileFormatOptionComboBox.Name = "FileFormatOptionComboBox"
        Me.FileFormatOptionComboBox.Size = New System.Drawing.Size(50, 21)
        Me.FileFormatOptionComboBox.TabIndex = 6
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.AppendMetadataFileRadioButton)
        Me.Panel3.Controls.Add(Me.OverwriteMetadataRadioButton)
        Me.Panel3.Controls.Add(Me.TagTimestampMetadataRadioButton)
        Me.Panel3.Location = New System.Drawing.Point(124, 73)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(484, 27)
        Me.Panel3.TabIndex = 7
        '
        'AppendMetadataFileRadioButton
        '
        Me.AppendMetadataFileRadioButton.AutoSize = True
        Me.AppendMetadataFileRadioButton.Location = New System.Drawing.Point(17, 4)
        Me.AppendMetadataFileRadioButton.Name = "AppendMetadataFileRadioButton"
        Me.AppendMetadataFileRadioButton.Size = New System.Drawing.Size(125, 17)
        Me.AppendMetadataFileRadioButton.TabIndex = 8
        Me.AppendMetadataFileRadioButton.Text = "Append metadata file"
        Me.AppendMetadataFileRadioButton.UseVisualStyleBackColor = True
        '
        'OverwriteMetadataRadioButton
        '
        Me.OverwriteMetadataRadioButton.AutoSize = True
        Me.OverwriteMetadataRadioButton.Location = New System.Drawing.Point(151, 4)
        Me.OverwriteMetadataRadioButton.Name = "OverwriteMetadataRadioButton"
        Me.OverwriteMetadataRadioButton.Size = New System.Drawing.Size(133, 17)
        Me.OverwriteMetadataRadioButton.TabIndex = 9
        Me.OverwriteMetadataRadioButton.Text = "Overwrite metadata file"
        Me.OverwriteMetadataRadioButton.UseVisualStyleBackColor = True
        '
        'TagTimestampMetadataRadioButton
        '
        Me.TagTimestampMetadataRadioButton.AutoSize = True
        Me.TagTimestampMetadataRadioButton.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.TagTimestampMetadataRadioButton.Checked = True
        Me.TagTimestampMetadataRadioButton.Location = New System.Drawing.Point(291, 4)
        Me.TagTimestampMetadataRadioButton.Name = "TagTimestampMetadataRadioButton"
        Me.TagTimestampMetadataRadioButton.Size = New System.Drawing.Size(158, 17)
        Me.TagTimestampMetadataRadioButton.TabIndex = 10
        Me.TagTimestampMetadataRadioButton.TabStop = True
        Me.TagTimestampMetadataRadioButton.Text = "Tag with timestamp metadata "
        Me.TagTimestampMetadataRadioButton.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.BrowseButton)
        Me.Panel2.Controls.Add(Me.FileOptionsComboBox)
        Me.Panel2.Controls.Add(Me.MetadataFileExportPathTextBox)
        Me.Panel2.Enabled = False
        Me.Panel2.Location = New System.Drawing.Point(339, 11)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(282, 27)
        Me.Panel2.TabIndex = 2
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(193, 2)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(32, 23)
        Me.BrowseButton.TabIndex = 3
        Me.BrowseButton.Text = "..."
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'FileOptionsComboBox
        '
        Me.FileOptionsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileOptionsComboBox.FormattingEnabled = True
        Me.FileOptionsComboBox.Items.AddRange(New Object() {".CSV", ".TSV", ".XML"})
        Me.FileOptionsComboBox.Location = New System.Drawing.Point(232, 4)
        Me.FileOptionsComboBox.Name = "FileOptionsComboBox"
        Me.FileOptionsComboBox.Size = New System.Drawing.Size(46, 21)
        Me.FileOptionsComboBox.TabIndex = 4
        '
        'MetadataFileExportPathTextBox
        '
        Me.MetadataFileExportPathTextBox.Location = New System.Drawing.Point(2, 4)
        Me.MetadataFileExportPathTextBox.Name = "MetadataFileExportPathTextBox"
        Me.MetadataFileExportPathTextBox.Size = New System.Drawing.Size(185, 20)
        Me.MetadataFileExportPathTextBox.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 79)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(101, 13)
        Me.Label5.TabIndex = 109
        Me.Label5.Text = "Metadata folder path"
        '
        'ListFolderLocationOption
        '
        Me.ListFolderLocationOption.AutoSize = True
        Me.ListFolderLocationOption.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ListFolderLocationOption.Location = New System.Drawing.Point(141, 44)
        Me.ListFolderLocationOption.Name = "ListFolderLocationOption"
        Me.ListFolderLocationOption.Size = New System.Drawing.Size(135, 17)
        Me.ListFolderLocationOption.TabIndex = 5
        Me.ListFolderLocationOption.Text = "List folder location"
        Me.ListFolderLocationOption.UseVisualStyleBackColor = True
        '
        'FileOptionLabel
        '
        Me.FileOptionLabel.Location = New System.Drawing.Point(15, 18)
        Me.FileOptionLabel.Name = "FileOptionLabel"
        Me.FileOptionLabel.Size = New System.Drawing.Size(103, 31)
        Me.FileOptionLabel.TabIndex = 102
        Me.FileOptionLabel.Text = "SPListX UI Settings file type"
        '
        'DifferentLocationOption
        '
        Me.DifferentLocationOption.AutoSize = True
        Me.DifferentLocationOption.Checked = True
        Me.DifferentLocationOption.Location = New System.Drawing.Point(141, 16)
        Me.DifferentLocationOption.Name = "DifferentLocationOption"
        Me.DifferentLocationOption.Size = New System.Drawing.Size(194, 17)
        Me.DifferentLocationOption.TabIndex = 1
        Me.DifferentLocationOption.TabStop = True
        Me.DifferentLocationOption.Text = "Different location for metadata exports"
        Me.DifferentLocationOption.UseVisualStyleBackColor = True
        '
        'ColumnMappingListView
        '
        Me.ColumnMappingListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColumnMappingListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ColumnMappingListView.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColumnMappingListView.FullRowSelect = True
        Me.ColumnMappingListView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2})
        Me.ColumnMappingListView.Location = New System.Drawing.Point(141, 121)
        Me.ColumnMappingListView.Name = "ColumnMappingListView"
        Me.ColumnMappingListView.Size = New System.Drawing.Size(372, 67)
        Me.ColumnMappingListView.TabIndex = 11
        Me.ColumnMappingListView.UseCompatibleStateImageBehavior = False
        Me.ColumnMappingListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Current header name"
        Me.ColumnHeader1.Width = 196
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "New header name"
        Me.ColumnHeader2.Width = 171
        '
        'EditHeaderNameButton
        '
        Me.EditHeaderNameButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditHeaderNameButton.Location = New System.Drawing.Point(519, 121)
        Me.EditHeaderNameButton.Name = "EditHeaderNameButton"
        Me.EditHeaderNameButton.Size = New System.Drawing.Size(75, 23)
        Me.EditHeaderNameButton.TabIndex = 12
        Me.EditHeaderNameButton.Text = "Edit Header"
        Me.EditHeaderNameButton.UseVisualStyleBackColor = True
        '
        'NewHeaderLabel
        '
        Me.NewHeaderLabel.AutoSize = True
        Me.NewHeaderLabel.Location = New System.Drawing.Point(15, 121)
        Me.NewHeaderLabel.Name = "NewHeaderLabel"
        Me.NewHeaderLabel.Size = New System.Drawing.Size(102, 26)
        Me.NewHeaderLabel.TabIndex = 107
        Me.NewHeaderLabel.Text = "New header name for Column"
        '
        'ExportFieldDefinitionXmlFileCheckBox
        '
        Me.ExportFieldDefinitionXmlFileCheckBox.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.ExportFieldDefinitionXmlFileCheckBox.AutoSize = True
        Me.ExportFieldDefinitionXmlFileCheckBox.Checked = True
        Me.ExportFieldDefinitionXmlFileCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ExportFieldDefinitionXmlFileCheckBox.Location = New System.Drawing.Point(88, 324)
        Me.ExportFieldDefinitionXmlFileCheckBox.Name = "ExportFieldDefinitionXmlFileCheckBox"
        Me.ExportFieldDefinitionXmlFileCheckBox.Size = New System.Drawing.Size(411, 17)
        Me.ExportFieldDefinitionXmlFileCheckBox.TabIndex = 9
        Me.ExportFieldDefinitionXmlFileCheckBox.Text = "Create a _fields.xml file defining the library's field definitions (Field names, i" & _
    "d, types etc.)"
        Me.ExportFieldDefinitionXmlFileCheckBox.UseVisualStyleBackColor = True
        Me.ExportFieldDefinitionXmlFileCheckBox.Visible = False
        '
        'FieldDefinitionImageBox
        '
        Me.FieldDefinitionImageBox.Location = New System.Drawing.Point(535, 324)
        Me.FieldDefinitionImageBox.Name = "FieldDefinitionImageBox"
        Me.FieldDefinitionImageBox.Size = New System.Drawing.Size(16, 16)
        Me.FieldDefinitionImageBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.FieldDefinitionImageBox.TabIndex = 58
        Me.FieldDefinitionImageBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.FieldDefinitionImageBox, resources.GetString("FieldDefinitionImageBox.ToolTip"))
        Me.FieldDefinitionImageBox.Visible = False
        '
        'BalloonToolTip
        '
        Me.BalloonToolTip.AutoPopDelay = 10000
        Me.BalloonToolTip.InitialDelay = 100
        Me.BalloonToolTip.IsBalloon = True
        Me.BalloonToolTip.ReshowDelay = 0
        Me.BalloonToolTip.ShowAlways = True
        Me.BalloonToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.BalloonToolTip.ToolTipTitle = "Field Definition File:"
        '
        'MetadataSettingsWizardPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MetadataFileSettingsPanel)
        Me.Title = StringResources.PageTitle
        Me.Name = "ExportMetadata"
        Me.Size = New System.Drawing.Size(638, 347)
        Me.Description = StringResources.PageDescription
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MetadataFileSettingsPanel.ResumeLayout(False)
        Me.MetadataFileSettingsPanel.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.FieldDefinitionImageBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FileSystemFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents CreateUnavailableFolderOption As System.Windows.Forms.CheckBox
    Friend WithEvents CreateLMFCCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MetadataFileSettingsPanel As System.Windows.Forms.Panel
    Friend WithEvents FieldDefinitionImageBox As System.Windows.Forms.PictureBox
    Friend WithEvents BalloonToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ExportFieldDefinitionXmlFileCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FileFormatOptionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents AppendMetadataFileRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OverwriteMetadataRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TagTimestampMetadataRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents FileOptionsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MetadataFileExportPathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ListFolderLocationOption As System.Windows.Forms.RadioButton
    Friend WithEvents FileOptionLabel As System.Windows.Forms.Label
    Friend WithEvents DifferentLocationOption As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnMappingListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents EditHeaderNameButton As System.Windows.Forms.Button
    Friend WithEvents NewHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
End Class
End Namespace
