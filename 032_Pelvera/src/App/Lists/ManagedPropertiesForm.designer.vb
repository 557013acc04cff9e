Namespace App.Lists
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ManagedPropertiesForm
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
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.FieldNameLabel = New System.Windows.Forms.Label()
        Me.ColumnType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FieldTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.MappingGrid = New System.Windows.Forms.DataGridView()
        Me.ColumnName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FieldTypeLabel = New System.Windows.Forms.Label()
        Me.FieldNameTextBox = New System.Windows.Forms.TextBox()
        CType(Me.MappingGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RemoveButton
        '
        Me.RemoveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveButton.Location = New System.Drawing.Point(278, 61)
        Me.RemoveButton.Name = Global.SharePointDefinition.ResourceStrings.gel()
        Me.RemoveButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveButton.TabIndex = 11
        Me.RemoveButton.Text = Global.SharePointDefinition.ResourceStrings.gex()
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddButton.Enabled = False
        Me.AddButton.Location = New System.Drawing.Point(197, 61)
        Me.AddButton.Name = Global.SharePointDefinition.ResourceStrings.fvy()
        Me.AddButton.Size = New System.Drawing.Size(75, 23)
        Me.AddButton.TabIndex = 10
        Me.AddButton.Text = Global.SharePointDefinition.ResourceStrings.fvz()
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(278, 209)
        Me.CloseButton.Name = Global.SharePointDefinition.ResourceStrings.fug()
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 14
        Me.CloseButton.Text = Global.SharePointDefinition.ResourceStrings.fhf()
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(197, 209)
        Me.OKButton.Name = Global.SharePointDefinition.ResourceStrings.fhv()
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 12
        Me.OKButton.Text = Global.SharePointDefinition.ResourceStrings.jwj()
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'FieldNameLabel
        '
        Me.FieldNameLabel.AutoSize = True
        Me.FieldNameLabel.Location = New System.Drawing.Point(7, 11)
        Me.FieldNameLabel.Name = Global.SharePointDefinition.ResourceStrings.fid()
        Me.FieldNameLabel.Size = New System.Drawing.Size(38, 13)
        Me.FieldNameLabel.TabIndex = 7
        Me.FieldNameLabel.Text = Global.SharePointDefinition.ResourceStrings.gey()
        '
        'ColumnType
        '
        Me.ColumnType.HeaderText = Global.SharePointDefinition.ResourceStrings.fbw()
        Me.ColumnType.Name = Global.SharePointDefinition.ResourceStrings.fbu()
        Me.ColumnType.ReadOnly = True
        Me.ColumnType.Width = 170
        '
        'FieldTypeComboBox
        '
        Me.FieldTypeComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FieldTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldTypeComboBox.FormattingEnabled = True
        Me.FieldTypeComboBox.Items.AddRange(New Object() {Global.SharePointDefinition.ResourceStrings.jwi(), Global.SharePointDefinition.ResourceStrings.eta(), Global.SharePointDefinition.ResourceStrings.ezd(), Global.SharePointDefinition.ResourceStrings.ewx()})
        Me.FieldTypeComboBox.Location = New System.Drawing.Point(76, 34)
        Me.FieldTypeComboBox.Name = Global.SharePointDefinition.ResourceStrings.gez()
        Me.FieldTypeComboBox.Size = New System.Drawing.Size(277, 21)
        Me.FieldTypeComboBox.Sorted = True
        Me.FieldTypeComboBox.TabIndex = 8
        '
        'MappingGrid
        '
        Me.MappingGrid.AllowUserToAddRows = False
        Me.MappingGrid.AllowUserToDeleteRows = False
        Me.MappingGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MappingGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MappingGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnName, Me.ColumnType})
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle11.Font = New System.Drawing.Font(Global.SharePointDefinition.ResourceStrings.fhj(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.MenuBar
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.MappingGrid.DefaultCellStyle = DataGridViewCellStyle11
        Me.MappingGrid.Location = New System.Drawing.Point(10, 91)
        Me.MappingGrid.MultiSelect = False
        Me.MappingGrid.Name = Global.SharePointDefinition.ResourceStrings.gfa()
        Me.MappingGrid.ReadOnly = True
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font(Global.SharePointDefinition.ResourceStrings.fhj(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.MenuBar
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MappingGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.MappingGrid.RowHeadersVisible = False
        Me.MappingGrid.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.MappingGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.MappingGrid.Size = New System.Drawing.Size(343, 109)
        Me.MappingGrid.TabIndex = 13
        '
        'ColumnName
        '
        Me.ColumnName.HeaderText = Global.SharePointDefinition.ResourceStrings.fbx()
        Me.ColumnName.Name = Global.SharePointDefinition.ResourceStrings.fbv()
        Me.ColumnName.ReadOnly = True
        Me.ColumnName.Width = 170
        '
        'FieldTypeLabel
        '
        Me.FieldTypeLabel.AutoSize = True
        Me.FieldTypeLabel.Location = New System.Drawing.Point(7, 37)
        Me.FieldTypeLabel.Name = Global.SharePointDefinition.ResourceStrings.fsk()
        Me.FieldTypeLabel.Size = New System.Drawing.Size(35, 13)
        Me.FieldTypeLabel.TabIndex = 9
        Me.FieldTypeLabel.Text = Global.SharePointDefinition.ResourceStrings.gfb()
        '
        'FieldNameTextBox
        '
        Me.FieldNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FieldNameTextBox.Location = New System.Drawing.Point(76, 8)
        Me.FieldNameTextBox.Name = Global.SharePointDefinition.ResourceStrings.gfc()
        Me.FieldNameTextBox.Size = New System.Drawing.Size(277, 21)
        Me.FieldNameTextBox.TabIndex = 6
        '
        'ManagedPropertiesForm
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(360, 240)
        Me.Controls.Add(Me.RemoveButton)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.FieldNameLabel)
        Me.Controls.Add(Me.FieldTypeComboBox)
        Me.Controls.Add(Me.MappingGrid)
        Me.Controls.Add(Me.FieldTypeLabel)
        Me.Controls.Add(Me.FieldNameTextBox)
        Me.Font = New System.Drawing.Font(Global.SharePointDefinition.ResourceStrings.fhj(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.SharePointDefinition.ResourceStrings.gfd()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Global.SharePointDefinition.ResourceStrings.geq()
        CType(Me.MappingGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents FieldNameLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MappingGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldTypeLabel As System.Windows.Forms.Label
    Friend WithEvents FieldNameTextBox As System.Windows.Forms.TextBox
End Class
End Namespace
