Namespace Upgrade
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class UpgradeReportView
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
            Me.ReportWorker = New System.ComponentModel.BackgroundWorker()
            Me.ReportGrid = New System.Windows.Forms.DataGridView()
            Me.TaskNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.TaskTypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DestinationNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.TemplateNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.StatusColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.RemarksColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.ReportGrid, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'ReportWorker
            '
            Me.ReportWorker.WorkerReportsProgress = True
            Me.ReportWorker.WorkerSupportsCancellation = True
            '
            'ReportGrid
            '
            Me.ReportGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
            Me.ReportGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
            Me.ReportGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TaskNameColumn, Me.TaskTypeColumn, Me.DestinationNameColumn, Me.TemplateNameColumn, Me.StatusColumn, Me.RemarksColumn})
            Me.ReportGrid.Dock = System.Windows.Forms.DockStyle.Fill
            Me.ReportGrid.Location = New System.Drawing.Point(0, 0)
            Me.ReportGrid.Name = "ReportViewer"
            Me.ReportGrid.ReadOnly = True
            Me.ReportGrid.RowHeadersVisible = False
            Me.ReportGrid.Size = New System.Drawing.Size(582, 247)
            Me.ReportGrid.TabIndex = 0
            '
            'TaskNameColumn
            '
            Me.TaskNameColumn.DataPropertyName = "TaskName"
            Me.TaskNameColumn.HeaderText = "Task Name"
            Me.TaskNameColumn.Name = "TaskName"
            Me.TaskNameColumn.ReadOnly = True
            '
            'TaskTypeColumn
            '
            Me.TaskTypeColumn.DataPropertyName = "TaskType"
            Me.TaskTypeColumn.HeaderText = "TaskType"
            Me.TaskTypeColumn.Name = "TaskType"
            Me.TaskTypeColumn.ReadOnly = True
            '
            'DestinationNameColumn
            '
            Me.DestinationNameColumn.DataPropertyName = "DestinationName"
            Me.DestinationNameColumn.HeaderText = "Destination Name"
            Me.DestinationNameColumn.Name = "DestinationName"
            Me.DestinationNameColumn.ReadOnly = True
            '
            'TemplateNameColumn
            '
            Me.TemplateNameColumn.DataPropertyName = "TemplateName"
            Me.TemplateNameColumn.HeaderText = "TemplateName"
            Me.TemplateNameColumn.Name = "TemplateName"
            Me.TemplateNameColumn.ReadOnly = True
            '
            'StatusColumn
            '
            Me.StatusColumn.DataPropertyName = "Status"
            Me.StatusColumn.HeaderText = "Status"
            Me.StatusColumn.Name = "Status"
            Me.StatusColumn.ReadOnly = True
            '
            'RemarksColumn
            '
            Me.RemarksColumn.DataPropertyName = "Remarks"
            Me.RemarksColumn.HeaderText = "Remarks"
            Me.RemarksColumn.Name = "Remarks"
            Me.RemarksColumn.ReadOnly = True
            '
            'UpgradeReportView
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.ReportGrid)
            Me.Description = "Status of the task you opted to upgrade."
            Me.Name = "ReportView"
            Me.Size = New System.Drawing.Size(582, 247)
            Me.Title = "Report"
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.ReportGrid, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents ReportWorker As System.ComponentModel.BackgroundWorker
        Friend WithEvents ReportGrid As System.Windows.Forms.DataGridView
        Friend WithEvents TaskNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents TaskTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DestinationNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents TemplateNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents StatusColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents RemarksColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    End Class
End Namespace
