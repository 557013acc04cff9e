Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.QuickUpdateViews
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UrlSelectionView
    Inherits Pelvera.Windows.Application.UI.FormView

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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.UserContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SignInAsDifferentUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateItemsDataGridView = New System.Windows.Forms.DataGridView()
        Me.Destination = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AddItemsToUpdateButton = New System.Windows.Forms.Button()
        Me.UpdateDetailsTab = New System.Windows.Forms.TabControl()
        Me.ItemsToUpdateTab = New System.Windows.Forms.TabPage()
        Me.ApplyMetadataButton = New System.Windows.Forms.Button()
        Me.ApplyUpdateConditionsButton = New System.Windows.Forms.Button()
        Me.ItemsToDeleteTab = New System.Windows.Forms.TabPage()
        Me.DeleteItemsDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ApplyDeleteConditionsButton = New System.Windows.Forms.Button()
        Me.AddItemsToDeleteButton = New System.Windows.Forms.Button()
        Me.BaloonTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UserContextMenu.SuspendLayout()
        CType(Me.UpdateItemsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UpdateDetailsTab.SuspendLayout()
        Me.ItemsToUpdateTab.SuspendLayout()
        Me.ItemsToDeleteTab.SuspendLayout()
        CType(Me.DeleteItemsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UserContextMenu
        '
        Me.UserContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SignInAsDifferentUserToolStripMenuItem, Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem})
        Me.UserContextMenu.Name = ad.wb()
        Me.UserContextMenu.Size = New System.Drawing.Size(248, 48)
        '
        'SignInAsDifferentUserToolStripMenuItem
        '
        Me.SignInAsDifferentUserToolStripMenuItem.Name = ad.wc()
        Me.SignInAsDifferentUserToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.SignInAsDifferentUserToolStripMenuItem.Text = ad.wd()
        '
        'SignInAsCurrentlyLoggedOnUserToolStripMenuItem
        '
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem.Name = ad.we()
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem.Text = ad.wf()
        '
        'UpdateItemsDataGridView
        '
        Me.UpdateItemsDataGridView.AllowUserToAddRows = False
        Me.UpdateItemsDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.WhiteSmoke
        Me.UpdateItemsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle7
        Me.UpdateItemsDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.UpdateItemsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.UpdateItemsDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.UpdateItemsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.UpdateItemsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Destination, Me.Column1})
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font(ad.fk(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UpdateItemsDataGridView.DefaultCellStyle = DataGridViewCellStyle8
        Me.UpdateItemsDataGridView.GridColor = System.Drawing.SystemColors.Control
        Me.UpdateItemsDataGridView.Location = New System.Drawing.Point(6, 6)
        Me.UpdateItemsDataGridView.MultiSelect = False
        Me.UpdateItemsDataGridView.Name = ad.wg()
        Me.UpdateItemsDataGridView.ReadOnly = True
        Me.UpdateItemsDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.UpdateItemsDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.UpdateItemsDataGridView.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.UpdateItemsDataGridView.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UpdateItemsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.UpdateItemsDataGridView.Size = New System.Drawing.Size(623, 243)
        Me.UpdateItemsDataGridView.StandardTab = True
        Me.UpdateItemsDataGridView.TabIndex = 17
        '
        'Destination
        '
        Me.Destination.DataPropertyName = ad.wh()
        Me.Destination.FillWeight = 152.2843!
        Me.Destination.HeaderText = ad.wi()
        Me.Destination.Name = ad.wj()
        Me.Destination.ReadOnly = True
        '
        'Column1
        '
        Me.Column1.DataPropertyName = ad.rw()
        Me.Column1.FillWeight = 47.71573!
        Me.Column1.HeaderText = ad.rw()
        Me.Column1.Name = ad.wk()
        Me.Column1.ReadOnly = True
        '
        'AddItemsToUpdateButton
        '
        Me.AddItemsToUpdateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddItemsToUpdateButton.Location = New System.Drawing.Point(533, 253)
        Me.AddItemsToUpdateButton.Name = ad.wl()
        Me.AddItemsToUpdateButton.Size = New System.Drawing.Size(96, 23)
        Me.AddItemsToUpdateButton.TabIndex = 1
        Me.AddItemsToUpdateButton.Text = ad.wm()
        Me.AddItemsToUpdateButton.UseVisualStyleBackColor = True
        '
        'UpdateDetailsTab
        '
        Me.UpdateDetailsTab.Controls.Add(Me.ItemsToUpdateTab)
        Me.UpdateDetailsTab.Controls.Add(Me.ItemsToDeleteTab)
        Me.UpdateDetailsTab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UpdateDetailsTab.Location = New System.Drawing.Point(0, 0)
        Me.UpdateDetailsTab.Multiline = True
        Me.UpdateDetailsTab.Name = ad.wn()
        Me.UpdateDetailsTab.SelectedIndex = 0
        Me.UpdateDetailsTab.Size = New System.Drawing.Size(643, 308)
        Me.UpdateDetailsTab.TabIndex = 2
        '
        'ItemsToUpdateTab
        '
        Me.ItemsToUpdateTab.BackColor = System.Drawing.SystemColors.Control
        Me.ItemsToUpdateTab.Controls.Add(Me.ApplyMetadataButton)
        Me.ItemsToUpdateTab.Controls.Add(Me.ApplyUpdateConditionsButton)
        Me.ItemsToUpdateTab.Controls.Add(Me.AddItemsToUpdateButton)
        Me.ItemsToUpdateTab.Controls.Add(Me.UpdateItemsDataGridView)
        Me.ItemsToUpdateTab.Location = New System.Drawing.Point(4, 22)
        Me.ItemsToUpdateTab.Name = ad.wo()
        Me.ItemsToUpdateTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ItemsToUpdateTab.Size = New System.Drawing.Size(635, 282)
        Me.ItemsToUpdateTab.TabIndex = 0
        Me.ItemsToUpdateTab.Text = ad.vd()
        '
        'ApplyMetadataButton
        '
        Me.ApplyMetadataButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ApplyMetadataButton.Location = New System.Drawing.Point(6, 253)
        Me.ApplyMetadataButton.Name = ad.wp()
        Me.ApplyMetadataButton.Size = New System.Drawing.Size(138, 23)
        Me.ApplyMetadataButton.TabIndex = 3
        Me.ApplyMetadataButton.Text = ad.wq()
        Me.ApplyMetadataButton.UseVisualStyleBackColor = True
        '
        'ApplyUpdateConditionsButton
        '
        Me.ApplyUpdateConditionsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ApplyUpdateConditionsButton.Location = New System.Drawing.Point(149, 253)
        Me.ApplyUpdateConditionsButton.Name = ad.wr()
        Me.ApplyUpdateConditionsButton.Size = New System.Drawing.Size(96, 23)
        Me.ApplyUpdateConditionsButton.TabIndex = 2
        Me.ApplyUpdateConditionsButton.Text = ad.ws()
        Me.ApplyUpdateConditionsButton.UseVisualStyleBackColor = True
        '
        'ItemsToDeleteTab
        '
        Me.ItemsToDeleteTab.BackColor = System.Drawing.SystemColors.Control
        Me.ItemsToDeleteTab.Controls.Add(Me.DeleteItemsDataGridView)
        Me.ItemsToDeleteTab.Controls.Add(Me.ApplyDeleteConditionsButton)
        Me.ItemsToDeleteTab.Controls.Add(Me.AddItemsToDeleteButton)
        Me.ItemsToDeleteTab.Location = New System.Drawing.Point(4, 22)
        Me.ItemsToDeleteTab.Name = ad.wt()
        Me.ItemsToDeleteTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ItemsToDeleteTab.Size = New System.Drawing.Size(635, 282)
        Me.ItemsToDeleteTab.TabIndex = 1
        Me.ItemsToDeleteTab.Text = ad.vf()
        '
        'DeleteItemsDataGridView
        '
        Me.DeleteItemsDataGridView.AllowUserToAddRows = False
        Me.DeleteItemsDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DeleteItemsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DeleteItemsDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteItemsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DeleteItemsDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.DeleteItemsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DeleteItemsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font(ad.fk(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DeleteItemsDataGridView.DefaultCellStyle = DataGridViewCellStyle3
        Me.DeleteItemsDataGridView.GridColor = System.Drawing.SystemColors.Control
        Me.DeleteItemsDataGridView.Location = New System.Drawing.Point(6, 6)
        Me.DeleteItemsDataGridView.MultiSelect = False
        Me.DeleteItemsDataGridView.Name = ad.wu()
        Me.DeleteItemsDataGridView.ReadOnly = True
        Me.DeleteItemsDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.DeleteItemsDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DeleteItemsDataGridView.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.DeleteItemsDataGridView.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DeleteItemsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DeleteItemsDataGridView.Size = New System.Drawing.Size(623, 244)
        Me.DeleteItemsDataGridView.StandardTab = True
        Me.DeleteItemsDataGridView.TabIndex = 23
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = ad.wh()
        Me.DataGridViewTextBoxColumn1.FillWeight = 152.2843!
        Me.DataGridViewTextBoxColumn1.HeaderText = ad.wi()
        Me.DataGridViewTextBoxColumn1.Name = ad.wv()
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = ad.rw()
        Me.DataGridViewTextBoxColumn2.FillWeight = 47.71573!
        Me.DataGridViewTextBoxColumn2.HeaderText = ad.rw()
        Me.DataGridViewTextBoxColumn2.Name = ad.ww()
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'ApplyDeleteConditionsButton
        '
        Me.ApplyDeleteConditionsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ApplyDeleteConditionsButton.Location = New System.Drawing.Point(6, 256)
        Me.ApplyDeleteConditionsButton.Name = ad.wx()
        Me.ApplyDeleteConditionsButton.Size = New System.Drawing.Size(96, 23)
        Me.ApplyDeleteConditionsButton.TabIndex = 21
        Me.ApplyDeleteConditionsButton.Text = ad.ws()
        Me.BaloonTip.SetToolTip(Me.ApplyDeleteConditionsButton, ad.wy())
        Me.ApplyDeleteConditionsButton.UseVisualStyleBackColor = True
        '
        'AddItemsToDeleteButton
        '
        Me.AddItemsToDeleteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddItemsToDeleteButton.Location = New System.Drawing.Point(533, 256)
        Me.AddItemsToDeleteButton.Name = ad.wz()
        Me.AddItemsToDeleteButton.Size = New System.Drawing.Size(96, 23)
        Me.AddItemsToDeleteButton.TabIndex = 3
        Me.AddItemsToDeleteButton.Text = ad.wm()
        Me.AddItemsToDeleteButton.UseVisualStyleBackColor = True
        '
        'BaloonTip
        '
        Me.BaloonTip.IsBalloon = True
        '
        'UrlSelectionView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.UpdateDetailsTab)
        Me.Description = ad.xa()
        Me.Name = ad.uw()
        Me.Size = New System.Drawing.Size(643, 308)
        Me.Title = ad.xb()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UserContextMenu.ResumeLayout(False)
        CType(Me.UpdateItemsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UpdateDetailsTab.ResumeLayout(False)
        Me.ItemsToUpdateTab.ResumeLayout(False)
        Me.ItemsToDeleteTab.ResumeLayout(False)
        CType(Me.DeleteItemsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UpdateItemsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents AddItemsToUpdateButton As System.Windows.Forms.Button
    Friend WithEvents UpdateDetailsTab As System.Windows.Forms.TabControl
    Friend WithEvents ItemsToUpdateTab As System.Windows.Forms.TabPage
    Friend WithEvents ApplyMetadataButton As System.Windows.Forms.Button
    Friend WithEvents ApplyUpdateConditionsButton As System.Windows.Forms.Button
    Friend WithEvents ItemsToDeleteTab As System.Windows.Forms.TabPage
    Friend WithEvents ApplyDeleteConditionsButton As System.Windows.Forms.Button
    Friend WithEvents AddItemsToDeleteButton As System.Windows.Forms.Button
    Friend WithEvents UserContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SignInAsCurrentlyLoggedOnUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SignInAsDifferentUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteItemsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents BaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents Destination As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
