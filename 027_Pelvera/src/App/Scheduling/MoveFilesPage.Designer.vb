Namespace App.Scheduling
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MoveFilesPage
    Inherits SharedControls.WizardPageBase

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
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
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle7 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle9 = New System.Windows.Forms.DataGridViewCellStyle()
        Me.MoveFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.ItemsDataGridView = New System.Windows.Forms.DataGridView()
        Me.SNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Index = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DoesInclude = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ViewIcon = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Source = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Destination = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Total = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Completed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Errors = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Unprocessed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TotalSize = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SelectAll = New System.Windows.Forms.CheckBox()
        Me.MoveNo = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MoveYes = New System.Windows.Forms.RadioButton()
        Me.MoveLabel = New System.Windows.Forms.Label()
        Me.MovePanel = New System.Windows.Forms.Panel()
        Me.DeleteTheFileAlreadyExistsCheckbox = New System.Windows.Forms.CheckBox()
        Me.FolderBrowserButton = New System.Windows.Forms.Button()
        Me.txtTargetLocation = New System.Windows.Forms.TextBox()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.cboFileOption = New System.Windows.Forms.ComboBox()
        Me.lblMoveOption = New System.Windows.Forms.Label()
        CType(Me.ItemsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MovePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ItemsDataGridView
        '
        Me.ItemsDataGridView.AllowUserToAddRows = False
        Me.ItemsDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        Me.ItemsDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemsDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.ItemsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ItemsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SNo, Me.Index, Me.DoesInclude, Me.ViewIcon, Me.Source, Me.Destination, Me.Total, Me.Completed, Me.Errors, Me.Unprocessed, Me.TotalSize})
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsDataGridView.DefaultCellStyle = DataGridViewCellStyle8
        Me.ItemsDataGridView.GridColor = System.Drawing.SystemColors.Control
        Me.ItemsDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.ItemsDataGridView.MultiSelect = False
        Me.ItemsDataGridView.Name = "ItemsDataGridView"
        Me.ItemsDataGridView.RowHeadersVisible = False
        Me.ItemsDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle7
        Me.ItemsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ItemsDataGridView.Size = New System.Drawing.Size(630, 224)
        Me.ItemsDataGridView.StandardTab = True
        Me.ItemsDataGridView.TabIndex = 8
        '
        'SNo
        '
        Me.SNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.SNo.FillWeight = 64.9655!
        Me.SNo.Frozen = True
        Me.SNo.HeaderText = "S.No"
        Me.SNo.Name = "SNo"
        Me.SNo.ReadOnly = True
        Me.SNo.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SNo.Width = 15
        '
        'Index
        '
        Me.Index.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Index.Frozen = True
        Me.Index.HeaderText = "Index"
        Me.Index.Name = "Index"
        Me.Index.ReadOnly = True
        Me.Index.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Index.Visible = False
        '
        'DoesInclude
        '
        Me.DoesInclude.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DoesInclude.FillWeight = 40.78387!
        Me.DoesInclude.Frozen = True
        Me.DoesInclude.HeaderText = ""
        Me.DoesInclude.Name = "DoesInclude"
        Me.DoesInclude.ReadOnly = True
        Me.DoesInclude.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DoesInclude.Width = 20
        '
        'ViewIcon
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.ViewIcon.DefaultCellStyle = DataGridViewCellStyle9
        Me.ViewIcon.FillWeight = 58.85538!
        Me.ViewIcon.Frozen = True
        Me.ViewIcon.HeaderText = "View"
        Me.ViewIcon.Name = "ViewIcon"
        Me.ViewIcon.ReadOnly = True
        Me.ViewIcon.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ViewIcon.Width = 44
        '
        'Source
        '
        Me.Source.FillWeight = 228.4264!
        Me.Source.HeaderText = "Source"
        Me.Source.Name = "Source"
        Me.Source.ReadOnly = True
        Me.Source.Width = 170
        '
        'Destination
        '
        Me.Destination.HeaderText = "Destination"
        Me.Destination.Name = "Destination"
        Me.Destination.ReadOnly = True
        Me.Destination.Visible = False
        '
        'Total
        '
        Me.Total.FillWeight = 101.3938!
        Me.Total.HeaderText = "Total"
        Me.Total.Name = "Total"
        Me.Total.ReadOnly = True
        Me.Total.Width = 76
        '
        'Completed
        '
        Me.Completed.FillWeight = 101.3938!
        Me.Completed.HeaderText = "Completed"
        Me.Completed.Name = "Completed"
        Me.Completed.ReadOnly = True
        Me.Completed.Width = 75
        '
        'Errors
        '
        Me.Errors.FillWeight = 101.3938!
        Me.Errors.HeaderText = "Errors"
        Me.Errors.Name = "Errors"
        Me.Errors.ReadOnly = True
        Me.Errors.Width = 76
        '
        'Unprocessed
        '
        Me.Unprocessed.FillWeight = 101.3938!
        Me.Unprocessed.HeaderText = "Unprocessed"
        Me.Unprocessed.Name = "Unprocessed"
        Me.Unprocessed.ReadOnly = True
        Me.Unprocessed.Width = 75
        '
        'TotalSize
        '
        Me.TotalSize.FillWeight = 101.3938!
        Me.TotalSize.HeaderText = "Total Size"
        Me.TotalSize.Name = "TotalSize"
        Me.TotalSize.ReadOnly = True
        Me.TotalSize.Width = 76
        '
        'SelectAll
        '
        Me.SelectAll.AutoSize = True
        Me.SelectAll.Checked = True
        Me.SelectAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SelectAll.Location = New System.Drawing.Point(18, 16)
        Me.SelectAll.Name = "SelectAll"
        Me.SelectAll.Size = New System.Drawing.Size(15, 14)
        Me.SelectAll.TabIndex = 9
        Me.SelectAll.UseVisualStyleBackColor = True
        '
        'MoveNo
        '
        Me.MoveNo.AutoSize = True
        Me.MoveNo.Location = New System.Drawing.Point(402, 248)
        Me.MoveNo.Name = "MoveNo"
        Me.MoveNo.Size = New System.Drawing.Size(38, 17)
        Me.MoveNo.TabIndex = 13
        Me.MoveNo.TabStop = True
        Me.MoveNo.Text = "No"
        Me.MoveNo.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 235)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(210, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Move the successfully copied items?"
        '
        'MoveYes
        '
        Me.MoveYes.AutoSize = True
        Me.MoveYes.Location = New System.Drawing.Point(345, 248)
        Me.MoveYes.Name = "MoveYes"
        Me.MoveYes.Size = New System.Drawing.Size(42, 17)
        Me.MoveYes.TabIndex = 11
        Me.MoveYes.TabStop = True
        Me.MoveYes.Text = "Yes"
        Me.MoveYes.UseVisualStyleBackColor = True
        '
        'MoveLabel
        '
        Me.MoveLabel.Location = New System.Drawing.Point(3, 251)
        Me.MoveLabel.Name = "MoveLabel"
        Me.MoveLabel.Size = New System.Drawing.Size(464, 13)
        Me.MoveLabel.TabIndex = 10
        Me.MoveLabel.Text = "Move:"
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
        Me.MovePanel.Name = "MovePanel"
        Me.MovePanel.Size = New System.Drawing.Size(630, 83)
        Me.MovePanel.TabIndex = 12
        '
        'DeleteTheFileAlreadyExistsCheckbox
        '
        Me.DeleteTheFileAlreadyExistsCheckbox.AutoSize = True
        Me.DeleteTheFileAlreadyExistsCheckbox.Location = New System.Drawing.Point(92, 61)
        Me.DeleteTheFileAlreadyExistsCheckbox.Name = "DeleteTheFileAlreadyExistsCheckbox"
        Me.DeleteTheFileAlreadyExistsCheckbox.Size = New System.Drawing.Size(284, 17)
        Me.DeleteTheFileAlreadyExistsCheckbox.TabIndex = 8
        Me.DeleteTheFileAlreadyExistsCheckbox.Text = "Delete the file already exists in the target location."
        Me.DeleteTheFileAlreadyExistsCheckbox.UseVisualStyleBackColor = True
        '
        'FolderBrowserButton
        '
        Me.FolderBrowserButton.Location = New System.Drawing.Point(437, 30)
        Me.FolderBrowserButton.Name = "FolderBrowserButton"
        Me.FolderBrowserButton.Size = New System.Drawing.Size(27, 23)
        Me.FolderBrowserButton.TabIndex = 6
        Me.FolderBrowserButton.Text = "..."
        Me.FolderBrowserButton.UseVisualStyleBackColor = True
        '
        'txtTargetLocation
        '
        Me.txtTargetLocation.Location = New System.Drawing.Point(92, 32)
        Me.txtTargetLocation.Name = "txtTargetLocation"
        Me.txtTargetLocation.Size = New System.Drawing.Size(339, 21)
        Me.txtTargetLocation.TabIndex = 5
        Me.txtTargetLocation.Text = "This Option will refresh the Source location"
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTarget.Location = New System.Drawing.Point(5, 37)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(83, 13)
        Me.lblTarget.TabIndex = 12
        Me.lblTarget.Text = "Target Location:"
        '
        'cboFileOption
        '
        Me.cboFileOption.DropDownHeight = 108
        Me.cboFileOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFileOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboFileOption.FormattingEnabled = True
        Me.cboFileOption.IntegralHeight = False
        Me.cboFileOption.Items.AddRange(New Object() {"Create New Folder", "Overwrite", "Keep Both"})
        Me.cboFileOption.Location = New System.Drawing.Point(92, 5)
        Me.cboFileOption.Name = "cboFileOption"
        Me.cboFileOption.Size = New System.Drawing.Size(339, 21)
        Me.cboFileOption.TabIndex = 4
        '
        'lblMoveOption
        '
        Me.lblMoveOption.AutoSize = True
        Me.lblMoveOption.Location = New System.Drawing.Point(5, 8)
        Me.lblMoveOption.Name = "lblMoveOption"
        Me.lblMoveOption.Size = New System.Drawing.Size(77, 13)
        Me.lblMoveOption.TabIndex = 10
        Me.lblMoveOption.Text = "If file exists:"
        '
        'MoveFilesPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.MoveNo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MoveYes)
        Me.Controls.Add(Me.MoveLabel)
        Me.Controls.Add(Me.MovePanel)
        Me.Controls.Add(Me.SelectAll)
        Me.Controls.Add(Me.ItemsDataGridView)
        Me.SetPageDescription(TaskWizard.ResourceStrings.FilesPageDescription())
        Me.Name = "MoveFilesPage"
        Me.Size = New System.Drawing.Size(630, 350)
        Me.SetPageTitle("Files")
        CType(Me.ItemsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MovePanel.ResumeLayout(False)
        Me.MovePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MoveFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ItemsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents MoveNo As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MoveYes As System.Windows.Forms.RadioButton
    Friend WithEvents MoveLabel As System.Windows.Forms.Label
    Friend WithEvents MovePanel As System.Windows.Forms.Panel
    Friend WithEvents DeleteTheFileAlreadyExistsCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents FolderBrowserButton As System.Windows.Forms.Button
    Friend WithEvents txtTargetLocation As System.Windows.Forms.TextBox
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Private WithEvents cboFileOption As System.Windows.Forms.ComboBox
    Private WithEvents lblMoveOption As System.Windows.Forms.Label
    Friend WithEvents SNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Index As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DoesInclude As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ViewIcon As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Source As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Destination As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Total As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Completed As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Errors As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Unprocessed As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TotalSize As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
