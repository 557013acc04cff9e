Namespace ItemImport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CredentialManagerForm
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.EditButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.ActiveDirectoryDataGridView = New System.Windows.Forms.DataGridView()
        Me.DNColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SNColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PNColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.ActiveDirectoryDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BannerLabel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(385, 57)
        Me.Panel1.TabIndex = 2
        '
        'BannerLabel
        '
        Me.BannerLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(6, 2)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(373, 50)
        Me.BannerLabel.TabIndex = 6
        Me.BannerLabel.Text = "Description"
        Me.BannerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.CloseButton)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 261)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(385, 31)
        Me.Panel2.TabIndex = 3
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(304, 3)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 6
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.DeleteButton)
        Me.Panel3.Controls.Add(Me.EditButton)
        Me.Panel3.Controls.Add(Me.AddButton)
        Me.Panel3.Controls.Add(Me.Panel5)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 57)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(385, 204)
        Me.Panel3.TabIndex = 4
        '
        'DeleteButton
        '
        Me.DeleteButton.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.DeleteButton.Location = New System.Drawing.Point(304, 64)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(75, 23)
        Me.DeleteButton.TabIndex = 4
        Me.DeleteButton.Text = "&Delete"
        Me.DeleteButton.UseVisualStyleBackColor = True
        '
        'EditButton
        '
        Me.EditButton.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.EditButton.Location = New System.Drawing.Point(304, 35)
        Me.EditButton.Name = "EditButton"
        Me.EditButton.Size = New System.Drawing.Size(75, 23)
        Me.EditButton.TabIndex = 3
        Me.EditButton.Text = "&Edit"
        Me.EditButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.AddButton.Location = New System.Drawing.Point(304, 6)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(75, 23)
        Me.AddButton.TabIndex = 2
        Me.AddButton.Text = "&Add"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.ActiveDirectoryDataGridView)
        Me.Panel5.Location = New System.Drawing.Point(11, 5)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(286, 194)
        Me.Panel5.TabIndex = 1
        '
        'ActiveDirectoryDataGridView
        '
        Me.ActiveDirectoryDataGridView.AllowUserToAddRows = False
        Me.ActiveDirectoryDataGridView.AllowUserToResizeRows = False
        Me.ActiveDirectoryDataGridView.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.ActiveDirectoryDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DNColumn, Me.SNColumn, Me.PNColumn})
        Me.ActiveDirectoryDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ActiveDirectoryDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.ActiveDirectoryDataGridView.Name = "ActiveDirectoryDataGridView"
        Me.ActiveDirectoryDataGridView.ReadOnly = True
        Me.ActiveDirectoryDataGridView.RowHeadersVisible = False
        Me.ActiveDirectoryDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ActiveDirectoryDataGridView.Size = New System.Drawing.Size(286, 194)
        Me.ActiveDirectoryDataGridView.TabIndex = 0
        '
        'DNColumn
        '
        Me.DNColumn.FillWeight = 102.8765!
        Me.DNColumn.HeaderText = "Domain Name"
        Me.DNColumn.Name = "DNColumn"
        Me.DNColumn.ReadOnly = True
        Me.DNColumn.Width = 94
        '
        'SNColumn
        '
        Me.SNColumn.FillWeight = 102.8765!
        Me.SNColumn.HeaderText = "Server Name"
        Me.SNColumn.Name = "SNColumn"
        Me.SNColumn.ReadOnly = True
        Me.SNColumn.Width = 95
        '
        'PNColumn
        '
        Me.PNColumn.FillWeight = 102.8765!
        Me.PNColumn.HeaderText = "Profile Name"
        Me.PNColumn.Name = "PNColumn"
        Me.PNColumn.ReadOnly = True
        Me.PNColumn.Width = 94
        '
        'ADListingForActiveDirectoryManagement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(385, 292)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ADListingForActiveDirectoryManagement"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Active Directory Settings"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        CType(Me.ActiveDirectoryDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents ActiveDirectoryDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents DNColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SNColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PNColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
