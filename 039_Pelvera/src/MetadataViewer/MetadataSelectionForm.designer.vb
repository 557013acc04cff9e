Namespace MetadataViewer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataSelectionForm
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
        Dim DataGridViewCellStyle49 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle50 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle51 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle52 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle53 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SelectAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.RetryButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.MetadataGrid = New System.Windows.Forms.DataGridView()
        Me.CheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SerialNumberColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourcePathColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationPathColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StoragePathColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourcePortColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationPortColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceTotalObjectsColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridPanel = New System.Windows.Forms.Panel()
        CType(Me.MetadataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GridPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'SelectAllCheckBox
        '
        Me.SelectAllCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SelectAllCheckBox.AutoSize = True
        Me.SelectAllCheckBox.Location = New System.Drawing.Point(10, 305)
        Me.SelectAllCheckBox.Name = "chkBoxSelectAll"
        Me.SelectAllCheckBox.Size = New System.Drawing.Size(70, 17)
        Me.SelectAllCheckBox.TabIndex = 4
        Me.SelectAllCheckBox.Text = "Select All"
        Me.SelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'RetryButton
        '
        Me.RetryButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RetryButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.RetryButton.Location = New System.Drawing.Point(599, 299)
        Me.RetryButton.Name = "btnRetry"
        Me.RetryButton.Size = New System.Drawing.Size(75, 23)
        Me.RetryButton.TabIndex = 5
        Me.RetryButton.Text = "Copy"
        Me.RetryButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(680, 299)
        Me.CancelButton.Name = "btnCancel"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 6
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'MetadataGrid
        '
        Me.MetadataGrid.AllowUserToAddRows = False
        Me.MetadataGrid.AllowUserToDeleteRows = False
        DataGridViewCellStyle49.BackColor = System.Drawing.Color.WhiteSmoke
        Me.MetadataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle49
        Me.MetadataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.MetadataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.MetadataGrid.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle50.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle50.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle50.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle50.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle50.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle50.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle50.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MetadataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle50
        Me.MetadataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MetadataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CheckBoxColumn, Me.SerialNumberColumn, Me.SourcePathColumn, Me.DestinationPathColumn, Me.StoragePathColumn, Me.SourcePortColumn, Me.DestinationPortColumn, Me.SourceTotalObjectsColumn})
        DataGridViewCellStyle51.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle51.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle51.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle51.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle51.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle51.SelectionBackColor = System.Drawing.SystemColors.MenuBar
        DataGridViewCellStyle51.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle51.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MetadataGrid.DefaultCellStyle = DataGridViewCellStyle51
        Me.MetadataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MetadataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.MetadataGrid.GridColor = System.Drawing.SystemColors.Control
        Me.MetadataGrid.Location = New System.Drawing.Point(0, 0)
        Me.MetadataGrid.Name = "MetadataDataGridView"
        Me.MetadataGrid.ReadOnly = True
        DataGridViewCellStyle52.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle52.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle52.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle52.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle52.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle52.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle52.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MetadataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle52
        Me.MetadataGrid.RowHeadersVisible = False
        Me.MetadataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle53.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MetadataGrid.RowsDefaultCellStyle = DataGridViewCellStyle53
        Me.MetadataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.MetadataGrid.Size = New System.Drawing.Size(745, 279)
        Me.MetadataGrid.StandardTab = True
        Me.MetadataGrid.TabIndex = 7
        '
        'CheckBoxColumn
        '
        Me.CheckBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.CheckBoxColumn.HeaderText = ""
        Me.CheckBoxColumn.Name = "chkboxcolumn"
        Me.CheckBoxColumn.ReadOnly = True
        Me.CheckBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CheckBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.CheckBoxColumn.Width = 25
        '
        'SerialNumberColumn
        '
        Me.SerialNumberColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.SerialNumberColumn.HeaderText = "SNo."
        Me.SerialNumberColumn.Name = "SNo"
        Me.SerialNumberColumn.ReadOnly = True
        Me.SerialNumberColumn.Width = 65
        '
        'SourcePathColumn
        '
        Me.SourcePathColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.SourcePathColumn.HeaderText = "Source Path"
        Me.SourcePathColumn.Name = "SourcePath"
        Me.SourcePathColumn.ReadOnly = True
        Me.SourcePathColumn.Width = 109
        '
        'DestinationPathColumn
        '
        Me.DestinationPathColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DestinationPathColumn.HeaderText = "Destination Path"
        Me.DestinationPathColumn.Name = "DestinationPath"
        Me.DestinationPathColumn.ReadOnly = True
        Me.DestinationPathColumn.Width = 109
        '
        'StoragePathColumn
        '
        Me.StoragePathColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.StoragePathColumn.HeaderText = "Storage Path"
        Me.StoragePathColumn.Name = "StoragePath"
        Me.StoragePathColumn.ReadOnly = True
        Me.StoragePathColumn.Width = 109
        '
        'SourcePortColumn
        '
        Me.SourcePortColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.SourcePortColumn.HeaderText = "Source Port Address"
        Me.SourcePortColumn.Name = "SourcePortAddress"
        Me.SourcePortColumn.ReadOnly = True
        Me.SourcePortColumn.Width = 108
        '
        'DestinationPortColumn
        '
        Me.DestinationPortColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DestinationPortColumn.HeaderText = "Destination Port Address"
        Me.DestinationPortColumn.Name = "DestinationPortAddress"
        Me.DestinationPortColumn.ReadOnly = True
        Me.DestinationPortColumn.Width = 109
        '
        'SourceTotalObjectsColumn
        '
        Me.SourceTotalObjectsColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.SourceTotalObjectsColumn.HeaderText = "SourceTotalObjects"
        Me.SourceTotalObjectsColumn.Name = "SourceTotalObjects"
        Me.SourceTotalObjectsColumn.ReadOnly = True
        Me.SourceTotalObjectsColumn.Width = 109
        '
        'GridPanel
        '
        Me.GridPanel.Controls.Add(Me.MetadataGrid)
        Me.GridPanel.Location = New System.Drawing.Point(10, 12)
        Me.GridPanel.Name = "Panel1"
        Me.GridPanel.Size = New System.Drawing.Size(745, 279)
        Me.GridPanel.TabIndex = 8
        '
        'MetadataSelectionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(763, 334)
        Me.Controls.Add(Me.GridPanel)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.RetryButton)
        Me.Controls.Add(Me.SelectAllCheckBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RollBackConfirmation"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Copy and Move: Confirm Copy and Move Delete"
        CType(Me.MetadataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GridPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RetryButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents MetadataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents GridPanel As System.Windows.Forms.Panel
    Friend WithEvents CheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents SerialNumberColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourcePathColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationPathColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StoragePathColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourcePortColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationPortColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceTotalObjectsColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
