Namespace Pelvera.XPlica.UIManagement.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RetryFileViewerDialog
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
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.chkBoxSelectAll = New System.Windows.Forms.CheckBox()
        Me.btnRetry = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.MetadataDataGridView = New System.Windows.Forms.DataGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkboxcolumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourcePath = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationPath = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StoragePath = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourcePortAddress = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationPortAddress = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceTotalObjects = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.MetadataDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkBoxSelectAll
        '
        Me.chkBoxSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkBoxSelectAll.AutoSize = True
        Me.chkBoxSelectAll.Location = New System.Drawing.Point(10, 305)
        Me.chkBoxSelectAll.Name = "chkBoxSelectAll"
        Me.chkBoxSelectAll.Size = New System.Drawing.Size(70, 17)
        Me.chkBoxSelectAll.TabIndex = 4
        Me.chkBoxSelectAll.Text = ""
        Me.chkBoxSelectAll.UseVisualStyleBackColor = True
        '
        'btnRetry
        '
        Me.btnRetry.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRetry.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnRetry.Location = New System.Drawing.Point(599, 299)
        Me.btnRetry.Name = "btnRetry"
        Me.btnRetry.Size = New System.Drawing.Size(75, 23)
        Me.btnRetry.TabIndex = 5
        Me.btnRetry.Text = "Retry"
        Me.btnRetry.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(680, 299)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = ""
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'MetadataDataGridView
        '
        Me.MetadataDataGridView.AllowUserToAddRows = False
        Me.MetadataDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle14.BackColor = System.Drawing.Color.WhiteSmoke
        Me.MetadataDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle14
        Me.MetadataDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.MetadataDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.MetadataDataGridView.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MetadataDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.MetadataDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MetadataDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.chkboxcolumn, Me.SNo, Me.SourcePath, Me.DestinationPath, Me.StoragePath, Me.SourcePortAddress, Me.DestinationPortAddress, Me.SourceTotalObjects})
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle16.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle16.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.MenuBar
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MetadataDataGridView.DefaultCellStyle = DataGridViewCellStyle16
        Me.MetadataDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MetadataDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.MetadataDataGridView.GridColor = System.Drawing.SystemColors.Control
        Me.MetadataDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.MetadataDataGridView.Name = "MetadataDataGridView"
        Me.MetadataDataGridView.ReadOnly = True
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle17.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MetadataDataGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle17
        Me.MetadataDataGridView.RowHeadersVisible = False
        Me.MetadataDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MetadataDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle18
        Me.MetadataDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.MetadataDataGridView.Size = New System.Drawing.Size(745, 279)
        Me.MetadataDataGridView.StandardTab = True
        Me.MetadataDataGridView.TabIndex = 7
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.MetadataDataGridView)
        Me.Panel1.Location = New System.Drawing.Point(10, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(745, 279)
        Me.Panel1.TabIndex = 8
        '
        'chkboxcolumn
        '
        Me.chkboxcolumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.chkboxcolumn.HeaderText = ""
        Me.chkboxcolumn.Name = "chkboxcolumn"
        Me.chkboxcolumn.ReadOnly = True
        Me.chkboxcolumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.chkboxcolumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.chkboxcolumn.Width = 25
        '
        'SNo
        '
        Me.SNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.SNo.HeaderText = ""
        Me.SNo.Name = "SNo"
        Me.SNo.ReadOnly = True
        Me.SNo.Visible = False
        Me.SNo.Width = 65
        '
        'SourcePath
        '
        Me.SourcePath.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.SourcePath.HeaderText = "SourcePath"
        Me.SourcePath.Name = "SourcePath"
        Me.SourcePath.ReadOnly = True
        Me.SourcePath.Width = 109
        '
        'DestinationPath
        '
        Me.DestinationPath.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DestinationPath.HeaderText = "DestinationPath"
        Me.DestinationPath.Name = "DestinationPath"
        Me.DestinationPath.ReadOnly = True
        Me.DestinationPath.Width = 109
        '
        'StoragePath
        '
        Me.StoragePath.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.StoragePath.HeaderText = "StoragePath"
        Me.StoragePath.Name = "StoragePath"
        Me.StoragePath.ReadOnly = True
        Me.StoragePath.Width = 109
        '
        'SourcePortAddress
        '
        Me.SourcePortAddress.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.SourcePortAddress.HeaderText = "Source Repository Address"
        Me.SourcePortAddress.Name = "SourcePortAddress"
        Me.SourcePortAddress.ReadOnly = True
        Me.SourcePortAddress.Width = 108
        '
        'DestinationPortAddress
        '
        Me.DestinationPortAddress.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DestinationPortAddress.HeaderText = "Dest Repository Address"
        Me.DestinationPortAddress.Name = "DestinationPortAddress"
        Me.DestinationPortAddress.ReadOnly = True
        Me.DestinationPortAddress.Width = 109
        '
        'SourceTotalObjects
        '
        Me.SourceTotalObjects.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.SourceTotalObjects.HeaderText = "TotalObjectCount"
        Me.SourceTotalObjects.Name = "SourceTotalObjects"
        Me.SourceTotalObjects.ReadOnly = True
        Me.SourceTotalObjects.Width = 109
        '
        'RetryFileViewerDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(763, 334)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnRetry)
        Me.Controls.Add(Me.chkBoxSelectAll)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RetryFileViewerDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ""
        CType(Me.MetadataDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkBoxSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnRetry As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents MetadataDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkboxcolumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents SNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourcePath As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationPath As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StoragePath As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourcePortAddress As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationPortAddress As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceTotalObjects As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
