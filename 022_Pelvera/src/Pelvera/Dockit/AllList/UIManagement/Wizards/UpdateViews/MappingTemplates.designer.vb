Imports System.Windows.Forms
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MappingTemplates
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
        Me.components = New System.ComponentModel.Container()
        Me.LookupFileSelectorDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTipManager = New System.Windows.Forms.ToolTip(Me.components)
        Me.PnlBody = New System.Windows.Forms.Panel()
        Me.AllowFillinPanel = New System.Windows.Forms.Panel()
        Me.AllowFillInSettingsPanel = New System.Windows.Forms.Panel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.btnManageTemplates = New System.Windows.Forms.Button()
        Me.UserPanel = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboUserMapping = New System.Windows.Forms.ComboBox()
        Me.UserOptionPanel = New System.Windows.Forms.Panel()
        Me.NoToUser = New System.Windows.Forms.RadioButton()
        Me.YestoUser = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.UserHeaderPanel = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DomainPanel = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboDomainMapping = New System.Windows.Forms.ComboBox()
        Me.DomainOptionPanel = New System.Windows.Forms.Panel()
        Me.NoToDomainOption = New System.Windows.Forms.RadioButton()
        Me.YesToDomainOption = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.DomainHeaderPanel = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlBody.SuspendLayout()
        Me.AllowFillinPanel.SuspendLayout()
        Me.AllowFillInSettingsPanel.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.UserPanel.SuspendLayout()
        Me.UserOptionPanel.SuspendLayout()
        Me.UserHeaderPanel.SuspendLayout()
        Me.DomainPanel.SuspendLayout()
        Me.DomainOptionPanel.SuspendLayout()
        Me.DomainHeaderPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'LookupFileSelectorDialog
        '
        Me.LookupFileSelectorDialog.Filter = "Pelvera Mapping Template File|*.vg0"
        Me.LookupFileSelectorDialog.Title = "Select Template"
        '
        'PnlBody
        '
        Me.PnlBody.Controls.Add(Me.AllowFillinPanel)
        Me.PnlBody.Controls.Add(Me.UserPanel)
        Me.PnlBody.Controls.Add(Me.UserOptionPanel)
        Me.PnlBody.Controls.Add(Me.UserHeaderPanel)
        Me.PnlBody.Controls.Add(Me.DomainPanel)
        Me.PnlBody.Controls.Add(Me.DomainOptionPanel)
        Me.PnlBody.Controls.Add(Me.DomainHeaderPanel)
        Me.PnlBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlBody.Location = New System.Drawing.Point(0, 0)
        Me.PnlBody.Name = "PnlBody"
        Me.PnlBody.Size = New System.Drawing.Size(650, 360)
        Me.PnlBody.TabIndex = 64
        '
        'AllowFillinPanel
        '
        Me.AllowFillinPanel.Controls.Add(Me.AllowFillInSettingsPanel)
        Me.AllowFillinPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AllowFillinPanel.Location = New System.Drawing.Point(0, 154)
        Me.AllowFillinPanel.Name = "AllowFillinPanel"
        Me.AllowFillinPanel.Size = New System.Drawing.Size(650, 206)
        Me.AllowFillinPanel.TabIndex = 78
        '
        'AllowFillInSettingsPanel
        '
        Me.AllowFillInSettingsPanel.Controls.Add(Me.Panel12)
        Me.AllowFillInSettingsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AllowFillInSettingsPanel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllowFillInSettingsPanel.Location = New System.Drawing.Point(0, 0)
        Me.AllowFillInSettingsPanel.Name = "AllowFillInSettingsPanel"
        Me.AllowFillInSettingsPanel.Size = New System.Drawing.Size(650, 206)
        Me.AllowFillInSettingsPanel.TabIndex = 74
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.btnManageTemplates)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel12.Location = New System.Drawing.Point(0, 179)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(650, 27)
        Me.Panel12.TabIndex = 68
        '
        'btnManageTemplates
        '
        Me.btnManageTemplates.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnManageTemplates.Location = New System.Drawing.Point(528, 2)
        Me.btnManageTemplates.Name = "btnManageTemplates"
        Me.btnManageTemplates.Size = New System.Drawing.Size(119, 25)
        Me.btnManageTemplates.TabIndex = 64
        Me.btnManageTemplates.Text = "Manage Templates"
        Me.btnManageTemplates.UseVisualStyleBackColor = True
        Me.btnManageTemplates.Visible = False
        '
        'UserPanel
        '
        Me.UserPanel.Controls.Add(Me.Label4)
        Me.UserPanel.Controls.Add(Me.Label5)
        Me.UserPanel.Controls.Add(Me.cboUserMapping)
        Me.UserPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserPanel.Location = New System.Drawing.Point(0, 124)
        Me.UserPanel.Name = "UserPanel"
        Me.UserPanel.Size = New System.Drawing.Size(650, 30)
        Me.UserPanel.TabIndex = 82
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(347, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(274, 13)
        Me.Label4.TabIndex = 51
        Me.Label4.Text = "(Please note, the domain should be in the form of @domain)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(9, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(164, 13)
        Me.Label5.TabIndex = 50
        Me.Label5.Text = "Select User Mapping Template :"
        '
        'cboUserMapping
        '
        Me.cboUserMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUserMapping.FormattingEnabled = True
        Me.cboUserMapping.Location = New System.Drawing.Point(182, 3)
        Me.cboUserMapping.Name = "cboUserMapping"
        Me.cboUserMapping.Size = New System.Drawing.Size(162, 21)
        Me.cboUserMapping.TabIndex = 49
        '
        'UserOptionPanel
        '
        Me.UserOptionPanel.Controls.Add(Me.NoToUser)
        Me.UserOptionPanel.Controls.Add(Me.YestoUser)
        Me.UserOptionPanel.Controls.Add(Me.Label13)
        Me.UserOptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserOptionPanel.Location = New System.Drawing.Point(0, 98)
        Me.UserOptionPanel.Name = "UserOptionPanel"
        Me.UserOptionPanel.Size = New System.Drawing.Size(650, 26)
        Me.UserOptionPanel.TabIndex = 94
        '
        'NoToUser
        '
        Me.NoToUser.AutoSize = True
        Me.NoToUser.Checked = True
        Me.NoToUser.Location = New System.Drawing.Point(604, 2)
        Me.NoToUser.Name = "NoToUser"
        Me.NoToUser.Size = New System.Drawing.Size(39, 17)
        Me.NoToUser.TabIndex = 92
        Me.NoToUser.TabStop = True
        Me.NoToUser.Text = "No"
        Me.NoToUser.UseVisualStyleBackColor = True
        '
        'YestoUser
        '
        Me.YestoUser.AutoSize = True
        Me.YestoUser.Location = New System.Drawing.Point(556, 2)
        Me.YestoUser.Name = "YestoUser"
        Me.YestoUser.Size = New System.Drawing.Size(43, 17)
        Me.YestoUser.TabIndex = 91
        Me.YestoUser.Text = "Yes"
        Me.YestoUser.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(4, 3)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(537, 13)
        Me.Label13.TabIndex = 48
        Me.Label13.Text = "Select the user mapping template if you want to map user mapping field while upda" & _
            "ting list items :"
        '
        'UserHeaderPanel
        '
        Me.UserHeaderPanel.Controls.Add(Me.GroupBox1)
        Me.UserHeaderPanel.Controls.Add(Me.Label7)
        Me.UserHeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserHeaderPanel.Location = New System.Drawing.Point(0, 77)
        Me.UserHeaderPanel.Name = "UserHeaderPanel"
        Me.UserHeaderPanel.Size = New System.Drawing.Size(650, 21)
        Me.UserHeaderPanel.TabIndex = 92
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(95, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(600, 3)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(3, 5)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(87, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "User Template"
        '
        'DomainPanel
        '
        Me.DomainPanel.Controls.Add(Me.Label11)
        Me.DomainPanel.Controls.Add(Me.Label10)
        Me.DomainPanel.Controls.Add(Me.Label1)
        Me.DomainPanel.Controls.Add(Me.cboDomainMapping)
        Me.DomainPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DomainPanel.Location = New System.Drawing.Point(0, 46)
        Me.DomainPanel.Name = "DomainPanel"
        Me.DomainPanel.Size = New System.Drawing.Size(650, 31)
        Me.DomainPanel.TabIndex = 81
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(348, 7)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(274, 13)
        Me.Label11.TabIndex = 54
        Me.Label11.Text = "(Please note, the domain should be in the form of @domain)"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(347, 7)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(257, 13)
        Me.Label10.TabIndex = 53
        Me.Label10.Text = "(Please note, the path should be in the form of \root/folder)"
        Me.Label10.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(34, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(139, 13)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "Select Domain Template :"
        '
        'cboDomainMapping
        '
        Me.cboDomainMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDomainMapping.FormattingEnabled = True
        Me.cboDomainMapping.Location = New System.Drawing.Point(182, 4)
        Me.cboDomainMapping.Name = "cboDomainMapping"
        Me.cboDomainMapping.Size = New System.Drawing.Size(162, 21)
        Me.cboDomainMapping.TabIndex = 1
        '
        'DomainOptionPanel
        '
        Me.DomainOptionPanel.Controls.Add(Me.NoToDomainOption)
        Me.DomainOptionPanel.Controls.Add(Me.YesToDomainOption)
        Me.DomainOptionPanel.Controls.Add(Me.Label12)
        Me.DomainOptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DomainOptionPanel.Location = New System.Drawing.Point(0, 21)
        Me.DomainOptionPanel.Name = "DomainOptionPanel"
        Me.DomainOptionPanel.Size = New System.Drawing.Size(650, 25)
        Me.DomainOptionPanel.TabIndex = 93
        '
        'NoToDomainOption
        '
        Me.NoToDomainOption.AutoSize = True
        Me.NoToDomainOption.Checked = True
        Me.NoToDomainOption.Location = New System.Drawing.Point(462, 2)
        Me.NoToDomainOption.Name = "NoToDomainOption"
        Me.NoToDomainOption.Size = New System.Drawing.Size(39, 17)
        Me.NoToDomainOption.TabIndex = 92
        Me.NoToDomainOption.TabStop = True
        Me.NoToDomainOption.Text = "No"
        Me.NoToDomainOption.UseVisualStyleBackColor = True
        '
        'YesToDomainOption
        '
        Me.YesToDomainOption.AutoSize = True
        Me.YesToDomainOption.Location = New System.Drawing.Point(414, 2)
        Me.YesToDomainOption.Name = "YesToDomainOption"
        Me.YesToDomainOption.Size = New System.Drawing.Size(43, 17)
        Me.YesToDomainOption.TabIndex = 91
        Me.YesToDomainOption.Text = "Yes"
        Me.YesToDomainOption.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(3, 4)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(396, 13)
        Me.Label12.TabIndex = 48
        Me.Label12.Text = "Select the domain mapping template if you want to map domain mapping field while " & _
            "updating list item :"
        '
        'DomainHeaderPanel
        '
        Me.DomainHeaderPanel.Controls.Add(Me.GroupBox2)
        Me.DomainHeaderPanel.Controls.Add(Me.Label3)
        Me.DomainHeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DomainHeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.DomainHeaderPanel.Name = "DomainHeaderPanel"
        Me.DomainHeaderPanel.Size = New System.Drawing.Size(650, 21)
        Me.DomainHeaderPanel.TabIndex = 91
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(113, 10)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(583, 3)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Domain Template"
        '
        'MappingTemplates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PnlBody)
        Me.Description = "Select Template and Map the Templates to specified list"
        Me.Name = "MappingTemplates"
        Me.Size = New System.Drawing.Size(650, 360)
        Me.Title = "Update List - Mapping Templates"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlBody.ResumeLayout(False)
        Me.AllowFillinPanel.ResumeLayout(False)
        Me.AllowFillInSettingsPanel.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.UserPanel.ResumeLayout(False)
        Me.UserPanel.PerformLayout()
        Me.UserOptionPanel.ResumeLayout(False)
        Me.UserOptionPanel.PerformLayout()
        Me.UserHeaderPanel.ResumeLayout(False)
        Me.UserHeaderPanel.PerformLayout()
        Me.DomainPanel.ResumeLayout(False)
        Me.DomainPanel.PerformLayout()
        Me.DomainOptionPanel.ResumeLayout(False)
        Me.DomainOptionPanel.PerformLayout()
        Me.DomainHeaderPanel.ResumeLayout(False)
        Me.DomainHeaderPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LookupFileSelectorDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolTipManager As System.Windows.Forms.ToolTip
    Friend WithEvents PnlBody As System.Windows.Forms.Panel
    Friend WithEvents AllowFillinPanel As System.Windows.Forms.Panel
    Friend WithEvents AllowFillInSettingsPanel As System.Windows.Forms.Panel
    Friend WithEvents UserPanel As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboUserMapping As System.Windows.Forms.ComboBox
    Friend WithEvents DomainPanel As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboDomainMapping As System.Windows.Forms.ComboBox
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents btnManageTemplates As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents DomainHeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents UserHeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents DomainOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents NoToDomainOption As System.Windows.Forms.RadioButton
    Friend WithEvents YesToDomainOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents UserOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents NoToUser As System.Windows.Forms.RadioButton
    Friend WithEvents YestoUser As System.Windows.Forms.RadioButton
    Friend WithEvents Label13 As System.Windows.Forms.Label

End Class
End Namespace
