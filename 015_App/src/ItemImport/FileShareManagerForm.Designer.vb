Imports App.Strings

Namespace ItemImport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileShareManagerForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileShareManagerForm))
        Me.btClose = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btRemove = New System.Windows.Forms.Button()
        Me.btAdd = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.FileShareManagerDataGridView = New System.Windows.Forms.DataGridView()
        Me.SNColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PNColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1.SuspendLayout()
        Me.BannerPanel.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.FileShareManagerDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btClose
        '
        Me.btClose.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btClose.Location = New System.Drawing.Point(303, 5)
        Me.btClose.Name = StringTable.DecodeAt118956Len14()
        Me.btClose.Size = New System.Drawing.Size(75, 23)
        Me.btClose.TabIndex = 0
        Me.btClose.Text = StringTable.DecodeAt15574Len12()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btClose)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 258)
        Me.Panel1.Name = StringTable.DecodeAt22342Len12()
        Me.Panel1.Size = New System.Drawing.Size(385, 34)
        Me.Panel1.TabIndex = 1
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = StringTable.DecodeAt118934Len22()
        Me.BannerPanel.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.BannerPanel.Size = New System.Drawing.Size(385, 62)
        Me.BannerPanel.TabIndex = 2
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(7, 3)
        Me.BannerLabel.Name = StringTable.DecodeAt21650Len22()
        Me.BannerLabel.Size = New System.Drawing.Size(378, 58)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = resources.GetString(StringTable.DecodeAt28578Len32())
        Me.BannerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btRemove)
        Me.Panel3.Controls.Add(Me.btAdd)
        Me.Panel3.Controls.Add(Me.Panel5)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 62)
        Me.Panel3.Name = StringTable.GetTableText419()
        Me.Panel3.Size = New System.Drawing.Size(385, 196)
        Me.Panel3.TabIndex = 5
        '
        'btRemove
        '
        Me.btRemove.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btRemove.Location = New System.Drawing.Point(303, 38)
        Me.btRemove.Name = StringTable.DecodeAt68928Len16()
        Me.btRemove.Size = New System.Drawing.Size(75, 23)
        Me.btRemove.TabIndex = 4
        Me.btRemove.Text = StringTable.DecodeAt63460Len14()
        Me.btRemove.UseVisualStyleBackColor = True
        '
        'btAdd
        '
        Me.btAdd.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btAdd.Location = New System.Drawing.Point(303, 9)
        Me.btAdd.Name = StringTable.DecodeAt69368Len10()
        Me.btAdd.Size = New System.Drawing.Size(75, 23)
        Me.btAdd.TabIndex = 2
        Me.btAdd.Text = StringTable.DecodeAt13942Len14()
        Me.btAdd.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.FileShareManagerDataGridView)
        Me.Panel5.Location = New System.Drawing.Point(7, 9)
        Me.Panel5.Name = StringTable.DecodeAt13622Len12()
        Me.Panel5.Size = New System.Drawing.Size(286, 184)
        Me.Panel5.TabIndex = 1
        '
        'FileShareManagerDataGridView
        '
        Me.FileShareManagerDataGridView.AllowUserToAddRows = False
        Me.FileShareManagerDataGridView.AllowUserToResizeRows = False
        Me.FileShareManagerDataGridView.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.FileShareManagerDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SNColumn, Me.PNColumn})
        Me.FileShareManagerDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileShareManagerDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.FileShareManagerDataGridView.Name = StringTable.DecodeAt73286Len56()
        Me.FileShareManagerDataGridView.ReadOnly = True
        Me.FileShareManagerDataGridView.RowHeadersVisible = False
        Me.FileShareManagerDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.FileShareManagerDataGridView.Size = New System.Drawing.Size(286, 184)
        Me.FileShareManagerDataGridView.TabIndex = 0
        '
        'SNColumn
        '
        Me.SNColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.SNColumn.DataPropertyName = StringTable.DecodeAt84410Len26()
        Me.SNColumn.FillWeight = 102.8765!
        Me.SNColumn.HeaderText = StringTable.DecodeAt72396Len30()
        Me.SNColumn.Name = StringTable.DecodeAt11916Len16()
        Me.SNColumn.ReadOnly = True
        '
        'PNColumn
        '
        Me.PNColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PNColumn.DataPropertyName = StringTable.DecodeAt78796Len22()
        Me.PNColumn.HeaderText = StringTable.DecodeAt27840Len24()
        Me.PNColumn.Name = StringTable.DecodeAt11464Len16()
        Me.PNColumn.ReadOnly = True
        '
        'FileShareManagerForm
        '
        Me.AcceptButton = Me.btClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btClose
        Me.ClientSize = New System.Drawing.Size(385, 292)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = StringTable.DecodeAt71690Len44()
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = StringTable.DecodeAt71084Len36()
        Me.Panel1.ResumeLayout(False)
        Me.BannerPanel.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        CType(Me.FileShareManagerDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btRemove As System.Windows.Forms.Button
    Friend WithEvents btAdd As System.Windows.Forms.Button
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents FileShareManagerDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents SNColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PNColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
