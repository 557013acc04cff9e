Imports AllListUpdatingWizard
Namespace BdcRecordLookup
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FieldNameEditorDialog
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FieldNameTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gridView = New System.Windows.Forms.DataGridView()
        Me.ColumnName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.FieldTypeComboBox = New System.Windows.Forms.ComboBox()
        CType(Me.gridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 12)
        Me.Label1.Name = ResourceStrings.М()
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = ResourceStrings.dqe()
        '
        'FieldNameTextBox
        '
        Me.FieldNameTextBox.Location = New System.Drawing.Point(75, 9)
        Me.FieldNameTextBox.Name = ResourceStrings.dqf()
        Me.FieldNameTextBox.Size = New System.Drawing.Size(277, 21)
        Me.FieldNameTextBox.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 38)
        Me.Label2.Name = ResourceStrings.Ш()
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = ResourceStrings.dqg()
        '
        'gridView
        '
        Me.gridView.AllowUserToAddRows = False
        Me.gridView.AllowUserToDeleteRows = False
        Me.gridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnName, Me.ColumnType})
        Me.gridView.Location = New System.Drawing.Point(9, 92)
        Me.gridView.Name = ResourceStrings.dqh()
        Me.gridView.RowHeadersVisible = False
        Me.gridView.Size = New System.Drawing.Size(343, 109)
        Me.gridView.TabIndex = 4
        '
        'ColumnName
        '
        Me.ColumnName.HeaderText = ResourceStrings.cyv()
        Me.ColumnName.Name = ResourceStrings.dqi()
        Me.ColumnName.Width = 170
        '
        'ColumnType
        '
        Me.ColumnType.HeaderText = ResourceStrings.cyw()
        Me.ColumnType.Name = ResourceStrings.dqj()
        Me.ColumnType.Width = 170
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(196, 210)
        Me.OKButton.Name = ResourceStrings.cvm()
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 4
        Me.OKButton.Text = ResourceStrings.ctu()
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(277, 210)
        Me.CancelButton.Name = ResourceStrings.cvn()
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 5
        Me.CancelButton.Text = ResourceStrings.cai()
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'RemoveButton
        '
        Me.RemoveButton.Location = New System.Drawing.Point(277, 62)
        Me.RemoveButton.Name = ResourceStrings.dfy()
        Me.RemoveButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveButton.TabIndex = 3
        Me.RemoveButton.Text = ResourceStrings.dfz()
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.Enabled = False
        Me.AddButton.Location = New System.Drawing.Point(196, 62)
        Me.AddButton.Name = ResourceStrings.dfw()
        Me.AddButton.Size = New System.Drawing.Size(75, 23)
        Me.AddButton.TabIndex = 2
        Me.AddButton.Text = ResourceStrings.cxj()
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'FieldTypeComboBox
        '
        Me.FieldTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldTypeComboBox.FormattingEnabled = True
        Me.FieldTypeComboBox.Items.AddRange(New Object() {ResourceStrings.diz(), ResourceStrings.dik(), ResourceStrings.bih(), ResourceStrings.bgr(), ResourceStrings.dij(), ResourceStrings.bhb(), ResourceStrings.bha(), ResourceStrings.bgy(), ResourceStrings.μ(), ResourceStrings.dhy(), ResourceStrings.dil()})
        Me.FieldTypeComboBox.Location = New System.Drawing.Point(75, 35)
        Me.FieldTypeComboBox.Name = ResourceStrings.dqk()
        Me.FieldTypeComboBox.Size = New System.Drawing.Size(277, 21)
        Me.FieldTypeComboBox.Sorted = True
        Me.FieldTypeComboBox.TabIndex = 1
        '
        'FieldEditor
        '
        Me.AcceptButton = Me.AddButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        MyBase.CancelButton = Me.CancelButton
        Me.ClientSize = New System.Drawing.Size(360, 240)
        Me.Controls.Add(Me.FieldTypeComboBox)
        Me.Controls.Add(Me.RemoveButton)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.gridView)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.FieldNameTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font(ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ResourceStrings.dqb()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ResourceStrings.dql()
        CType(Me.gridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FieldNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gridView As System.Windows.Forms.DataGridView
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents FieldName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldTypeComboBox As System.Windows.Forms.ComboBox
End Class
End Namespace
