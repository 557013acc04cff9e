Namespace SharePointConnection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ServerUrlForm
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
        Me.Sep1 = New System.Windows.Forms.GroupBox
        Me.Seperator1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.ServerUrlLabel = New System.Windows.Forms.Label
        Me.ServerUrlTextBox = New System.Windows.Forms.TextBox
        Me.AddButton = New System.Windows.Forms.Button
        Me.ServerUrlListBox = New System.Windows.Forms.ListBox
        Me.RemoveButton = New System.Windows.Forms.Button
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 40)
        Me.Sep1.Name = TaskWizard.UiText.cxj()
        Me.Sep1.Size = New System.Drawing.Size(383, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = TaskWizard.UiText.ctv()
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = TaskWizard.UiText.cxk()
        Me.Seperator1.Size = New System.Drawing.Size(383, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(301, 8)
        Me.cmdCancel.Name = TaskWizard.UiText.cxl()
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = TaskWizard.UiText.cxm()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(221, 8)
        Me.cmdOK.Name = TaskWizard.UiText.cxn()
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = TaskWizard.UiText.cxo()
        '
        'BannerLabel
        '
        Me.BannerLabel.Font = New System.Drawing.Font(TaskWizard.UiText.Ι(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = TaskWizard.UiText.ctd()
        Me.BannerLabel.Size = New System.Drawing.Size(365, 30)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = TaskWizard.UiText.dwr()
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = TaskWizard.UiText.cxq()
        Me.BannerPanel.Size = New System.Drawing.Size(383, 44)
        Me.BannerPanel.TabIndex = 0
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 207)
        Me.ActionPanel.Name = TaskWizard.UiText.cxr()
        Me.ActionPanel.Size = New System.Drawing.Size(383, 36)
        Me.ActionPanel.TabIndex = 6
        '
        'ServerUrlLabel
        '
        Me.ServerUrlLabel.AutoSize = True
        Me.ServerUrlLabel.Location = New System.Drawing.Point(12, 57)
        Me.ServerUrlLabel.Name = TaskWizard.UiText.dws()
        Me.ServerUrlLabel.Size = New System.Drawing.Size(59, 13)
        Me.ServerUrlLabel.TabIndex = 1
        Me.ServerUrlLabel.Text = TaskWizard.UiText.dwt()
        '
        'ServerUrlTextBox
        '
        Me.ServerUrlTextBox.Location = New System.Drawing.Point(91, 54)
        Me.ServerUrlTextBox.Name = TaskWizard.UiText.dwu()
        Me.ServerUrlTextBox.Size = New System.Drawing.Size(205, 21)
        Me.ServerUrlTextBox.TabIndex = 2
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(302, 52)
        Me.AddButton.Name = TaskWizard.UiText.cth()
        Me.AddButton.Size = New System.Drawing.Size(75, 23)
        Me.AddButton.TabIndex = 3
        Me.AddButton.Text = TaskWizard.UiText.djh()
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'ServerUrlListBox
        '
        Me.ServerUrlListBox.FormattingEnabled = True
        Me.ServerUrlListBox.Location = New System.Drawing.Point(91, 82)
        Me.ServerUrlListBox.Name = TaskWizard.UiText.dwv()
        Me.ServerUrlListBox.Size = New System.Drawing.Size(205, 121)
        Me.ServerUrlListBox.TabIndex = 4
        '
        'RemoveButton
        '
        Me.RemoveButton.Enabled = False
        Me.RemoveButton.Location = New System.Drawing.Point(301, 82)
        Me.RemoveButton.Name = TaskWizard.UiText.ctf()
        Me.RemoveButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveButton.TabIndex = 5
        Me.RemoveButton.Text = TaskWizard.UiText.ctg()
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'ServerUrlForm
        '
        Me.AcceptButton = Me.AddButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(383, 243)
        Me.Controls.Add(Me.RemoveButton)
        Me.Controls.Add(Me.ServerUrlListBox)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.ServerUrlTextBox)
        Me.Controls.Add(Me.ServerUrlLabel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font(TaskWizard.UiText.Ι(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = TaskWizard.UiText.dww()
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = TaskWizard.UiText.dwx()
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ServerUrlLabel As System.Windows.Forms.Label
    Friend WithEvents ServerUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents ServerUrlListBox As System.Windows.Forms.ListBox
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
End Class
End Namespace
