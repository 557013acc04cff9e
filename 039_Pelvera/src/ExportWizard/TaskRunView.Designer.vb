Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskRunView
    Inherits WizardViews.WizardPageBase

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskRunView))
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.RunButton = New System.Windows.Forms.Button()
        Me.ViewLogButton = New System.Windows.Forms.Button()
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.ResultLabel = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderLabel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Size = New System.Drawing.Size(690, 68)
        Me.HeaderLabel.TabIndex = 1
        Me.HeaderLabel.Text = resources.GetString("H4qh5f.Text")
        '
        'RunButton
        '
        Me.RunButton.Location = New System.Drawing.Point(191, 105)
        Me.RunButton.Name = "RunButton"
        Me.RunButton.Size = New System.Drawing.Size(111, 23)
        Me.RunButton.TabIndex = 4
        Me.RunButton.Text = "View Activity Log"
        Me.RunButton.UseVisualStyleBackColor = True
        '
        'ViewLogButton
        '
        Me.ViewLogButton.Location = New System.Drawing.Point(576, 5)
        Me.ViewLogButton.Name = "ViewLogButton"
        Me.ViewLogButton.Size = New System.Drawing.Size(111, 23)
        Me.ViewLogButton.TabIndex = 5
        Me.ViewLogButton.Text = "View Task Log"
        Me.ViewLogButton.UseVisualStyleBackColor = True
        Me.ViewLogButton.Visible = False
        '
        'InfoLabel
        '
        Me.InfoLabel.AutoSize = True
        Me.InfoLabel.Location = New System.Drawing.Point(36, 110)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(137, 13)
        Me.InfoLabel.TabIndex = 6
        Me.InfoLabel.Text = "Please click button here ->"
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.ViewLogButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 295)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(690, 35)
        Me.ButtonPanel.TabIndex = 7
        '
        'ResultLabel
        '
        Me.ResultLabel.AutoSize = True
        Me.ResultLabel.Location = New System.Drawing.Point(36, 145)
        Me.ResultLabel.Name = "ResultLabel"
        Me.ResultLabel.Size = New System.Drawing.Size(133, 13)
        Me.ResultLabel.TabIndex = 6
        Me.ResultLabel.Text = "Activity Log is available at "
        Me.ResultLabel.Visible = False
        '
        'TaskRunView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ResultLabel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.InfoLabel)
        Me.Controls.Add(Me.RunButton)
        Me.Controls.Add(Me.HeaderLabel)
        Me.FormCurrentView = Global.ExportWizard.ViewResources.RunTaskView
        Me.Name = "TaskRunView"
        Me.Size = New System.Drawing.Size(690, 330)
        Me.ViewHelp = "86"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents RunButton As System.Windows.Forms.Button
    Friend WithEvents ViewLogButton As System.Windows.Forms.Button
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents ResultLabel As System.Windows.Forms.Label
End Class
End Namespace
