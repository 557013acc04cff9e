Namespace Upgrade
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class UpgradeProgressView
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
            Me.UpgradeProcessLabel = New System.Windows.Forms.Label()
            Me.UpgradeWorker = New System.ComponentModel.BackgroundWorker()
            Me.UpgradeProgressBar = New System.Windows.Forms.ProgressBar()
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'UpgradeProcessLabel
            '
            Me.UpgradeProcessLabel.Location = New System.Drawing.Point(3, 9)
            Me.UpgradeProcessLabel.Name = "UpgradeProcessLabel"
            Me.UpgradeProcessLabel.Size = New System.Drawing.Size(576, 29)
            Me.UpgradeProcessLabel.TabIndex = 0
            Me.UpgradeProcessLabel.Text = "Upgrading task(s) to latest version..."
            '
            'UpgradeWorker
            '
            Me.UpgradeWorker.WorkerReportsProgress = True
            Me.UpgradeWorker.WorkerSupportsCancellation = True
            '
            'UpgradeProgressBar
            '
            Me.UpgradeProgressBar.Location = New System.Drawing.Point(18, 41)
            Me.UpgradeProgressBar.Name = "ProgressBar"
            Me.UpgradeProgressBar.Size = New System.Drawing.Size(538, 23)
            Me.UpgradeProgressBar.TabIndex = 1
            Me.UpgradeProgressBar.Visible = False
            '
            'UpgradeProgressView
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.UpgradeProgressBar)
            Me.Controls.Add(Me.UpgradeProcessLabel)
            Me.Description = "Upgrading tasks to latest version"
            Me.Name = "BackgroundWorking"
            Me.Size = New System.Drawing.Size(582, 247)
            Me.Title = "Upgrading Task"
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents UpgradeProcessLabel As System.Windows.Forms.Label
        Friend WithEvents UpgradeWorker As System.ComponentModel.BackgroundWorker
        Friend WithEvents UpgradeProgressBar As System.Windows.Forms.ProgressBar
    End Class
End Namespace
