Namespace ItemImport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskDetailsForm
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
        Me.TaskDetailsPanel = New System.Windows.Forms.Panel()
        Me.TaskDetailsBrowser = New System.Windows.Forms.WebBrowser()
        Me.TaskDetailsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TaskDetailsPanel
        '
        Me.TaskDetailsPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TaskDetailsPanel.Controls.Add(Me.TaskDetailsBrowser)
        Me.TaskDetailsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskDetailsPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TaskDetailsPanel.Location = New System.Drawing.Point(0, 0)
        Me.TaskDetailsPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.TaskDetailsPanel.Name = "TaskDetailsPanel"
        Me.TaskDetailsPanel.Padding = New System.Windows.Forms.Padding(2)
        Me.TaskDetailsPanel.Size = New System.Drawing.Size(758, 399)
        Me.TaskDetailsPanel.TabIndex = 0
        '
        'TaskDetailsBrowser
        '
        Me.TaskDetailsBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskDetailsBrowser.IsWebBrowserContextMenuEnabled = False
        Me.TaskDetailsBrowser.Location = New System.Drawing.Point(2, 2)
        Me.TaskDetailsBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.TaskDetailsBrowser.Name = "TaskDetailsBrowser"
        Me.TaskDetailsBrowser.Size = New System.Drawing.Size(754, 395)
        Me.TaskDetailsBrowser.TabIndex = 0
        Me.TaskDetailsBrowser.WebBrowserShortcutsEnabled = False
        '
        'TaskDetailsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(758, 399)
        Me.Controls.Add(Me.TaskDetailsPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(774, 437)
        Me.Name = "TaskDetailsForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = """"
        Me.TaskDetailsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TaskDetailsPanel As System.Windows.Forms.Panel
    Friend WithEvents TaskDetailsBrowser As System.Windows.Forms.WebBrowser
End Class
End Namespace
