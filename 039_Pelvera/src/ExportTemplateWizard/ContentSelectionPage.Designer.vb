Namespace ExportTemplateWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContentSelectionPage
    Inherits WizardViews.WizardPageBase

    'UserControl overrides dispose to clean up the component list.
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
        Me.ConfigureButton = New System.Windows.Forms.Button()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.TitleColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PathColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.KindColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SizeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContentGrid = New System.Windows.Forms.DataGridView()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        CType(Me.ContentGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ConfigureButton
        '
        Me.ConfigureButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConfigureButton.Location = New System.Drawing.Point(492, 7)
        Me.ConfigureButton.Name = "AddTaskBtn"
        Me.ConfigureButton.Size = New System.Drawing.Size(90, 23)
        Me.ConfigureButton.TabIndex = 0
        Me.ConfigureButton.Text = "Add Task"
        Me.ConfigureButton.UseVisualStyleBackColor = True
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.ConfigureButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 217)
        Me.ButtonPanel.Name = "StatusPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(582, 30)
        Me.ButtonPanel.TabIndex = 4
        '
        'TitleColumn
        '
        Me.TitleColumn.DataPropertyName = "Task"
        Me.TitleColumn.HeaderText = "Task"
        Me.TitleColumn.Name = "TaskColumn"
        Me.TitleColumn.ReadOnly = True
        '
        'PathColumn
        '
        Me.PathColumn.DataPropertyName = "Operation"
        Me.PathColumn.HeaderText = "Operation"
        Me.PathColumn.Name = "OperationColumn"
        Me.PathColumn.ReadOnly = True
        '
        'KindColumn
        '
        Me.KindColumn.DataPropertyName = "Source"
        Me.KindColumn.HeaderText = "Source"
        Me.KindColumn.Name = "SourceColumn"
        Me.KindColumn.ReadOnly = True
        '
        'SizeColumn
        '
        Me.SizeColumn.DataPropertyName = "Destination"
        Me.SizeColumn.HeaderText = "Destination"
        Me.SizeColumn.Name = "DestinationColumn"
        Me.SizeColumn.ReadOnly = True
        '
        'ContentGrid
        '
        Me.ContentGrid.AllowUserToAddRows = False
        Me.ContentGrid.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ContentGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.ContentGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.ContentGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ContentGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.ContentGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ContentGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SizeColumn, Me.KindColumn, Me.PathColumn, Me.TitleColumn})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.MenuBar
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ContentGrid.DefaultCellStyle = DataGridViewCellStyle3
        Me.ContentGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentGrid.GridColor = System.Drawing.SystemColors.Control
        Me.ContentGrid.Location = New System.Drawing.Point(0, 0)
        Me.ContentGrid.MultiSelect = False
        Me.ContentGrid.Name = "MappingResultsView"
        Me.ContentGrid.ReadOnly = True
        Me.ContentGrid.RowHeadersVisible = False
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.ContentGrid.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.ContentGrid.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.ContentGrid.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ContentGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ContentGrid.Size = New System.Drawing.Size(582, 217)
        Me.ContentGrid.StandardTab = True
        Me.ContentGrid.TabIndex = 3
        '
        'ContentSelectionPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ContentGrid)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Description = ""
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "MappingResultsDefinitionForm"
        Me.Size = New System.Drawing.Size(582, 247)
        Me.Title = ""
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(False)
        CType(Me.ContentGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ConfigureButton As System.Windows.Forms.Button
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents TitleColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PathColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents KindColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SizeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ContentGrid As System.Windows.Forms.DataGridView
End Class
End Namespace
