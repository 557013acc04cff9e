Namespace Pelvera.Windows.Application.UI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProcessStatusDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If Not (Me.Font Is Nothing) Then
                Dim currentFont As System.Drawing.Font = Me.Font
                Me.Font = Nothing
                If currentFont IsNot Me.Font Then currentFont.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents StatusProgress As System.Windows.Forms.ProgressBar
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents CancelPanel As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.StatusProgress = New System.Windows.Forms.ProgressBar()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.CancelPanel = New System.Windows.Forms.Panel()
        Me.BottomPanel.SuspendLayout()
        Me.CancelPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblStatus
        '
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblStatus.Location = New System.Drawing.Point(2, 2)
        Me.lblStatus.Name = Global.My.m.ї
        Me.lblStatus.Size = New System.Drawing.Size(340, 51)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.Text = Global.My.m.ј
        '
        'StatusProgress
        '
        Me.StatusProgress.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StatusProgress.Location = New System.Drawing.Point(0, 4)
        Me.StatusProgress.Name = Global.My.m.љ
        Me.StatusProgress.Size = New System.Drawing.Size(288, 15)
        Me.StatusProgress.TabIndex = 1
        '
        'cmdCancel
        '
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Enabled = False
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(3, 0)
        Me.cmdCancel.Name = Global.My.m.њ
        Me.cmdCancel.Size = New System.Drawing.Size(49, 19)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = Global.My.m.ћ
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.StatusProgress)
        Me.BottomPanel.Controls.Add(Me.CancelPanel)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(2, 53)
        Me.BottomPanel.Name = Global.My.m.ќ
        Me.BottomPanel.Size = New System.Drawing.Size(340, 19)
        Me.BottomPanel.TabIndex = 0
        '
        'CancelPanel
        '
        Me.CancelPanel.Controls.Add(Me.cmdCancel)
        Me.CancelPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelPanel.Location = New System.Drawing.Point(288, 0)
        Me.CancelPanel.Name = Global.My.m.ў
        Me.CancelPanel.Size = New System.Drawing.Size(52, 19)
        Me.CancelPanel.TabIndex = 0
        Me.CancelPanel.Visible = False
        '
        'ProcessStatusDialog
        '
        Me.AcceptButton = Me.cmdCancel
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(344, 74)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.BottomPanel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font(Global.My.m.М, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = Global.My.m.є
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.BottomPanel.ResumeLayout(False)
        Me.CancelPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
