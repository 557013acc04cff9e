Imports TaskWizard
Namespace SharePointConnection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CredentialsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CredentialsForm))
        Me.Sep1 = New System.Windows.Forms.GroupBox
        Me.Seperator1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.DetailPanel = New System.Windows.Forms.Panel
        Me.StoredProfilePanel = New System.Windows.Forms.Panel
        Me.ProfileBrowseButton = New System.Windows.Forms.Button
        Me.ProfileList = New System.Windows.Forms.ComboBox
        Me.ExampleLabel = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.optUseUserContext = New System.Windows.Forms.RadioButton
        Me.optCurrentUserContext = New System.Windows.Forms.RadioButton
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.StoredProfilePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 28)
        Me.Sep1.Name = UiText.cxj()
        Me.Sep1.Size = New System.Drawing.Size(424, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = UiText.ctv()
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = UiText.cxk()
        Me.Seperator1.Size = New System.Drawing.Size(424, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(342, 8)
        Me.cmdCancel.Name = UiText.cxl()
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = UiText.cxm()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(262, 8)
        Me.cmdOK.Name = UiText.cxn()
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = UiText.cxo()
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(6, 8)
        Me.BannerLabel.Name = UiText.ctd()
        Me.BannerLabel.Size = New System.Drawing.Size(348, 15)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = UiText.cxp()
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = UiText.cxq()
        Me.BannerPanel.Size = New System.Drawing.Size(424, 32)
        Me.BannerPanel.TabIndex = 1
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 225)
        Me.ActionPanel.Name = UiText.cxr()
        Me.ActionPanel.Size = New System.Drawing.Size(424, 36)
        Me.ActionPanel.TabIndex = 0
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.StoredProfilePanel)
        Me.DetailPanel.Controls.Add(Me.ExampleLabel)
        Me.DetailPanel.Controls.Add(Me.Label4)
        Me.DetailPanel.Controls.Add(Me.Label1)
        Me.DetailPanel.Controls.Add(Me.txtPassword)
        Me.DetailPanel.Controls.Add(Me.Label3)
        Me.DetailPanel.Controls.Add(Me.Label2)
        Me.DetailPanel.Controls.Add(Me.optUseUserContext)
        Me.DetailPanel.Controls.Add(Me.optCurrentUserContext)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(0, 32)
        Me.DetailPanel.Name = UiText.cxs()
        Me.DetailPanel.Size = New System.Drawing.Size(424, 193)
        Me.DetailPanel.TabIndex = 2
        '
        'StoredProfilePanel
        '
        Me.StoredProfilePanel.Controls.Add(Me.ProfileBrowseButton)
        Me.StoredProfilePanel.Controls.Add(Me.ProfileList)
        Me.StoredProfilePanel.Enabled = False
        Me.StoredProfilePanel.Location = New System.Drawing.Point(120, 99)
        Me.StoredProfilePanel.Name = UiText.cxt()
        Me.StoredProfilePanel.Size = New System.Drawing.Size(300, 27)
        Me.StoredProfilePanel.TabIndex = 2
        '
        'ProfileBrowseButton
        '
        Me.ProfileBrowseButton.ImageKey = UiText.cxu()
        Me.ProfileBrowseButton.Location = New System.Drawing.Point(268, 2)
        Me.ProfileBrowseButton.Name = UiText.cxv()
        Me.ProfileBrowseButton.Size = New System.Drawing.Size(28, 23)
        Me.ProfileBrowseButton.TabIndex = 1
        Me.ProfileBrowseButton.Text = UiText.cxw()
        Me.ProfileBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ProfileBrowseButton.UseVisualStyleBackColor = True
        '
        'ProfileList
        '
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(2, 3)
        Me.ProfileList.Name = UiText.ctj()
        Me.ProfileList.Size = New System.Drawing.Size(262, 21)
        Me.ProfileList.TabIndex = 0
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Location = New System.Drawing.Point(117, 130)
        Me.ExampleLabel.Name = UiText.cxx()
        Me.ExampleLabel.Size = New System.Drawing.Size(259, 13)
        Me.ExampleLabel.TabIndex = 41
        Me.ExampleLabel.Text = UiText.cxy()
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(26, 72)
        Me.Label4.Name = UiText.й()
        Me.Label4.Size = New System.Drawing.Size(386, 22)
        Me.Label4.TabIndex = 40
        Me.Label4.Text = UiText.cxz()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 30)
        Me.Label1.Name = UiText.csd()
        Me.Label1.Size = New System.Drawing.Size(289, 13)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = UiText.cya()
        '
        'txtPassword
        '
        Me.txtPassword.Enabled = False
        Me.txtPassword.Location = New System.Drawing.Point(120, 156)
        Me.txtPassword.Name = UiText.cyb()
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(264, 21)
        Me.txtPassword.TabIndex = 3
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'Label3
        '
        Me.Label3.Enabled = False
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(54, 156)
        Me.Label3.Name = UiText.cos()
        Me.Label3.Size = New System.Drawing.Size(60, 20)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = UiText.cyc()
        '
        'Label2
        '
        Me.Label2.Enabled = False
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(54, 106)
        Me.Label2.Name = UiText.cop()
        Me.Label2.Size = New System.Drawing.Size(60, 20)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = UiText.cyd()
        '
        'optUseUserContext
        '
        Me.optUseUserContext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optUseUserContext.Font = New System.Drawing.Font(UiText.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optUseUserContext.Location = New System.Drawing.Point(12, 54)
        Me.optUseUserContext.Name = UiText.cye()
        Me.optUseUserContext.Size = New System.Drawing.Size(387, 16)
        Me.optUseUserContext.TabIndex = 1
        Me.optUseUserContext.Text = UiText.cyf()
        '
        'optCurrentUserContext
        '
        Me.optCurrentUserContext.Checked = True
        Me.optCurrentUserContext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optCurrentUserContext.Font = New System.Drawing.Font(UiText.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCurrentUserContext.Location = New System.Drawing.Point(12, 9)
        Me.optCurrentUserContext.Name = UiText.cyg()
        Me.optCurrentUserContext.Size = New System.Drawing.Size(387, 20)
        Me.optCurrentUserContext.TabIndex = 0
        Me.optCurrentUserContext.TabStop = True
        Me.optCurrentUserContext.Text = UiText.cyh()
        '
        'CredentialsForm
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(424, 261)
        Me.Controls.Add(Me.DetailPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font(UiText.Ι(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject(UiText.cyi()), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = UiText.cyj()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = UiText.cxh()
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.DetailPanel.ResumeLayout(False)
        Me.DetailPanel.PerformLayout()
        Me.StoredProfilePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents optCurrentUserContext As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents StoredProfilePanel As System.Windows.Forms.Panel
    Friend WithEvents ProfileBrowseButton As System.Windows.Forms.Button
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents optUseUserContext As System.Windows.Forms.RadioButton

End Class
End Namespace
