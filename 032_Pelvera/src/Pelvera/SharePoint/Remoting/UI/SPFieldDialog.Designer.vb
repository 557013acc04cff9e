Namespace Pelvera.SharePoint.Remoting.UI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SPFieldDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.ContentView = New System.Windows.Forms.DataGridView()
        Me.IncludeFieldColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.FieldNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FieldPositionColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        CType(Me.ContentView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(192, 279)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(273, 279)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.Location = New System.Drawing.Point(12, 9)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(333, 22)
        Me.lblDescription.TabIndex = 4
        Me.lblDescription.Text = "Select the required fields and their positions to display."
        '
        'ContentView
        '
        Me.ContentView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ContentView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ContentView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.IncludeFieldColumn, Me.FieldNameColumn, Me.FieldPositionColumn})
        Me.ContentView.Location = New System.Drawing.Point(12, 33)
        Me.ContentView.MultiSelect = False
        Me.ContentView.Name = "ContentView"
        Me.ContentView.RowHeadersVisible = False
        Me.ContentView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ContentView.Size = New System.Drawing.Size(336, 240)
        Me.ContentView.TabIndex = 5
        '
        'IncludeFieldColumn
        '
        Me.IncludeFieldColumn.FillWeight = 45.45454!
        Me.IncludeFieldColumn.HeaderText = "Include"
        Me.IncludeFieldColumn.Name = "IncludeFieldColumn"
        Me.IncludeFieldColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.IncludeFieldColumn.Width = 50
        '
        'FieldNameColumn
        '
        Me.FieldNameColumn.FillWeight = 217.3647!
        Me.FieldNameColumn.HeaderText = "Field Name"
        Me.FieldNameColumn.Name = "FieldNameColumn"
        Me.FieldNameColumn.ReadOnly = True
        Me.FieldNameColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FieldNameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FieldNameColumn.Width = 220
        '
        'FieldPositionColumn
        '
        Me.FieldPositionColumn.FillWeight = 37.1808!
        Me.FieldPositionColumn.HeaderText = "Position"
        Me.FieldPositionColumn.Name = "FieldPositionColumn"
        Me.FieldPositionColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FieldPositionColumn.Width = 50
        '
        'SPFieldDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(360, 314)
        Me.Controls.Add(Me.ContentView)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SPFieldDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Fields"
        CType(Me.ContentView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents ContentView As System.Windows.Forms.DataGridView
    Friend WithEvents IncludeFieldColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents FieldNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldPositionColumn As System.Windows.Forms.DataGridViewComboBoxColumn
End Class
End Namespace
