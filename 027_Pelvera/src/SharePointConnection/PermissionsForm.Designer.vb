Namespace SharePointConnection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PermissionsForm
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PermissionsForm))
        Me.Sep1 = New System.Windows.Forms.GroupBox
        Me.Seperator1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.DetailPanel = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.optDonotAdd = New System.Windows.Forms.RadioButton
        Me.optAdd = New System.Windows.Forms.RadioButton
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.CredentialPanel = New System.Windows.Forms.Panel
        Me.btnLoad = New System.Windows.Forms.Button
        Me.ProfileList = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlOption = New System.Windows.Forms.Panel
        Me.optList = New System.Windows.Forms.RadioButton
        Me.optFolder = New System.Windows.Forms.RadioButton
        Me.optAssignNTFS = New System.Windows.Forms.RadioButton
        Me.optAssignShare = New System.Windows.Forms.RadioButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.CredentialPanel.SuspendLayout()
        Me.pnlOption.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 28)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(402, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = "&1"
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = "Seperator1"
        Me.Seperator1.Size = New System.Drawing.Size(402, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(320, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(240, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "&OK"
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(6, 8)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(348, 15)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Specify setting option for create document library site and proper security permi" & _
            "ssionsions."
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(402, 32)
        Me.BannerPanel.TabIndex = 1
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 245)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(402, 36)
        Me.ActionPanel.TabIndex = 0
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.Panel2)
        Me.DetailPanel.Controls.Add(Me.Panel1)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(0, 32)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(402, 213)
        Me.DetailPanel.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Controls.Add(Me.optDonotAdd)
        Me.Panel2.Controls.Add(Me.optAdd)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 18)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(402, 195)
        Me.Panel2.TabIndex = 61
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 126)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(402, 18)
        Me.Panel4.TabIndex = 64
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(4, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(281, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "For object that already exists then:"
        '
        'optDonotAdd
        '
        Me.optDonotAdd.Checked = True
        Me.optDonotAdd.Location = New System.Drawing.Point(15, 151)
        Me.optDonotAdd.Name = "optDonotAdd"
        Me.optDonotAdd.Size = New System.Drawing.Size(254, 17)
        Me.optDonotAdd.TabIndex = 62
        Me.optDonotAdd.TabStop = True
        Me.optDonotAdd.Text = "Do not add permissions to the existing object"
        Me.optDonotAdd.UseVisualStyleBackColor = True
        '
        'optAdd
        '
        Me.optAdd.Location = New System.Drawing.Point(15, 174)
        Me.optAdd.Name = "optAdd"
        Me.optAdd.Size = New System.Drawing.Size(233, 17)
        Me.optAdd.TabIndex = 63
        Me.optAdd.Text = "Add permission to the existing object"
        Me.optAdd.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.CredentialPanel)
        Me.Panel3.Controls.Add(Me.pnlOption)
        Me.Panel3.Controls.Add(Me.optAssignNTFS)
        Me.Panel3.Controls.Add(Me.optAssignShare)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(402, 126)
        Me.Panel3.TabIndex = 61
        '
        'CredentialPanel
        '
        Me.CredentialPanel.Controls.Add(Me.btnLoad)
        Me.CredentialPanel.Controls.Add(Me.ProfileList)
        Me.CredentialPanel.Controls.Add(Me.Label1)
        Me.CredentialPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CredentialPanel.Location = New System.Drawing.Point(0, 99)
        Me.CredentialPanel.Name = "CredentialPanel"
        Me.CredentialPanel.Size = New System.Drawing.Size(402, 27)
        Me.CredentialPanel.TabIndex = 64
        '
        'btnLoad
        '
        Me.btnLoad.Location = New System.Drawing.Point(343, 2)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(35, 23)
        Me.btnLoad.TabIndex = 56
        Me.btnLoad.Text = "..."
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'ProfileList
        '
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(127, 4)
        Me.ProfileList.Name = "ProfileList"
        Me.ProfileList.Size = New System.Drawing.Size(210, 21)
        Me.ProfileList.TabIndex = 55
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(14, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 15)
        Me.Label1.TabIndex = 54
        Me.Label1.Text = "User credential to use:"
        '
        'pnlOption
        '
        Me.pnlOption.Controls.Add(Me.optList)
        Me.pnlOption.Controls.Add(Me.optFolder)
        Me.pnlOption.Location = New System.Drawing.Point(33, 43)
        Me.pnlOption.Name = "pnlOption"
        Me.pnlOption.Size = New System.Drawing.Size(321, 54)
        Me.pnlOption.TabIndex = 24
        '
        'optList
        '
        Me.optList.Location = New System.Drawing.Point(3, 29)
        Me.optList.Name = "optList"
        Me.optList.Size = New System.Drawing.Size(182, 17)
        Me.optList.TabIndex = 24
        Me.optList.Text = "List permission only"
        Me.optList.UseVisualStyleBackColor = True
        '
        'optFolder
        '
        Me.optFolder.Checked = True
        Me.optFolder.Location = New System.Drawing.Point(3, 6)
        Me.optFolder.Name = "optFolder"
        Me.optFolder.Size = New System.Drawing.Size(233, 17)
        Me.optFolder.TabIndex = 23
        Me.optFolder.TabStop = True
        Me.optFolder.Text = "Library/Folder level permissions"
        Me.optFolder.UseVisualStyleBackColor = True
        '
        'optAssignNTFS
        '
        Me.optAssignNTFS.AutoSize = True
        Me.optAssignNTFS.Checked = True
        Me.optAssignNTFS.Location = New System.Drawing.Point(15, 3)
        Me.optAssignNTFS.Name = "optAssignNTFS"
        Me.optAssignNTFS.Size = New System.Drawing.Size(142, 17)
        Me.optAssignNTFS.TabIndex = 22
        Me.optAssignNTFS.TabStop = True
        Me.optAssignNTFS.Text = "Assign NTFS permissions"
        Me.optAssignNTFS.UseVisualStyleBackColor = True
        '
        'optAssignShare
        '
        Me.optAssignShare.Location = New System.Drawing.Point(15, 26)
        Me.optAssignShare.Name = "optAssignShare"
        Me.optAssignShare.Size = New System.Drawing.Size(233, 17)
        Me.optAssignShare.TabIndex = 23
        Me.optAssignShare.Text = "Assign Share permissions"
        Me.optAssignShare.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(402, 18)
        Me.Panel1.TabIndex = 60
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(229, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "For securing the newly created library site:"
        '
        'PermissionsForm
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(402, 281)
        Me.Controls.Add(Me.DetailPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Client Access Setting"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Client Access Setting"
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.DetailPanel.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.CredentialPanel.ResumeLayout(False)
        Me.pnlOption.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents CredentialPanel As System.Windows.Forms.Panel
    Private WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlOption As System.Windows.Forms.Panel
    Friend WithEvents optList As System.Windows.Forms.RadioButton
    Friend WithEvents optFolder As System.Windows.Forms.RadioButton
    Friend WithEvents optAssignNTFS As System.Windows.Forms.RadioButton
    Friend WithEvents optAssignShare As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents optDonotAdd As System.Windows.Forms.RadioButton
    Friend WithEvents optAdd As System.Windows.Forms.RadioButton
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox

End Class
End Namespace
