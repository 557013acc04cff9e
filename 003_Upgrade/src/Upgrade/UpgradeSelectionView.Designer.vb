Namespace Upgrade
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpgradeSelectionView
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
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.UpgradeAllRadioButton = New System.Windows.Forms.RadioButton()
        Me.UpgradeSelectedRadioButton = New System.Windows.Forms.RadioButton()
        Me.ItemsGridView = New System.Windows.Forms.DataGridView()
        Me.SelectItemsColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SourceTaskColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationTaskColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SelectAllCheckBox = New System.Windows.Forms.CheckBox()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ItemsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UpgradeAllRadioButton
        '
        Me.UpgradeAllRadioButton.AutoSize = True
        Me.UpgradeAllRadioButton.Checked = True
        Me.UpgradeAllRadioButton.Location = New System.Drawing.Point(21, 13)
        Me.UpgradeAllRadioButton.Name = StringTable.ea()
        Me.UpgradeAllRadioButton.Size = New System.Drawing.Size(107, 17)
        Me.UpgradeAllRadioButton.TabIndex = 0
        Me.UpgradeAllRadioButton.TabStop = True
        Me.UpgradeAllRadioButton.Text = StringTable.eb()
        Me.UpgradeAllRadioButton.UseVisualStyleBackColor = True
        '
        'UpgradeSelectedRadioButton
        '
        Me.UpgradeSelectedRadioButton.AutoSize = True
        Me.UpgradeSelectedRadioButton.Location = New System.Drawing.Point(21, 36)
        Me.UpgradeSelectedRadioButton.Name = StringTable.ec()
        Me.UpgradeSelectedRadioButton.Size = New System.Drawing.Size(143, 17)
        Me.UpgradeSelectedRadioButton.TabIndex = 1
        Me.UpgradeSelectedRadioButton.TabStop = True
        Me.UpgradeSelectedRadioButton.Text = StringTable.ed()
        Me.UpgradeSelectedRadioButton.UseVisualStyleBackColor = True
        '
        'ItemsGridView
        '
        Me.ItemsGridView.AllowUserToAddRows = False
        Me.ItemsGridView.AllowUserToDeleteRows = False
        Me.ItemsGridView.AllowUserToResizeRows = False
        Me.ItemsGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.ItemsGridView.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.ItemsGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ItemsGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SelectItemsColumn, Me.SourceTaskColumn, Me.DestinationTaskColumn})
        Me.ItemsGridView.Location = New System.Drawing.Point(42, 59)
        Me.ItemsGridView.Name = StringTable.µ()
        Me.ItemsGridView.RowHeadersVisible = False
        Me.ItemsGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ItemsGridView.Size = New System.Drawing.Size(526, 185)
        Me.ItemsGridView.TabIndex = 2
        '
        'SelectItemsColumn
        '
        Me.SelectItemsColumn.FillWeight = 45.68528!
        Me.SelectItemsColumn.HeaderText = ""
        Me.SelectItemsColumn.Name = StringTable.ee()
        Me.SelectItemsColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SelectItemsColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.SelectItemsColumn.Width = 30
        '
        'SourceTaskColumn
        '
        Me.SourceTaskColumn.FillWeight = 12.73846!
        Me.SourceTaskColumn.HeaderText = StringTable.ef()
        Me.SourceTaskColumn.Name = StringTable.eg()
        Me.SourceTaskColumn.ReadOnly = True
        Me.SourceTaskColumn.Width = 230
        '
        'DestinationTaskColumn
        '
        Me.DestinationTaskColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DestinationTaskColumn.FillWeight = 241.5763!
        Me.DestinationTaskColumn.HeaderText = StringTable.eh()
        Me.DestinationTaskColumn.Name = StringTable.º()
        '
        'SelectAllCheckBox
        '
        Me.SelectAllCheckBox.AutoSize = True
        Me.SelectAllCheckBox.Checked = True
        Me.SelectAllCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SelectAllCheckBox.Location = New System.Drawing.Point(52, 64)
        Me.SelectAllCheckBox.Name = StringTable.ei()
        Me.SelectAllCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.SelectAllCheckBox.TabIndex = 3
        Me.SelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'UpgradeSelectionView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SelectAllCheckBox)
        Me.Controls.Add(Me.ItemsGridView)
        Me.Controls.Add(Me.UpgradeSelectedRadioButton)
        Me.Controls.Add(Me.UpgradeAllRadioButton)
        Me.Description = StringTable.ej()
        Me.Name = StringTable.ek()
        Me.Size = New System.Drawing.Size(582, 247)
        Me.Title = StringTable.el()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ItemsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents UpgradeAllRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents UpgradeSelectedRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ItemsGridView As System.Windows.Forms.DataGridView

    Friend WithEvents SelectItemsColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents SourceTaskColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationTaskColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SelectAllCheckBox As System.Windows.Forms.CheckBox
End Class
End Namespace
