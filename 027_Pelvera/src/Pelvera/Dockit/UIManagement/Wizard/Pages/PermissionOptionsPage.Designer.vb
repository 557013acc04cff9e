Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PermissionOptionsPage
    Inherits Pelvera.DocKIT.Controls.Page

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PermissionOptionsPage))
        Me.pnlBody = New System.Windows.Forms.Panel
        Me.GrpduplicateOption = New System.Windows.Forms.GroupBox
        Me.optReplace = New System.Windows.Forms.RadioButton
        Me.optSkip = New System.Windows.Forms.RadioButton
        Me.OptMerge = New System.Windows.Forms.RadioButton
        Me.pnlAdd = New System.Windows.Forms.Panel
        Me.optNo = New System.Windows.Forms.RadioButton
        Me.optYes = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.pnlOptions = New System.Windows.Forms.Panel
        Me.pnlShare = New System.Windows.Forms.Panel
        Me.pnlCredentials = New System.Windows.Forms.Panel
        Me.btnLoad = New System.Windows.Forms.Button
        Me.ProfileList = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.optAssignShare = New System.Windows.Forms.RadioButton
        Me.optAssignNTFS = New System.Windows.Forms.RadioButton
        Me.optConsolidate = New System.Windows.Forms.RadioButton
        Me.optAsSource = New System.Windows.Forms.RadioButton
        Me.optDonotMigrate = New System.Windows.Forms.RadioButton
        Me.optMigrate = New System.Windows.Forms.RadioButton
        Me.pnlBody.SuspendLayout()
        Me.GrpduplicateOption.SuspendLayout()
        Me.pnlAdd.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlOptions.SuspendLayout()
        Me.pnlShare.SuspendLayout()
        Me.pnlCredentials.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBody
        '
        Me.pnlBody.Controls.Add(Me.GrpduplicateOption)
        Me.pnlBody.Controls.Add(Me.pnlAdd)
        Me.pnlBody.Controls.Add(Me.Panel3)
        Me.pnlBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBody.Location = New System.Drawing.Point(0, 0)
        Me.pnlBody.Name = "pnlBody"
        Me.pnlBody.Size = New System.Drawing.Size(649, 329)
        Me.pnlBody.TabIndex = 67
        '
        'GrpduplicateOption
        '
        Me.GrpduplicateOption.Controls.Add(Me.optReplace)
        Me.GrpduplicateOption.Controls.Add(Me.optSkip)
        Me.GrpduplicateOption.Controls.Add(Me.OptMerge)
        Me.GrpduplicateOption.Location = New System.Drawing.Point(56, 202)
        Me.GrpduplicateOption.Name = "GrpduplicateOption"
        Me.GrpduplicateOption.Size = New System.Drawing.Size(467, 93)
        Me.GrpduplicateOption.TabIndex = 93
        Me.GrpduplicateOption.TabStop = False
        Me.GrpduplicateOption.Text = "How should the Migration Tool handle the duplicate permissions?"
        '
        'optReplace
        '
        Me.optReplace.AutoSize = True
        Me.optReplace.Location = New System.Drawing.Point(19, 66)
        Me.optReplace.Name = "optReplace"
        Me.optReplace.Size = New System.Drawing.Size(262, 17)
        Me.optReplace.TabIndex = 2
        Me.optReplace.TabStop = True
        Me.optReplace.Text = "Replace the ACL's with the Source ACL's"
        Me.optReplace.UseVisualStyleBackColor = True
        '
        'optSkip
        '
        Me.optSkip.AutoSize = True
        Me.optSkip.Checked = True
        Me.optSkip.Location = New System.Drawing.Point(19, 20)
        Me.optSkip.Name = "optSkip"
        Me.optSkip.Size = New System.Drawing.Size(154, 17)
        Me.optSkip.TabIndex = 0
        Me.optSkip.TabStop = True
        Me.optSkip.Text = "Skip Existing permissions"
        Me.optSkip.UseVisualStyleBackColor = True
        '
        'OptMerge
        '
        Me.OptMerge.AutoSize = True
        Me.OptMerge.Location = New System.Drawing.Point(19, 43)
        Me.OptMerge.Name = "OptMerge"
        Me.OptMerge.Size = New System.Drawing.Size(194, 17)
        Me.OptMerge.TabIndex = 1
        Me.OptMerge.TabStop = True
        Me.OptMerge.Text = "Merge with Existing permissions"
        Me.OptMerge.UseVisualStyleBackColor = True
        '
        'pnlAdd
        '
        Me.pnlAdd.Controls.Add(Me.optNo)
        Me.pnlAdd.Controls.Add(Me.optYes)
        Me.pnlAdd.Controls.Add(Me.Label3)
        Me.pnlAdd.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAdd.Location = New System.Drawing.Point(0, 166)
        Me.pnlAdd.Name = "pnlAdd"
        Me.pnlAdd.Size = New System.Drawing.Size(649, 30)
        Me.pnlAdd.TabIndex = 92
        '
        'optNo
        '
        Me.optNo.AutoSize = True
        Me.optNo.Location = New System.Drawing.Point(549, 7)
        Me.optNo.Name = "optNo"
        Me.optNo.Size = New System.Drawing.Size(38, 17)
        Me.optNo.TabIndex = 65
        Me.optNo.Text = "No"
        Me.optNo.UseVisualStyleBackColor = True
        '
        'optYes
        '
        Me.optYes.AutoSize = True
        Me.optYes.Checked = True
        Me.optYes.Location = New System.Drawing.Point(501, 7)
        Me.optYes.Name = "optYes"
        Me.optYes.Size = New System.Drawing.Size(42, 17)
        Me.optYes.TabIndex = 64
        Me.optYes.TabStop = True
        Me.optYes.Text = "Yes"
        Me.optYes.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(53, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(442, 13)
        Me.Label3.TabIndex = 48
        Me.Label3.Text = "Grant Write permission to users in the Access Control list (Recommend to select Y" & _
            "es)"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.pnlOptions)
        Me.Panel3.Controls.Add(Me.optDonotMigrate)
        Me.Panel3.Controls.Add(Me.optMigrate)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(649, 166)
        Me.Panel3.TabIndex = 68
        '
        'pnlOptions
        '
        Me.pnlOptions.Controls.Add(Me.pnlShare)
        Me.pnlOptions.Controls.Add(Me.optConsolidate)
        Me.pnlOptions.Controls.Add(Me.optAsSource)
        Me.pnlOptions.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlOptions.Location = New System.Drawing.Point(0, 59)
        Me.pnlOptions.Name = "pnlOptions"
        Me.pnlOptions.Size = New System.Drawing.Size(649, 107)
        Me.pnlOptions.TabIndex = 92
        '
        'pnlShare
        '
        Me.pnlShare.Controls.Add(Me.pnlCredentials)
        Me.pnlShare.Controls.Add(Me.Panel4)
        Me.pnlShare.Location = New System.Drawing.Point(75, 26)
        Me.pnlShare.Name = "pnlShare"
        Me.pnlShare.Size = New System.Drawing.Size(553, 54)
        Me.pnlShare.TabIndex = 2
        '
        'pnlCredentials
        '
        Me.pnlCredentials.Controls.Add(Me.btnLoad)
        Me.pnlCredentials.Controls.Add(Me.ProfileList)
        Me.pnlCredentials.Controls.Add(Me.Label1)
        Me.pnlCredentials.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCredentials.Location = New System.Drawing.Point(0, 27)
        Me.pnlCredentials.Name = "pnlCredentials"
        Me.pnlCredentials.Size = New System.Drawing.Size(553, 27)
        Me.pnlCredentials.TabIndex = 98
        '
        'btnLoad
        '
        Me.btnLoad.Location = New System.Drawing.Point(369, 1)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(35, 23)
        Me.btnLoad.TabIndex = 59
        Me.btnLoad.Text = "..."
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'ProfileList
        '
        Me.ProfileList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(153, 3)
        Me.ProfileList.Name = "ProfileList"
        Me.ProfileList.Size = New System.Drawing.Size(210, 21)
        Me.ProfileList.TabIndex = 58
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 15)
        Me.Label1.TabIndex = 57
        Me.Label1.Text = "Profile Name"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Controls.Add(Me.optAssignShare)
        Me.Panel4.Controls.Add(Me.optAssignNTFS)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(553, 27)
        Me.Panel4.TabIndex = 97
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(373, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Choose whether the migration assignment is with share creation or an existing sha" & _
            "re"
        '
        'optAssignShare
        '
        Me.optAssignShare.Location = New System.Drawing.Point(442, 5)
        Me.optAssignShare.Name = "optAssignShare"
        Me.optAssignShare.Size = New System.Drawing.Size(123, 17)
        Me.optAssignShare.TabIndex = 24
        Me.optAssignShare.Text = "Share : Existing"
        Me.optAssignShare.UseVisualStyleBackColor = True
        '
        'optAssignNTFS
        '
        Me.optAssignNTFS.AutoSize = True
        Me.optAssignNTFS.Checked = True
        Me.optAssignNTFS.Location = New System.Drawing.Point(382, 5)
        Me.optAssignNTFS.Name = "optAssignNTFS"
        Me.optAssignNTFS.Size = New System.Drawing.Size(50, 17)
        Me.optAssignNTFS.TabIndex = 23
        Me.optAssignNTFS.TabStop = True
        Me.optAssignNTFS.Text = "NTFS"
        Me.optAssignNTFS.UseVisualStyleBackColor = True
        '
        'optConsolidate
        '
        Me.optConsolidate.AutoSize = True
        Me.optConsolidate.Location = New System.Drawing.Point(56, 86)
        Me.optConsolidate.Name = "optConsolidate"
        Me.optConsolidate.Size = New System.Drawing.Size(352, 17)
        Me.optConsolidate.TabIndex = 1
        Me.optConsolidate.Text = "Consolidate Users and Groups into a Defined Source Technology"
        Me.optConsolidate.UseVisualStyleBackColor = True
        '
        'optAsSource
        '
        Me.optAsSource.AutoSize = True
        Me.optAsSource.Checked = True
        Me.optAsSource.Location = New System.Drawing.Point(56, 3)
        Me.optAsSource.Name = "optAsSource"
        Me.optAsSource.Size = New System.Drawing.Size(83, 17)
        Me.optAsSource.TabIndex = 0
        Me.optAsSource.TabStop = True
        Me.optAsSource.Text = "As Source"
        Me.optAsSource.UseVisualStyleBackColor = True
        '
        'optDonotMigrate
        '
        Me.optDonotMigrate.AutoSize = True
        Me.optDonotMigrate.Location = New System.Drawing.Point(18, 7)
        Me.optDonotMigrate.Name = "optDonotMigrate"
        Me.optDonotMigrate.Size = New System.Drawing.Size(220, 17)
        Me.optDonotMigrate.TabIndex = 0
        Me.optDonotMigrate.TabStop = True
        Me.optDonotMigrate.Text = "Do not migrate physical permissions"
        Me.optDonotMigrate.UseVisualStyleBackColor = True
        '
        'optMigrate
        '
        Me.optMigrate.AutoSize = True
        Me.optMigrate.Checked = True
        Me.optMigrate.Location = New System.Drawing.Point(18, 33)
        Me.optMigrate.Name = "optMigrate"
        Me.optMigrate.Size = New System.Drawing.Size(377, 17)
        Me.optMigrate.TabIndex = 65
        Me.optMigrate.TabStop = True
        Me.optMigrate.Text = "Migrate NTFS permissions of Source to Destination Root Folder"
        Me.optMigrate.UseVisualStyleBackColor = True
        '
        'PermissionOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.pnlBody)
        Me.Description = resources.GetString("$this.Description")
        Me.Name = "PermissionOptionsPage"
        Me.Size = New System.Drawing.Size(649, 329)
        Me.Title = "Options"
        Me.pnlBody.ResumeLayout(False)
        Me.GrpduplicateOption.ResumeLayout(False)
        Me.GrpduplicateOption.PerformLayout()
        Me.pnlAdd.ResumeLayout(False)
        Me.pnlAdd.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.pnlOptions.ResumeLayout(False)
        Me.pnlOptions.PerformLayout()
        Me.pnlShare.ResumeLayout(False)
        Me.pnlCredentials.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBody As System.Windows.Forms.Panel
    Friend WithEvents optMigrate As System.Windows.Forms.RadioButton
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents pnlAdd As System.Windows.Forms.Panel
    Friend WithEvents optNo As System.Windows.Forms.RadioButton
    Friend WithEvents optYes As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents optDonotMigrate As System.Windows.Forms.RadioButton
    Friend WithEvents pnlOptions As System.Windows.Forms.Panel
    Friend WithEvents optConsolidate As System.Windows.Forms.RadioButton
    Friend WithEvents optAsSource As System.Windows.Forms.RadioButton
    Friend WithEvents pnlShare As System.Windows.Forms.Panel
    Friend WithEvents pnlCredentials As System.Windows.Forms.Panel
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Private WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents optAssignShare As System.Windows.Forms.RadioButton
    Friend WithEvents optAssignNTFS As System.Windows.Forms.RadioButton
    Friend WithEvents GrpduplicateOption As System.Windows.Forms.GroupBox
    Friend WithEvents optReplace As System.Windows.Forms.RadioButton
    Friend WithEvents optSkip As System.Windows.Forms.RadioButton
    Friend WithEvents OptMerge As System.Windows.Forms.RadioButton
End Class
End Namespace
