Namespace App.Filters
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MoveFilesPage
    Inherits WizardFramework.WizardPageBase

    'UserControl overrides dispose to clean up the component list.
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ItemsDataGridView = New System.Windows.Forms.DataGridView()
        Me.Source = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Destination = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AddEdit_Button = New System.Windows.Forms.Button()
        Me.MovePanel = New System.Windows.Forms.Panel()
        Me.DeleteTheFileAlreadyExistsCheckbox = New System.Windows.Forms.CheckBox()
        Me.FolderBrowserButton = New System.Windows.Forms.Button()
        Me.txtTargetLocation = New System.Windows.Forms.TextBox()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.cboFileOption = New System.Windows.Forms.ComboBox()
        Me.lblMoveOption = New System.Windows.Forms.Label()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MoveNo = New System.Windows.Forms.RadioButton()
        Me.MoveYes = New System.Windows.Forms.RadioButton()
        Me.MoveLabel = New System.Windows.Forms.Label()
        Me.MoveFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.ItemsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MovePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ItemsDataGridView
        '
        Me.ItemsDataGridView.AllowUserToAddRows = False
        Me.ItemsDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ItemsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.ItemsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.ItemsDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.ItemsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ItemsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Source, Me.Destination})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font(TaskWizard.UiText.DefaultFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsDataGridView.DefaultCellStyle = DataGridViewCellStyle2
        Me.ItemsDataGridView.GridColor = System.Drawing.SystemColors.Control
        Me.ItemsDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.ItemsDataGridView.MultiSelect = False
        Me.ItemsDataGridView.Name = TaskWizard.UiText.ItemsGridName()
        Me.ItemsDataGridView.ReadOnly = True
        Me.ItemsDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.ItemsDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.ItemsDataGridView.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.ItemsDataGridView.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ItemsDataGridView.Size = New System.Drawing.Size(630, 196)
        Me.ItemsDataGridView.StandardTab = True
        Me.ItemsDataGridView.TabIndex = 1
        '
        'Source
        '
        Me.Source.DataPropertyName = TaskWizard.UiText.SourceColumnProperty()
        Me.Source.HeaderText = TaskWizard.UiText.SourceColumnHeader()
        Me.Source.Name = TaskWizard.UiText.SourceColumnName()
        Me.Source.ReadOnly = True
        '
        'Destination
        '
        Me.Destination.DataPropertyName = TaskWizard.UiText.DestinationColumnProperty()
        Me.Destination.HeaderText = TaskWizard.UiText.DestinationColumnHeader()
        Me.Destination.Name = TaskWizard.UiText.DestinationColumnName()
        Me.Destination.ReadOnly = True
        '
        'AddEdit_Button
        '
        Me.AddEdit_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddEdit_Button.Location = New System.Drawing.Point(540, 203)
        Me.AddEdit_Button.Name = TaskWizard.UiText.AddEditButtonName()
        Me.AddEdit_Button.Size = New System.Drawing.Size(90, 23)
        Me.AddEdit_Button.TabIndex = 0
        Me.AddEdit_Button.Text = TaskWizard.UiText.AddEditButtonText()
        Me.AddEdit_Button.UseVisualStyleBackColor = True
        '
        'MovePanel
        '
        Me.MovePanel.Controls.Add(Me.DeleteTheFileAlreadyExistsCheckbox)
        Me.MovePanel.Controls.Add(Me.FolderBrowserButton)
        Me.MovePanel.Controls.Add(Me.txtTargetLocation)
        Me.MovePanel.Controls.Add(Me.lblTarget)
        Me.MovePanel.Controls.Add(Me.cboFileOption)
        Me.MovePanel.Controls.Add(Me.lblMoveOption)
        Me.MovePanel.Enabled = False
        Me.MovePanel.Location = New System.Drawing.Point(0, 267)
        Me.MovePanel.Name = TaskWizard.UiText.MovePanelName()
        Me.MovePanel.Size = New System.Drawing.Size(630, 83)
        Me.MovePanel.TabIndex = 3
        '
        'DeleteTheFileAlreadyExistsCheckbox
        '
        Me.DeleteTheFileAlreadyExistsCheckbox.AutoSize = True
        Me.DeleteTheFileAlreadyExistsCheckbox.Location = New System.Drawing.Point(92, 61)
        Me.DeleteTheFileAlreadyExistsCheckbox.Name = TaskWizard.UiText.DeleteExistingCheckBoxName()
        Me.DeleteTheFileAlreadyExistsCheckbox.Size = New System.Drawing.Size(284, 17)
        Me.DeleteTheFileAlreadyExistsCheckbox.TabIndex = 8
        Me.DeleteTheFileAlreadyExistsCheckbox.Text = TaskWizard.UiText.DeleteExistingCheckBoxText()
        Me.DeleteTheFileAlreadyExistsCheckbox.UseVisualStyleBackColor = True
        '
        'FolderBrowserButton
        '
        Me.FolderBrowserButton.Location = New System.Drawing.Point(436, 30)
        Me.FolderBrowserButton.Name = TaskWizard.UiText.FolderBrowserButtonName()
        Me.FolderBrowserButton.Size = New System.Drawing.Size(27, 23)
        Me.FolderBrowserButton.TabIndex = 6
        Me.FolderBrowserButton.Text = TaskWizard.UiText.BrowseButtonText()
        Me.FolderBrowserButton.UseVisualStyleBackColor = True
        '
        'txtTargetLocation
        '
        Me.txtTargetLocation.Location = New System.Drawing.Point(92, 32)
        Me.txtTargetLocation.Name = TaskWizard.UiText.TargetLocationTextBoxName()
        Me.txtTargetLocation.Size = New System.Drawing.Size(339, 21)
        Me.txtTargetLocation.TabIndex = 5
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Font = New System.Drawing.Font(TaskWizard.UiText.DefaultFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTarget.Location = New System.Drawing.Point(5, 37)
        Me.lblTarget.Name = TaskWizard.UiText.TargetLabelName()
        Me.lblTarget.Size = New System.Drawing.Size(83, 13)
        Me.lblTarget.TabIndex = 12
        Me.lblTarget.Text = TaskWizard.UiText.TargetLabelText()
        '
        'cboFileOption
        '
        Me.cboFileOption.DropDownHeight = 108
        Me.cboFileOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFileOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboFileOption.FormattingEnabled = True
        Me.cboFileOption.IntegralHeight = False
        Me.cboFileOption.Items.AddRange(New Object() {TaskWizard.UiText.MoveOptionItem1(), TaskWizard.UiText.MoveOptionItem2(), TaskWizard.UiText.MoveOptionItem3()})
        Me.cboFileOption.Location = New System.Drawing.Point(92, 5)
        Me.cboFileOption.Name = TaskWizard.UiText.FileOptionComboName()
        Me.cboFileOption.Size = New System.Drawing.Size(339, 21)
        Me.cboFileOption.TabIndex = 4
        '
        'lblMoveOption
        '
        Me.lblMoveOption.AutoSize = True
        Me.lblMoveOption.Location = New System.Drawing.Point(5, 8)
        Me.lblMoveOption.Name = TaskWizard.UiText.MoveOptionLabelName()
        Me.lblMoveOption.Size = New System.Drawing.Size(77, 13)
        Me.lblMoveOption.TabIndex = 10
        Me.lblMoveOption.Text = TaskWizard.UiText.MoveOptionLabelText()
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = TaskWizard.UiText.SourceColumnProperty()
        Me.DataGridViewTextBoxColumn1.HeaderText = TaskWizard.UiText.SourceColumnHeader()
        Me.DataGridViewTextBoxColumn1.Name = TaskWizard.UiText.Column1Name()
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 314
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = TaskWizard.UiText.DestinationColumnProperty()
        Me.DataGridViewTextBoxColumn2.HeaderText = TaskWizard.UiText.DestinationColumnHeader()
        Me.DataGridViewTextBoxColumn2.Name = TaskWizard.UiText.Column2Name()
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 313
        '
        'MoveNo
        '
        Me.MoveNo.AutoSize = True
        Me.MoveNo.Location = New System.Drawing.Point(399, 248)
        Me.MoveNo.Name = TaskWizard.UiText.MoveNoName()
        Me.MoveNo.Size = New System.Drawing.Size(38, 17)
        Me.MoveNo.TabIndex = 3
        Me.MoveNo.TabStop = True
        Me.MoveNo.Text = TaskWizard.UiText.NoText()
        Me.MoveNo.UseVisualStyleBackColor = True
        '
        'MoveYes
        '
        Me.MoveYes.AutoSize = True
        Me.MoveYes.Location = New System.Drawing.Point(344, 248)
        Me.MoveYes.Name = TaskWizard.UiText.MoveYesName()
        Me.MoveYes.Size = New System.Drawing.Size(42, 17)
        Me.MoveYes.TabIndex = 2
        Me.MoveYes.TabStop = True
        Me.MoveYes.Text = TaskWizard.UiText.YesText()
        Me.MoveYes.UseVisualStyleBackColor = True
        '
        'MoveLabel
        '
        Me.MoveLabel.Location = New System.Drawing.Point(5, 250)
        Me.MoveLabel.Name = TaskWizard.UiText.MoveLabelName()
        Me.MoveLabel.Size = New System.Drawing.Size(464, 13)
        Me.MoveLabel.TabIndex = 1
        Me.MoveLabel.Text = TaskWizard.UiText.MoveLabelText()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(TaskWizard.UiText.DefaultFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 227)
        Me.Label1.Name = TaskWizard.UiText.Label1Name()
        Me.Label1.Size = New System.Drawing.Size(210, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = TaskWizard.UiText.Label1Text()
        '
        'MoveFilesPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.MoveNo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MoveYes)
        Me.Controls.Add(Me.MoveLabel)
        Me.Controls.Add(Me.MovePanel)
        Me.Controls.Add(Me.ItemsDataGridView)
        Me.Controls.Add(Me.AddEdit_Button)
        Me.SetPageDescription(TaskWizard.UiText.MoveFilesPageDescription())
        Me.Name = TaskWizard.UiText.MoveFilesPageName()
        Me.Size = New System.Drawing.Size(630, 350)
        Me.SetTitle(TaskWizard.UiText.MoveFilesPageTitle())
        CType(Me.ItemsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MovePanel.ResumeLayout(False)
        Me.MovePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ItemsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents AddEdit_Button As System.Windows.Forms.Button
    Friend WithEvents Source As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Destination As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MovePanel As System.Windows.Forms.Panel

    Friend WithEvents DeleteTheFileAlreadyExistsCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents FolderBrowserButton As System.Windows.Forms.Button
    Friend WithEvents txtTargetLocation As System.Windows.Forms.TextBox
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Private WithEvents cboFileOption As System.Windows.Forms.ComboBox
    Private WithEvents lblMoveOption As System.Windows.Forms.Label
    Friend WithEvents MoveLabel As System.Windows.Forms.Label
    Friend WithEvents MoveNo As System.Windows.Forms.RadioButton
    Friend WithEvents MoveYes As System.Windows.Forms.RadioButton
    Friend WithEvents MoveFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
End Namespace
