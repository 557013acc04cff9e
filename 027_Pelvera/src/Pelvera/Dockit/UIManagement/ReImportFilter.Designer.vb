Namespace Pelvera.Dockit.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReImportFilter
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
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReImportFilter))
        Me.ItemsDataGridView = New System.Windows.Forms.DataGridView()
        Me.SelectAll = New System.Windows.Forms.CheckBox()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.NoOfItems = New System.Windows.Forms.Label()
        Me.Seperator1 = New System.Windows.Forms.GroupBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.GridPanel = New System.Windows.Forms.Panel()
        Me.RetryDescPanel = New System.Windows.Forms.Panel()
        Me.RetryDescriptionLabel = New System.Windows.Forms.Label()
        Me.ValidationPanel = New System.Windows.Forms.Panel()
        Me.LastRunTimeStamp = New System.Windows.Forms.Label()
        Me.LastValidationLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ViewResultLabel = New System.Windows.Forms.Label()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TotalSize = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Unprocessed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Errors = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Completed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Total = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Destination = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Source = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewIcon = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DoesInclude = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Index = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValidateSettingsButton = New System.Windows.Forms.Button()
        Me.cmdViewResult = New System.Windows.Forms.Button()
        Me.ViewResultPanel = New System.Windows.Forms.Panel()
        CType(Me.ItemsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ActionPanel.SuspendLayout()
        Me.GridPanel.SuspendLayout()
        Me.RetryDescPanel.SuspendLayout()
        Me.ValidationPanel.SuspendLayout()
        Me.ViewResultPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ItemsDataGridView
        '
        Me.ItemsDataGridView.AllowUserToAddRows = False
        Me.ItemsDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.ItemsDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.ItemsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ItemsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SNo, Me.Index, Me.DoesInclude, Me.ViewIcon, Me.Source, Me.Destination, Me.Total, Me.Completed, Me.Errors, Me.Unprocessed, Me.TotalSize})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsDataGridView.DefaultCellStyle = DataGridViewCellStyle3
        Me.ItemsDataGridView.GridColor = System.Drawing.SystemColors.Control
        Me.ItemsDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.ItemsDataGridView.MultiSelect = False
        Me.ItemsDataGridView.Name = "ItemsDataGridView"
        Me.ItemsDataGridView.RowHeadersVisible = False
        Me.ItemsDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.ItemsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ItemsDataGridView.Size = New System.Drawing.Size(648, 333)
        Me.ItemsDataGridView.StandardTab = True
        Me.ItemsDataGridView.TabIndex = 9
        '
        'SelectAll
        '
        Me.SelectAll.AutoSize = True
        Me.SelectAll.Checked = True
        Me.SelectAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SelectAll.Location = New System.Drawing.Point(12, 19)
        Me.SelectAll.Name = "SelectAll"
        Me.SelectAll.Size = New System.Drawing.Size(15, 14)
        Me.SelectAll.TabIndex = 12
        Me.SelectAll.UseVisualStyleBackColor = True
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.NoOfItems)
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionPanel.Location = New System.Drawing.Point(0, 587)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(648, 35)
        Me.ActionPanel.TabIndex = 13
        '
        'NoOfItems
        '
        Me.NoOfItems.AutoSize = True
        Me.NoOfItems.Location = New System.Drawing.Point(12, 16)
        Me.NoOfItems.Name = "NoOfItems"
        Me.NoOfItems.Size = New System.Drawing.Size(69, 13)
        Me.NoOfItems.TabIndex = 6
        Me.NoOfItems.Text = "No of Items: "
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = "Seperator1"
        Me.Seperator1.Size = New System.Drawing.Size(648, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(566, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(486, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&Save"
        '
        'GridPanel
        '
        Me.GridPanel.Controls.Add(Me.SelectAll)
        Me.GridPanel.Controls.Add(Me.ItemsDataGridView)
        Me.GridPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.GridPanel.Location = New System.Drawing.Point(0, 30)
        Me.GridPanel.Margin = New System.Windows.Forms.Padding(10, 10, 10, 4)
        Me.GridPanel.Name = "GridPanel"
        Me.GridPanel.Size = New System.Drawing.Size(648, 333)
        Me.GridPanel.TabIndex = 3
        '
        'RetryDescPanel
        '
        Me.RetryDescPanel.Controls.Add(Me.RetryDescriptionLabel)
        Me.RetryDescPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.RetryDescPanel.Location = New System.Drawing.Point(0, 0)
        Me.RetryDescPanel.Name = "RetryDescPanel"
        Me.RetryDescPanel.Size = New System.Drawing.Size(648, 30)
        Me.RetryDescPanel.TabIndex = 15
        '
        'RetryDescriptionLabel
        '
        Me.RetryDescriptionLabel.AutoSize = True
        Me.RetryDescriptionLabel.Location = New System.Drawing.Point(3, 9)
        Me.RetryDescriptionLabel.Name = "RetryDescriptionLabel"
        Me.RetryDescriptionLabel.Size = New System.Drawing.Size(442, 13)
        Me.RetryDescriptionLabel.TabIndex = 13
        Me.RetryDescriptionLabel.Text = "Click on the Save button to generate an initial filter file and then modify the c" & _
    "reated filter file. Otherwise, click on OK button to cancel all failed ite"
        '
        'ValidationPanel
        '
        Me.ValidationPanel.Controls.Add(Me.ValidateSettingsButton)
        Me.ValidationPanel.Controls.Add(Me.Label2)
        Me.ValidationPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ValidationPanel.Location = New System.Drawing.Point(0, 363)
        Me.ValidationPanel.Name = "ValidationPanel"
        Me.ValidationPanel.Size = New System.Drawing.Size(648, 108)
        Me.ValidationPanel.TabIndex = 16
        '
        'LastRunTimeStamp
        '
        Me.LastRunTimeStamp.AutoSize = True
        Me.LastRunTimeStamp.Location = New System.Drawing.Point(317, 100)
        Me.LastRunTimeStamp.Name = "LastRunTimeStamp"
        Me.LastRunTimeStamp.Size = New System.Drawing.Size(0, 13)
        Me.LastRunTimeStamp.TabIndex = 9
        '
        'LastValidationLabel
        '
        Me.LastValidationLabel.AutoSize = True
        Me.LastValidationLabel.Location = New System.Drawing.Point(195, 100)
        Me.LastValidationLabel.Name = "LastValidationLabel"
        Me.LastValidationLabel.Size = New System.Drawing.Size(119, 13)
        Me.LastValidationLabel.TabIndex = 8
        Me.LastValidationLabel.Text = "Last validation run on :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(468, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Validating the saved settings of a task is very important for successful processi" & _
    "ng of the failed items that are re-imported from the import/export history repo"
        '
        'ViewResultLabel
        '
        Me.ViewResultLabel.AutoSize = True
        Me.ViewResultLabel.Location = New System.Drawing.Point(3, 3)
        Me.ViewResultLabel.Name = "ViewResultLabel"
        Me.ViewResultLabel.Size = New System.Drawing.Size(613, 13)
        Me.ViewResultLabel.TabIndex = 6
        Me.ViewResultLabel.Text = "Click the ““Validate Settings”” button to validate the saved settings of (re-import" & _
    ") the task, ““Document Library Import””. Before validating, make sure that the sele" & _
    "cted filt"
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewTextBoxColumn1.FillWeight = 64.9655!
        Me.DataGridViewTextBoxColumn1.Frozen = True
        Me.DataGridViewTextBoxColumn1.HeaderText = "S.No"
        Me.DataGridViewTextBoxColumn1.Name = "SerialColumn"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn1.Width = 15
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewTextBoxColumn2.Frozen = True
        Me.DataGridViewTextBoxColumn2.HeaderText = "Index"
        Me.DataGridViewTextBoxColumn2.Name = "IndexColumn"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn2.Visible = False
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.FillWeight = 228.4264!
        Me.DataGridViewTextBoxColumn3.HeaderText = "Settings"
        Me.DataGridViewTextBoxColumn3.Name = "SettingsColumn"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 170
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Destination"
        Me.DataGridViewTextBoxColumn4.Name = "DestinationColumn"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Visible = False
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.FillWeight = 101.3938!
        Me.DataGridViewTextBoxColumn5.HeaderText = "Total"
        Me.DataGridViewTextBoxColumn5.Name = "TotalColumn"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 76
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.FillWeight = 101.3938!
        Me.DataGridViewTextBoxColumn6.HeaderText = "Completed"
        Me.DataGridViewTextBoxColumn6.Name = "CompletedColumn"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 75
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.FillWeight = 101.3938!
        Me.DataGridViewTextBoxColumn7.HeaderText = "Errors"
        Me.DataGridViewTextBoxColumn7.Name = "ErrorsColumn"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 76
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.FillWeight = 101.3938!
        Me.DataGridViewTextBoxColumn8.HeaderText = "Unprocessed"
        Me.DataGridViewTextBoxColumn8.Name = "UnprocessedColumn"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 75
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.FillWeight = 101.3938!
        Me.DataGridViewTextBoxColumn9.HeaderText = "Size"
        Me.DataGridViewTextBoxColumn9.Name = "TotalSizeColumn"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 76
        '
        'TotalSize
        '
        Me.TotalSize.FillWeight = 101.3938!
        Me.TotalSize.HeaderText = "Size"
        Me.TotalSize.Name = "TotalSizeColumn"
        Me.TotalSize.ReadOnly = True
        Me.TotalSize.Width = 76
        '
        'Unprocessed
        '
        Me.Unprocessed.FillWeight = 101.3938!
        Me.Unprocessed.HeaderText = "Unprocessed"
        Me.Unprocessed.Name = "UnprocessedColumn"
        Me.Unprocessed.ReadOnly = True
        Me.Unprocessed.Width = 75
        '
        'Errors
        '
        Me.Errors.FillWeight = 101.3938!
        Me.Errors.HeaderText = "Errors"
        Me.Errors.Name = "Errors"
        Me.Errors.ReadOnly = True
        Me.Errors.Width = 76
        '
        'Completed
        '
        Me.Completed.FillWeight = 101.3938!
        Me.Completed.HeaderText = "Completed"
        Me.Completed.Name = "Completed"
        Me.Completed.ReadOnly = True
        Me.Completed.Width = 75
        '
        'Total
        '
        Me.Total.FillWeight = 101.3938!
        Me.Total.HeaderText = "Total"
        Me.Total.Name = "TotalColumn"
        Me.Total.ReadOnly = True
        Me.Total.Width = 76
        '
        'Destination
        '
        Me.Destination.HeaderText = "Destination"
        Me.Destination.Name = "Destination"
        Me.Destination.ReadOnly = True
        Me.Destination.Visible = False
        Me.Destination.Width = 105
        '
        'Source
        '
        Me.Source.FillWeight = 228.4264!
        Me.Source.HeaderText = "Settings"
        Me.Source.Name = "SettingsColumn"
        Me.Source.ReadOnly = True
        Me.Source.Width = 190
        '
        'ViewIcon
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.ViewIcon.DefaultCellStyle = DataGridViewCellStyle5
        Me.ViewIcon.FillWeight = 58.85538!
        Me.ViewIcon.Frozen = True
        Me.ViewIcon.HeaderText = "View"
        Me.ViewIcon.Name = "ViewIconColumn"
        Me.ViewIcon.ReadOnly = True
        Me.ViewIcon.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ViewIcon.Width = 44
        '
        'DoesInclude
        '
        Me.DoesInclude.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DoesInclude.FillWeight = 40.78387!
        Me.DoesInclude.Frozen = True
        Me.DoesInclude.HeaderText = ""
        Me.DoesInclude.Name = "DoesIncludeColumn"
        Me.DoesInclude.ReadOnly = True
        Me.DoesInclude.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DoesInclude.Width = 20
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
        'SNo
        '
        Me.SNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.SNo.FillWeight = 64.9655!
        Me.SNo.Frozen = True
        Me.SNo.HeaderText = "S.No"
        Me.SNo.Name = "SerialColumn"
        Me.SNo.ReadOnly = True
        Me.SNo.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SNo.Visible = False
        Me.SNo.Width = 15
        '
        'ValidateSettingsButton
        '
        Me.ValidateSettingsButton.Image = My.Resources.Resources.properties_doc_32
        Me.ValidateSettingsButton.Location = New System.Drawing.Point(270, 23)
        Me.ValidateSettingsButton.Name = "ValidateSettingsButton"
        Me.ValidateSettingsButton.Size = New System.Drawing.Size(75, 82)
        Me.ValidateSettingsButton.TabIndex = 10
        Me.ValidateSettingsButton.Text = "Validate Settings"
        Me.ValidateSettingsButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ValidateSettingsButton.UseVisualStyleBackColor = True
        '
        'cmdViewResult
        '
        Me.cmdViewResult.Image = My.Resources.Resources.copy_clipboard_32_h
        Me.cmdViewResult.Location = New System.Drawing.Point(270, 18)
        Me.cmdViewResult.Name = "cmdViewResult"
        Me.cmdViewResult.Size = New System.Drawing.Size(75, 82)
        Me.cmdViewResult.TabIndex = 11
        Me.cmdViewResult.Text = "View Result"
        Me.cmdViewResult.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdViewResult.UseVisualStyleBackColor = True
        '
        'ViewResultPanel
        '
        Me.ViewResultPanel.Controls.Add(Me.cmdViewResult)
        Me.ViewResultPanel.Controls.Add(Me.LastRunTimeStamp)
        Me.ViewResultPanel.Controls.Add(Me.ViewResultLabel)
        Me.ViewResultPanel.Controls.Add(Me.LastValidationLabel)
        Me.ViewResultPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ViewResultPanel.Location = New System.Drawing.Point(0, 471)
        Me.ViewResultPanel.Name = "ViewResultPanel"
        Me.ViewResultPanel.Size = New System.Drawing.Size(648, 116)
        Me.ViewResultPanel.TabIndex = 12
        Me.ViewResultPanel.Visible = False
        '
        'ReImportFilter
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(648, 622)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.ViewResultPanel)
        Me.Controls.Add(Me.ValidationPanel)
        Me.Controls.Add(Me.GridPanel)
        Me.Controls.Add(Me.RetryDescPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ReImportFilter"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Re-Import Filter"
        CType(Me.ItemsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ActionPanel.ResumeLayout(False)
        Me.ActionPanel.PerformLayout()
        Me.GridPanel.ResumeLayout(False)
        Me.GridPanel.PerformLayout()
        Me.RetryDescPanel.ResumeLayout(False)
        Me.RetryDescPanel.PerformLayout()
        Me.ValidationPanel.ResumeLayout(False)
        Me.ValidationPanel.PerformLayout()
        Me.ViewResultPanel.ResumeLayout(False)
        Me.ViewResultPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ItemsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents SelectAll As System.Windows.Forms.CheckBox
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents GridPanel As System.Windows.Forms.Panel
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NoOfItems As System.Windows.Forms.Label
    Friend WithEvents RetryDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents RetryDescPanel As System.Windows.Forms.Panel
    Friend WithEvents ValidationPanel As System.Windows.Forms.Panel
    Friend WithEvents ViewResultLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LastValidationLabel As System.Windows.Forms.Label
    Friend WithEvents LastRunTimeStamp As System.Windows.Forms.Label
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
    Friend WithEvents ValidateSettingsButton As System.Windows.Forms.Button
    Friend WithEvents cmdViewResult As System.Windows.Forms.Button
    Friend WithEvents ViewResultPanel As System.Windows.Forms.Panel
End Class

End Namespace
