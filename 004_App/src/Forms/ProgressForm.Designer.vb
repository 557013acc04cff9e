Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ProgressForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProgressForm))
        Me.ActivityBar = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'ActivityBar
        '
        Me.ActivityBar.Location = New System.Drawing.Point(108, 21)
        Me.ActivityBar.Name = "ActivityBar"
        Me.ActivityBar.Size = New System.Drawing.Size(146, 23)
        Me.ActivityBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ActivityBar.TabIndex = 1
        '
        'ProgressForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(363, 64)
        Me.ControlBox = False
        Me.Controls.Add(Me.ActivityBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "NotificationPopupForm"
        Me.Text = "Notification"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ActivityBar As System.Windows.Forms.ProgressBar

End Class
End Namespace
