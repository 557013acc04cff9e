Imports App.Export.Ui

Namespace ReferenceSelection

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReferenceSettingsDialog
    Inherits System.Windows.Forms.Form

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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.TemplateLabel = New System.Windows.Forms.Label()
        Me.UsePredefinedTemplateRadioButton = New System.Windows.Forms.RadioButton()
        Me.CommonReferenceComboBox = New System.Windows.Forms.ComboBox()
        Me.UseCommonReferenceRadioButton = New System.Windows.Forms.RadioButton()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.UseSpecificReferenceRadioButton = New System.Windows.Forms.RadioButton()
        Me.CommonReferenceTextBox = New System.Windows.Forms.TextBox()
        Me.CommonReferenceLabel = New System.Windows.Forms.Label()
        Me.ReferenceOptionsPanel = New System.Windows.Forms.Panel()
        Me.TemplateNameComboBox = New System.Windows.Forms.ComboBox()
        Me.TemplateButton = New System.Windows.Forms.Button()
        Me.ReferenceGroupBox = New System.Windows.Forms.GroupBox()
        Me.SpecificReferencePanel = New System.Windows.Forms.Panel()
        Me.ReferenceColumnSettingsView = New System.Windows.Forms.DataGridView()
        Me.SourceUrlColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceReferenceColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ReferenceButtonColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.ItemTypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UniqueReferencePanel = New System.Windows.Forms.Panel()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.LoadButton = New System.Windows.Forms.Button()
        Me.GoButton = New System.Windows.Forms.Button()
        Me.BatchFileTextBox = New System.Windows.Forms.TextBox()
        Me.BatchFileLabel = New System.Windows.Forms.Label()
        Me.AvailableFieldsListBox = New System.Windows.Forms.ListBox()
        Me.UrlTextBox = New System.Windows.Forms.TextBox()
        Me.ListUrlLabel = New System.Windows.Forms.Label()
        Me.SetReferenceButton = New System.Windows.Forms.Button()
        Me.ReferenceColumnTextBox = New System.Windows.Forms.TextBox()
        Me.ReferenceColumnLabel = New System.Windows.Forms.Label()
        Me.AvailableFieldsLabel = New System.Windows.Forms.Label()
        Me.TemplatePanel = New System.Windows.Forms.Panel()
        Me.DefaultMappingView = New System.Windows.Forms.DataGridView()
        Me.SerialNumberColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ListTypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ReferenceDgvColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ActionPanel.SuspendLayout()
        Me.BannerPanel.SuspendLayout()
        Me.ReferenceOptionsPanel.SuspendLayout()
        Me.ReferenceGroupBox.SuspendLayout()
        Me.SpecificReferencePanel.SuspendLayout()
        CType(Me.ReferenceColumnSettingsView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UniqueReferencePanel.SuspendLayout()
        Me.TemplatePanel.SuspendLayout()
        CType(Me.DefaultMappingView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'OKButton
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(322, 4)
        Me.OKButton.Name = ResourceStrings.czi()
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = ResourceStrings.cxr()
        Me.OKButton.UseVisualStyleBackColor = True
        'CloseButton
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(407, 4)
        Me.CloseButton.Name = ResourceStrings.cxp()
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = ResourceStrings.cdt()
        Me.CloseButton.UseVisualStyleBackColor = True
        'ActionPanel
        Me.ActionPanel.Controls.Add(Me.OKButton)
        Me.ActionPanel.Controls.Add(Me.CloseButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 423)
        Me.ActionPanel.Name = ResourceStrings.bnh()
        Me.ActionPanel.Size = New System.Drawing.Size(490, 33)
        Me.ActionPanel.TabIndex = 0
        'TemplateLabel
        Me.TemplateLabel.AutoSize = True
        Me.TemplateLabel.Location = New System.Drawing.Point(27, 76)
        Me.TemplateLabel.Name = ResourceStrings.djj()
        Me.TemplateLabel.Size = New System.Drawing.Size(85, 13)
        Me.TemplateLabel.TabIndex = 5
        Me.TemplateLabel.Text = ResourceStrings.djk()
        'UsePredefinedTemplateRadioButton
        Me.UsePredefinedTemplateRadioButton.AutoSize = True
        Me.UsePredefinedTemplateRadioButton.Location = New System.Drawing.Point(11, 51)
        Me.UsePredefinedTemplateRadioButton.Name = ResourceStrings.djl()
        Me.UsePredefinedTemplateRadioButton.Size = New System.Drawing.Size(143, 17)
        Me.UsePredefinedTemplateRadioButton.TabIndex = 4
        Me.UsePredefinedTemplateRadioButton.Text = ResourceStrings.djm()
        Me.UsePredefinedTemplateRadioButton.UseVisualStyleBackColor = True
        'CommonReferenceComboBox
        Me.CommonReferenceComboBox.FormattingEnabled = True
        Me.CommonReferenceComboBox.Location = New System.Drawing.Point(162, 27)
        Me.CommonReferenceComboBox.Name = ResourceStrings.djn()
        Me.CommonReferenceComboBox.Size = New System.Drawing.Size(278, 21)
        Me.CommonReferenceComboBox.TabIndex = 3
        'UseCommonReferenceRadioButton
        Me.UseCommonReferenceRadioButton.AutoSize = True
        Me.UseCommonReferenceRadioButton.Checked = True
        Me.UseCommonReferenceRadioButton.Location = New System.Drawing.Point(11, 6)
        Me.UseCommonReferenceRadioButton.Name = ResourceStrings.djo()
        Me.UseCommonReferenceRadioButton.Size = New System.Drawing.Size(400, 17)
        Me.UseCommonReferenceRadioButton.TabIndex = 0
        Me.UseCommonReferenceRadioButton.TabStop = True
        Me.UseCommonReferenceRadioButton.Text = ResourceStrings.djp()
        Me.UseCommonReferenceRadioButton.UseVisualStyleBackColor = True
        'BannerPanel
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = ResourceStrings.cdq()
        Me.BannerPanel.Size = New System.Drawing.Size(490, 45)
        Me.BannerPanel.TabIndex = 0
        'BannerLabel
        Me.BannerLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BannerLabel.Location = New System.Drawing.Point(11, 6)
        Me.BannerLabel.Name = ResourceStrings.cyh()
        Me.BannerLabel.Size = New System.Drawing.Size(462, 26)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = ResourceStrings.djq()
        'UseSpecificReferenceRadioButton
        Me.UseSpecificReferenceRadioButton.AutoSize = True
        Me.UseSpecificReferenceRadioButton.Location = New System.Drawing.Point(11, 99)
        Me.UseSpecificReferenceRadioButton.Name = ResourceStrings.djr()
        Me.UseSpecificReferenceRadioButton.Size = New System.Drawing.Size(211, 17)
        Me.UseSpecificReferenceRadioButton.TabIndex = 8
        Me.UseSpecificReferenceRadioButton.Text = ResourceStrings.djs()
        Me.UseSpecificReferenceRadioButton.UseVisualStyleBackColor = True
        'CommonReferenceTextBox
        Me.CommonReferenceTextBox.Location = New System.Drawing.Point(162, 27)
        Me.CommonReferenceTextBox.Name = ResourceStrings.djt()
        Me.CommonReferenceTextBox.Size = New System.Drawing.Size(278, 21)
        Me.CommonReferenceTextBox.TabIndex = 2
        'CommonReferenceLabel
        Me.CommonReferenceLabel.AutoSize = True
        Me.CommonReferenceLabel.Location = New System.Drawing.Point(27, 30)
        Me.CommonReferenceLabel.Name = ResourceStrings.dju()
        Me.CommonReferenceLabel.Size = New System.Drawing.Size(104, 13)
        Me.CommonReferenceLabel.TabIndex = 1
        Me.CommonReferenceLabel.Text = ResourceStrings.djv()
        'ReferenceOptionsPanel
        Me.ReferenceOptionsPanel.Controls.Add(Me.TemplateNameComboBox)
        Me.ReferenceOptionsPanel.Controls.Add(Me.TemplateButton)
        Me.ReferenceOptionsPanel.Controls.Add(Me.TemplateLabel)
        Me.ReferenceOptionsPanel.Controls.Add(Me.UsePredefinedTemplateRadioButton)
        Me.ReferenceOptionsPanel.Controls.Add(Me.CommonReferenceComboBox)
        Me.ReferenceOptionsPanel.Controls.Add(Me.CommonReferenceTextBox)
        Me.ReferenceOptionsPanel.Controls.Add(Me.CommonReferenceLabel)
        Me.ReferenceOptionsPanel.Controls.Add(Me.UseSpecificReferenceRadioButton)
        Me.ReferenceOptionsPanel.Controls.Add(Me.UseCommonReferenceRadioButton)
        Me.ReferenceOptionsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ReferenceOptionsPanel.Location = New System.Drawing.Point(0, 45)
        Me.ReferenceOptionsPanel.Name = ResourceStrings.bsi()
        Me.ReferenceOptionsPanel.Size = New System.Drawing.Size(490, 117)
        Me.ReferenceOptionsPanel.TabIndex = 1
        'TemplateNameComboBox
        Me.TemplateNameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TemplateNameComboBox.FormattingEnabled = True
        Me.TemplateNameComboBox.Location = New System.Drawing.Point(162, 73)
        Me.TemplateNameComboBox.Name = ResourceStrings.djw()
        Me.TemplateNameComboBox.Size = New System.Drawing.Size(278, 21)
        Me.TemplateNameComboBox.TabIndex = 9
        'TemplateButton
        Me.TemplateButton.Location = New System.Drawing.Point(442, 72)
        Me.TemplateButton.Name = ResourceStrings.djx()
        Me.TemplateButton.Size = New System.Drawing.Size(32, 23)
        Me.TemplateButton.TabIndex = 7
        Me.TemplateButton.Text = ResourceStrings.bgt()
        Me.TemplateButton.UseVisualStyleBackColor = True
        'ReferenceGroupBox
        Me.ReferenceGroupBox.Controls.Add(Me.SpecificReferencePanel)
        Me.ReferenceGroupBox.Controls.Add(Me.UniqueReferencePanel)
        Me.ReferenceGroupBox.Controls.Add(Me.TemplatePanel)
        Me.ReferenceGroupBox.Location = New System.Drawing.Point(3, 161)
        Me.ReferenceGroupBox.Name = ResourceStrings.bcx()
        Me.ReferenceGroupBox.Size = New System.Drawing.Size(485, 260)
        Me.ReferenceGroupBox.TabIndex = 2
        Me.ReferenceGroupBox.TabStop = False
        'SpecificReferencePanel
        Me.SpecificReferencePanel.Controls.Add(Me.ReferenceColumnSettingsView)
        Me.SpecificReferencePanel.Location = New System.Drawing.Point(7, 15)
        Me.SpecificReferencePanel.Name = ResourceStrings.djy()
        Me.SpecificReferencePanel.Size = New System.Drawing.Size(472, 238)
        Me.SpecificReferencePanel.TabIndex = 3
        'ReferenceColumnSettingsView
        Me.ReferenceColumnSettingsView.AllowUserToAddRows = False
        Me.ReferenceColumnSettingsView.AllowUserToDeleteRows = False
        Me.ReferenceColumnSettingsView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.ReferenceColumnSettingsView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ReferenceColumnSettingsView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SourceUrlColumn, Me.SourceReferenceColumn, Me.ReferenceButtonColumn, Me.ItemTypeColumn})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font(ResourceStrings.bcu(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.MenuBar
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ReferenceColumnSettingsView.DefaultCellStyle = DataGridViewCellStyle1
        Me.ReferenceColumnSettingsView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReferenceColumnSettingsView.GridColor = System.Drawing.SystemColors.Control
        Me.ReferenceColumnSettingsView.Location = New System.Drawing.Point(0, 0)
        Me.ReferenceColumnSettingsView.MultiSelect = False
        Me.ReferenceColumnSettingsView.Name = ResourceStrings.djz()
        Me.ReferenceColumnSettingsView.ReadOnly = True
        Me.ReferenceColumnSettingsView.RowHeadersVisible = False
        Me.ReferenceColumnSettingsView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ReferenceColumnSettingsView.Size = New System.Drawing.Size(472, 238)
        Me.ReferenceColumnSettingsView.StandardTab = True
        Me.ReferenceColumnSettingsView.TabIndex = 29
        'SourceUrlColumn
        Me.SourceUrlColumn.DataPropertyName = ResourceStrings.dio()
        Me.SourceUrlColumn.HeaderText = ResourceStrings.dka()
        Me.SourceUrlColumn.Name = ResourceStrings.djh()
        Me.SourceUrlColumn.ReadOnly = True
        Me.SourceUrlColumn.Width = 250
        'SourceReferenceColumn
        Me.SourceReferenceColumn.DataPropertyName = ResourceStrings.dkb()
        Me.SourceReferenceColumn.HeaderText = ResourceStrings.diy()
        Me.SourceReferenceColumn.Name = ResourceStrings.djf()
        Me.SourceReferenceColumn.ReadOnly = True
        Me.SourceReferenceColumn.Width = 200
        'ReferenceButtonColumn
        Me.ReferenceButtonColumn.DataPropertyName = ResourceStrings.dkc()
        Me.ReferenceButtonColumn.HeaderText = ""
        Me.ReferenceButtonColumn.Name = ResourceStrings.dkd()
        Me.ReferenceButtonColumn.ReadOnly = True
        Me.ReferenceButtonColumn.Text = ResourceStrings.bmk()
        Me.ReferenceButtonColumn.UseColumnTextForButtonValue = True
        Me.ReferenceButtonColumn.Width = 25
        'ItemTypeColumn
        Me.ItemTypeColumn.DataPropertyName = ResourceStrings.dih()
        Me.ItemTypeColumn.HeaderText = ResourceStrings.dih()
        Me.ItemTypeColumn.Name = ResourceStrings.dcm()
        Me.ItemTypeColumn.ReadOnly = True
        Me.ItemTypeColumn.Visible = False
        'UniqueReferencePanel
        Me.UniqueReferencePanel.Controls.Add(Me.DescriptionLabel)
        Me.UniqueReferencePanel.Controls.Add(Me.LoadButton)
        Me.UniqueReferencePanel.Controls.Add(Me.GoButton)
        Me.UniqueReferencePanel.Controls.Add(Me.BatchFileTextBox)
        Me.UniqueReferencePanel.Controls.Add(Me.BatchFileLabel)
        Me.UniqueReferencePanel.Controls.Add(Me.AvailableFieldsListBox)
        Me.UniqueReferencePanel.Controls.Add(Me.UrlTextBox)
        Me.UniqueReferencePanel.Controls.Add(Me.ListUrlLabel)
        Me.UniqueReferencePanel.Controls.Add(Me.SetReferenceButton)
        Me.UniqueReferencePanel.Controls.Add(Me.ReferenceColumnTextBox)
        Me.UniqueReferencePanel.Controls.Add(Me.ReferenceColumnLabel)
        Me.UniqueReferencePanel.Controls.Add(Me.AvailableFieldsLabel)
        Me.UniqueReferencePanel.Location = New System.Drawing.Point(6, 13)
        Me.UniqueReferencePanel.Name = ResourceStrings.dke()
        Me.UniqueReferencePanel.Size = New System.Drawing.Size(475, 241)
        Me.UniqueReferencePanel.TabIndex = 0
        'DescriptionLabel
        Me.DescriptionLabel.Enabled = False
        Me.DescriptionLabel.Location = New System.Drawing.Point(18, 85)
        Me.DescriptionLabel.Name = ResourceStrings.bam()
        Me.DescriptionLabel.Size = New System.Drawing.Size(115, 31)
        Me.DescriptionLabel.TabIndex = 11
        Me.DescriptionLabel.Text = ResourceStrings.dkf()
        'LoadButton
        Me.LoadButton.Location = New System.Drawing.Point(430, 5)
        Me.LoadButton.Name = ResourceStrings.dkg()
        Me.LoadButton.Size = New System.Drawing.Size(38, 23)
        Me.LoadButton.TabIndex = 2
        Me.LoadButton.Text = ResourceStrings.dkh()
        Me.LoadButton.UseVisualStyleBackColor = True
        'GoButton
        Me.GoButton.Location = New System.Drawing.Point(430, 34)
        Me.GoButton.Name = ResourceStrings.czm()
        Me.GoButton.Size = New System.Drawing.Size(38, 23)
        Me.GoButton.TabIndex = 5
        Me.GoButton.Text = ResourceStrings.czn()
        Me.GoButton.UseVisualStyleBackColor = True
        'BatchFileTextBox
        Me.BatchFileTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.BatchFileTextBox.Location = New System.Drawing.Point(142, 6)
        Me.BatchFileTextBox.Name = ResourceStrings.dki()
        Me.BatchFileTextBox.ReadOnly = True
        Me.BatchFileTextBox.Size = New System.Drawing.Size(284, 21)
        Me.BatchFileTextBox.TabIndex = 1
        'BatchFileLabel
        Me.BatchFileLabel.AutoSize = True
        Me.BatchFileLabel.Location = New System.Drawing.Point(18, 10)
        Me.BatchFileLabel.Name = ResourceStrings.dkj()
        Me.BatchFileLabel.Size = New System.Drawing.Size(57, 13)
        Me.BatchFileLabel.TabIndex = 0
        Me.BatchFileLabel.Text = ResourceStrings.dkk()
        'AvailableFieldsListBox
        Me.AvailableFieldsListBox.ColumnWidth = 10
        Me.AvailableFieldsListBox.FormattingEnabled = True
        Me.AvailableFieldsListBox.Location = New System.Drawing.Point(142, 62)
        Me.AvailableFieldsListBox.Name = ResourceStrings.czl()
        Me.AvailableFieldsListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.AvailableFieldsListBox.Size = New System.Drawing.Size(326, 108)
        Me.AvailableFieldsListBox.Sorted = True
        Me.AvailableFieldsListBox.TabIndex = 7
        'UrlTextBox
        Me.UrlTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.UrlTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.AllUrl
        Me.UrlTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.UrlTextBox.Location = New System.Drawing.Point(142, 34)
        Me.UrlTextBox.Name = ResourceStrings.dkl()
        Me.UrlTextBox.Size = New System.Drawing.Size(284, 21)
        Me.UrlTextBox.TabIndex = 4
        'ListUrlLabel
        Me.ListUrlLabel.AutoSize = True
        Me.ListUrlLabel.Location = New System.Drawing.Point(18, 37)
        Me.ListUrlLabel.Name = ResourceStrings.czt()
        Me.ListUrlLabel.Size = New System.Drawing.Size(52, 13)
        Me.ListUrlLabel.TabIndex = 3
        Me.ListUrlLabel.Text = ResourceStrings.czu()
        'SetReferenceButton
        Me.SetReferenceButton.Location = New System.Drawing.Point(353, 176)
        Me.SetReferenceButton.Name = ResourceStrings.czv()
        Me.SetReferenceButton.Size = New System.Drawing.Size(115, 23)
        Me.SetReferenceButton.TabIndex = 8
        Me.SetReferenceButton.Text = ResourceStrings.czw()
        Me.SetReferenceButton.UseVisualStyleBackColor = True
        'ReferenceColumnTextBox
        Me.ReferenceColumnTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.ReferenceColumnTextBox.Location = New System.Drawing.Point(142, 208)
        Me.ReferenceColumnTextBox.Name = ResourceStrings.dkm()
        Me.ReferenceColumnTextBox.ReadOnly = True
        Me.ReferenceColumnTextBox.Size = New System.Drawing.Size(326, 21)
        Me.ReferenceColumnTextBox.TabIndex = 10
        'ReferenceColumnLabel
        Me.ReferenceColumnLabel.AutoSize = True
        Me.ReferenceColumnLabel.Location = New System.Drawing.Point(18, 211)
        Me.ReferenceColumnLabel.Name = ResourceStrings.bsm()
        Me.ReferenceColumnLabel.Size = New System.Drawing.Size(110, 13)
        Me.ReferenceColumnLabel.TabIndex = 9
        Me.ReferenceColumnLabel.Text = ResourceStrings.czq()
        'AvailableFieldsLabel
        Me.AvailableFieldsLabel.AutoSize = True
        Me.AvailableFieldsLabel.Location = New System.Drawing.Point(18, 62)
        Me.AvailableFieldsLabel.Name = ResourceStrings.dkn()
        Me.AvailableFieldsLabel.Size = New System.Drawing.Size(84, 13)
        Me.AvailableFieldsLabel.TabIndex = 6
        Me.AvailableFieldsLabel.Text = ResourceStrings.dko()
        'TemplatePanel
        Me.TemplatePanel.Controls.Add(Me.DefaultMappingView)
        Me.TemplatePanel.Location = New System.Drawing.Point(6, 13)
        Me.TemplatePanel.Name = ResourceStrings.dkp()
        Me.TemplatePanel.Size = New System.Drawing.Size(475, 241)
        Me.TemplatePanel.TabIndex = 1
        'DefaultMappingView
        Me.DefaultMappingView.AllowUserToAddRows = False
        Me.DefaultMappingView.AllowUserToDeleteRows = False
        Me.DefaultMappingView.AllowUserToResizeColumns = False
        Me.DefaultMappingView.AllowUserToResizeRows = False
        Me.DefaultMappingView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DefaultMappingView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SerialNumberColumn, Me.ListTypeColumn, Me.ReferenceDgvColumn})
        Me.DefaultMappingView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DefaultMappingView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DefaultMappingView.Location = New System.Drawing.Point(0, 0)
        Me.DefaultMappingView.MultiSelect = False
        Me.DefaultMappingView.Name = ResourceStrings.dkq()
        Me.DefaultMappingView.ReadOnly = True
        Me.DefaultMappingView.RowHeadersVisible = False
        Me.DefaultMappingView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DefaultMappingView.Size = New System.Drawing.Size(475, 241)
        Me.DefaultMappingView.TabIndex = 2
        'SerialNumberColumn
        Me.SerialNumberColumn.DataPropertyName = ResourceStrings.ddl()
        Me.SerialNumberColumn.HeaderText = ResourceStrings.ddl()
        Me.SerialNumberColumn.Name = ResourceStrings.ddl()
        Me.SerialNumberColumn.ReadOnly = True
        Me.SerialNumberColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.SerialNumberColumn.Visible = False
        'ListTypeColumn
        Me.ListTypeColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ListTypeColumn.DataPropertyName = ResourceStrings.dix()
        Me.ListTypeColumn.HeaderText = ResourceStrings.dix()
        Me.ListTypeColumn.Name = ResourceStrings.dkr()
        Me.ListTypeColumn.ReadOnly = True
        Me.ListTypeColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        'ReferenceDgvColumn
        Me.ReferenceDgvColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ReferenceDgvColumn.DataPropertyName = ResourceStrings.diy()
        Me.ReferenceDgvColumn.HeaderText = ResourceStrings.diy()
        Me.ReferenceDgvColumn.Name = ResourceStrings.dks()
        Me.ReferenceDgvColumn.ReadOnly = True
        Me.ReferenceDgvColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        'ReferenceSettingsDialog
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(490, 456)
        Me.Controls.Add(Me.ReferenceGroupBox)
        Me.Controls.Add(Me.ReferenceOptionsPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font(ResourceStrings.bcu(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ResourceStrings.dit()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ResourceStrings.dkt()
        Me.ActionPanel.ResumeLayout(False)
        Me.BannerPanel.ResumeLayout(False)
        Me.ReferenceOptionsPanel.ResumeLayout(False)
        Me.ReferenceOptionsPanel.PerformLayout()
        Me.ReferenceGroupBox.ResumeLayout(False)
        Me.SpecificReferencePanel.ResumeLayout(False)
        CType(Me.ReferenceColumnSettingsView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UniqueReferencePanel.ResumeLayout(False)
        Me.UniqueReferencePanel.PerformLayout()
        Me.TemplatePanel.ResumeLayout(False)
        CType(Me.DefaultMappingView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents TemplateLabel As System.Windows.Forms.Label
    Friend WithEvents UsePredefinedTemplateRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CommonReferenceComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UseCommonReferenceRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents UseSpecificReferenceRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CommonReferenceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CommonReferenceLabel As System.Windows.Forms.Label
    Friend WithEvents ReferenceOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents TemplateButton As System.Windows.Forms.Button
    Friend WithEvents ReferenceGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SpecificReferencePanel As System.Windows.Forms.Panel
    Friend WithEvents ReferenceColumnSettingsView As System.Windows.Forms.DataGridView
    Friend WithEvents TemplatePanel As System.Windows.Forms.Panel
    Friend WithEvents DefaultMappingView As System.Windows.Forms.DataGridView
    Friend WithEvents TemplateNameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UniqueReferencePanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents LoadButton As System.Windows.Forms.Button
    Friend WithEvents GoButton As System.Windows.Forms.Button
    Friend WithEvents BatchFileTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BatchFileLabel As System.Windows.Forms.Label
    Friend WithEvents AvailableFieldsListBox As System.Windows.Forms.ListBox
    Friend WithEvents ListUrlLabel As System.Windows.Forms.Label
    Friend WithEvents SetReferenceButton As System.Windows.Forms.Button
    Friend WithEvents ReferenceColumnTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ReferenceColumnLabel As System.Windows.Forms.Label
    Friend WithEvents AvailableFieldsLabel As System.Windows.Forms.Label
    Friend WithEvents UrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SourceUrlColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceReferenceColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ReferenceButtonColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents ItemTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SerialNumberColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ListTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ReferenceDgvColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
