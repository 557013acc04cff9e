Namespace SharePointConnection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DestinationNameDialog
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
        Me.txtDestinationName = New System.Windows.Forms.TextBox
        Me.Seperator1 = New System.Windows.Forms.GroupBox
        Me.Sep1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtDestinationName
        '
        Me.txtDestinationName.Location = New System.Drawing.Point(16, 73)
        Me.txtDestinationName.Name = "txtDestinationName"
        Me.txtDestinationName.Size = New System.Drawing.Size(296, 21)
        Me.txtDestinationName.TabIndex = 14
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = "Seperator1"
        Me.Seperator1.Size = New System.Drawing.Size(324, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 40)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(324, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = "GroupBox1"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(242, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(324, 44)
        Me.BannerPanel.TabIndex = 10
        '
        'BannerLabel
        '
        Me.BannerLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(308, 30)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Destination Name"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(162, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 116)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(324, 36)
        Me.ActionPanel.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 57)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Enter destination name"
        '
        'DataExtractorDestination
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(324, 152)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtDestinationName)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DataExtractorDestination"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Data Extractor"
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents txtDestinationName As System.Windows.Forms.TextBox
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
End Namespace
