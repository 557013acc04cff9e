Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileOptionsView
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
        Me.DonotOverwriteFileRadioButton = New System.Windows.Forms.RadioButton()
        Me.OverwriteFileRadioButton = New System.Windows.Forms.RadioButton()
        Me.CreateNewVersionRadioButton = New System.Windows.Forms.RadioButton()
        Me.FileOptionTitleLabel = New System.Windows.Forms.Label()
        Me.ExisitingFileSettingsPanel = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.structurePanel = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.SiteMergeButton = New System.Windows.Forms.RadioButton()
        Me.SiteSkipButton = New System.Windows.Forms.RadioButton()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.ListSkipButton = New System.Windows.Forms.RadioButton()
        Me.ListReplaceButton = New System.Windows.Forms.RadioButton()
        Me.ListMergeButton = New System.Windows.Forms.RadioButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.filePanel = New System.Windows.Forms.Panel()
        Me.CurrentUserCheckedOutGroupBox = New System.Windows.Forms.Panel()
        Me.CUCheckinOption = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CULeaveAsIsOption = New System.Windows.Forms.RadioButton()
        Me.CUOverwriteOption = New System.Windows.Forms.RadioButton()
        Me.newFileNameOption = New System.Windows.Forms.RadioButton()
        Me.AppendPanel = New System.Windows.Forms.Panel()
        Me.txtPrepend = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtAppend = New System.Windows.Forms.TextBox()
        Me.NewVersionOption = New System.Windows.Forms.RadioButton()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ExisitingFileSettingsPanel.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.structurePanel.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.filePanel.SuspendLayout()
        Me.CurrentUserCheckedOutGroupBox.SuspendLayout()
        Me.AppendPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DonotOverwriteFileRadioButton
        '
        Me.DonotOverwriteFileRadioButton.AutoSize = True
        Me.DonotOverwriteFileRadioButton.Checked = True
        Me.DonotOverwriteFileRadioButton.Location = New System.Drawing.Point(38, 39)
        Me.DonotOverwriteFileRadioButton.Name = "DonotOverwriteFileRadioButton"
        Me.DonotOverwriteFileRadioButton.Size = New System.Drawing.Size(46, 17)
        Me.DonotOverwriteFileRadioButton.TabIndex = 1
        Me.DonotOverwriteFileRadioButton.TabStop = True
        Me.DonotOverwriteFileRadioButton.Text = "Skip"
        Me.DonotOverwriteFileRadioButton.UseVisualStyleBackColor = True
        '
        'OverwriteFileRadioButton
        '
        Me.OverwriteFileRadioButton.AutoSize = True
        Me.OverwriteFileRadioButton.Location = New System.Drawing.Point(38, 67)
        Me.OverwriteFileRadioButton.Name = "OverwriteFileRadioButton"
        Me.OverwriteFileRadioButton.Size = New System.Drawing.Size(65, 17)
        Me.OverwriteFileRadioButton.TabIndex = 2
        Me.OverwriteFileRadioButton.Text = "Replace"
        Me.OverwriteFileRadioButton.UseVisualStyleBackColor = True
        '
        'CreateNewVersionRadioButton
        '
        Me.CreateNewVersionRadioButton.AutoSize = True
        Me.CreateNewVersionRadioButton.Location = New System.Drawing.Point(38, 120)
        Me.CreateNewVersionRadioButton.Name = "CreateNewVersionRadioButton"
        Me.CreateNewVersionRadioButton.Size = New System.Drawing.Size(55, 17)
        Me.CreateNewVersionRadioButton.TabIndex = 3
        Me.CreateNewVersionRadioButton.Text = "Merge"
        Me.CreateNewVersionRadioButton.UseVisualStyleBackColor = True
        '
        'FileOptionTitleLabel
        '
        Me.FileOptionTitleLabel.AutoSize = True
        Me.FileOptionTitleLabel.Location = New System.Drawing.Point(22, 15)
        Me.FileOptionTitleLabel.Name = "FileOptionTitleLabel"
        Me.FileOptionTitleLabel.Size = New System.Drawing.Size(327, 13)
        Me.FileOptionTitleLabel.TabIndex = 0
        Me.FileOptionTitleLabel.Text = "When destination file or folder already exists during export/import process."
        '
        'ExisitingFileSettingsPanel
        '
        Me.ExisitingFileSettingsPanel.Controls.Add(Me.Panel3)
        Me.ExisitingFileSettingsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExisitingFileSettingsPanel.Location = New System.Drawing.Point(0, 0)
        Me.ExisitingFileSettingsPanel.Name = "ExisitingFileSettingsPanel"
        Me.ExisitingFileSettingsPanel.Size = New System.Drawing.Size(694, 252)
        Me.ExisitingFileSettingsPanel.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.structurePanel)
        Me.Panel3.Controls.Add(Me.filePanel)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(694, 252)
        Me.Panel3.TabIndex = 97
        '
        'structurePanel
        '
        Me.structurePanel.Controls.Add(Me.Label1)
        Me.structurePanel.Controls.Add(Me.Label10)
        Me.structurePanel.Controls.Add(Me.Panel4)
        Me.structurePanel.Controls.Add(Me.Panel5)
        Me.structurePanel.Controls.Add(Me.Label11)
        Me.structurePanel.Controls.Add(Me.Label12)
        Me.structurePanel.Location = New System.Drawing.Point(250, 276)
        Me.structurePanel.Name = "structurePanel"
        Me.structurePanel.Size = New System.Drawing.Size(233, 101)
        Me.structurePanel.TabIndex = 96
        Me.structurePanel.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 93
        Me.Label1.Text = "SharePoint"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(23, 28)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(333, 13)
        Me.Label10.TabIndex = 88
        Me.Label10.Text = "When destination site(s) already exists during the task execution process."
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.SiteMergeButton)
        Me.Panel4.Controls.Add(Me.SiteSkipButton)
        Me.Panel4.Location = New System.Drawing.Point(405, 22)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(116, 26)
        Me.Panel4.TabIndex = 89
        '
        'SiteMergeButton
        '
        Me.SiteMergeButton.AutoSize = True
        Me.SiteMergeButton.Checked = True
        Me.SiteMergeButton.Location = New System.Drawing.Point(55, 5)
        Me.SiteMergeButton.Name = "SiteMergeButton"
        Me.SiteMergeButton.Size = New System.Drawing.Size(55, 17)
        Me.SiteMergeButton.TabIndex = 1
        Me.SiteMergeButton.TabStop = True
        Me.SiteMergeButton.Text = "Merge"
        Me.SiteMergeButton.UseVisualStyleBackColor = True
        '
        'SiteSkipButton
        '
        Me.SiteSkipButton.AutoSize = True
        Me.SiteSkipButton.Location = New System.Drawing.Point(3, 5)
        Me.SiteSkipButton.Name = "SiteSkipButton"
        Me.SiteSkipButton.Size = New System.Drawing.Size(46, 17)
        Me.SiteSkipButton.TabIndex = 0
        Me.SiteSkipButton.Text = "Skip"
        Me.SiteSkipButton.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.ListSkipButton)
        Me.Panel5.Controls.Add(Me.ListReplaceButton)
        Me.Panel5.Controls.Add(Me.ListMergeButton)
        Me.Panel5.Location = New System.Drawing.Point(405, 61)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(182, 36)
        Me.Panel5.TabIndex = 92
        '
        'ListSkipButton
        '
        Me.ListSkipButton.AutoSize = True
        Me.ListSkipButton.Location = New System.Drawing.Point(3, 11)
        Me.ListSkipButton.Name = "ListSkipButton"
        Me.ListSkipButton.Size = New System.Drawing.Size(46, 17)
        Me.ListSkipButton.TabIndex = 23
        Me.ListSkipButton.Text = "Skip"
        Me.ListSkipButton.UseVisualStyleBackColor = True
        '
        'ListReplaceButton
        '
        Me.ListReplaceButton.AutoSize = True
        Me.ListReplaceButton.Location = New System.Drawing.Point(114, 11)
        Me.ListReplaceButton.Name = "ListReplaceButton"
        Me.ListReplaceButton.Size = New System.Drawing.Size(65, 17)
        Me.ListReplaceButton.TabIndex = 25
        Me.ListReplaceButton.Text = "Replace"
        Me.ListReplaceButton.UseVisualStyleBackColor = True
        '
        'ListMergeButton
        '
        Me.ListMergeButton.AutoSize = True
        Me.ListMergeButton.Checked = True
        Me.ListMergeButton.Location = New System.Drawing.Point(55, 11)
        Me.ListMergeButton.Name = "ListMergeButton"
        Me.ListMergeButton.Size = New System.Drawing.Size(55, 17)
        Me.ListMergeButton.TabIndex = 24
        Me.ListMergeButton.TabStop = True
        Me.ListMergeButton.Text = "Merge"
        Me.ListMergeButton.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(23, 74)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(329, 13)
        Me.Label11.TabIndex = 90
        Me.Label11.Text = "When destination list(s) already exists during the task execution process."
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(5, 54)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(70, 13)
        Me.Label12.TabIndex = 91
        Me.Label12.Text = "Objects List"
        '
        'filePanel
        '
        Me.filePanel.Controls.Add(Me.DonotOverwriteFileRadioButton)
        Me.filePanel.Controls.Add(Me.OverwriteFileRadioButton)
        Me.filePanel.Controls.Add(Me.CreateNewVersionRadioButton)
        Me.filePanel.Controls.Add(Me.FileOptionTitleLabel)
        Me.filePanel.Controls.Add(Me.CurrentUserCheckedOutGroupBox)
        Me.filePanel.Controls.Add(Me.newFileNameOption)
        Me.filePanel.Controls.Add(Me.AppendPanel)
        Me.filePanel.Controls.Add(Me.NewVersionOption)
        Me.filePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.filePanel.Location = New System.Drawing.Point(0, 0)
        Me.filePanel.Name = "filePanel"
        Me.filePanel.Size = New System.Drawing.Size(694, 249)
        Me.filePanel.TabIndex = 95
        '
        'CurrentUserCheckedOutGroupBox
        '
        Me.CurrentUserCheckedOutGroupBox.Controls.Add(Me.CUCheckinOption)
        Me.CurrentUserCheckedOutGroupBox.Controls.Add(Me.Label2)
        Me.CurrentUserCheckedOutGroupBox.Controls.Add(Me.CULeaveAsIsOption)
        Me.CurrentUserCheckedOutGroupBox.Controls.Add(Me.CUOverwriteOption)
        Me.CurrentUserCheckedOutGroupBox.Location = New System.Drawing.Point(45, 169)
        Me.CurrentUserCheckedOutGroupBox.Name = "CurrentUserCheckedOutGroupBox"
        Me.CurrentUserCheckedOutGroupBox.Size = New System.Drawing.Size(438, 44)
        Me.CurrentUserCheckedOutGroupBox.TabIndex = 85
        '
        'CUCheckinOption
        '
        Me.CUCheckinOption.AutoSize = True
        Me.CUCheckinOption.Location = New System.Drawing.Point(248, 23)
        Me.CUCheckinOption.Name = "CUCheckinOption"
        Me.CUCheckinOption.Size = New System.Drawing.Size(181, 17)
        Me.CUCheckinOption.TabIndex = 5
        Me.CUCheckinOption.Text = "Check in or publish existing file(s)"
        Me.CUCheckinOption.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(296, 13)
        Me.Label2.TabIndex = 84
        Me.Label2.Text = "If user has file(s) checked out or under review before version is created:"
        '
        'CULeaveAsIsOption
        '
        Me.CULeaveAsIsOption.AutoSize = True
        Me.CULeaveAsIsOption.Checked = True
        Me.CULeaveAsIsOption.Location = New System.Drawing.Point(31, 23)
        Me.CULeaveAsIsOption.Name = "CULeaveAsIsOption"
        Me.CULeaveAsIsOption.Size = New System.Drawing.Size(79, 17)
        Me.CULeaveAsIsOption.TabIndex = 3
        Me.CULeaveAsIsOption.TabStop = True
        Me.CULeaveAsIsOption.Text = "Leave as is"
        Me.CULeaveAsIsOption.UseVisualStyleBackColor = True
        '
        'CUOverwriteOption
        '
        Me.CUOverwriteOption.AutoSize = True
        Me.CUOverwriteOption.Location = New System.Drawing.Point(116, 23)
        Me.CUOverwriteOption.Name = "CUOverwriteOption"
        Me.CUOverwriteOption.Size = New System.Drawing.Size(126, 17)
        Me.CUOverwriteOption.TabIndex = 4
        Me.CUOverwriteOption.Text = "Overwrite existing file"
        Me.CUOverwriteOption.UseVisualStyleBackColor = True
        '
        'newFileNameOption
        '
        Me.newFileNameOption.AutoSize = True
        Me.newFileNameOption.Location = New System.Drawing.Point(38, 93)
        Me.newFileNameOption.Name = "newFileNameOption"
        Me.newFileNameOption.Size = New System.Drawing.Size(114, 17)
        Me.newFileNameOption.TabIndex = 86
        Me.newFileNameOption.TabStop = True
        Me.newFileNameOption.Text = "Create file(s) with:"
        Me.newFileNameOption.UseVisualStyleBackColor = True
        '
        'AppendPanel
        '
        Me.AppendPanel.Controls.Add(Me.txtPrepend)
        Me.AppendPanel.Controls.Add(Me.Label4)
        Me.AppendPanel.Controls.Add(Me.Label3)
        Me.AppendPanel.Controls.Add(Me.txtAppend)
        Me.AppendPanel.Location = New System.Drawing.Point(157, 85)
        Me.AppendPanel.Name = "AppendPanel"
        Me.AppendPanel.Size = New System.Drawing.Size(518, 32)
        Me.AppendPanel.TabIndex = 1
        '
        'txtPrepend
        '
        Me.txtPrepend.Location = New System.Drawing.Point(3, 7)
        Me.txtPrepend.Name = "txtPrepend"
        Me.txtPrepend.Size = New System.Drawing.Size(103, 20)
        Me.txtPrepend.TabIndex = 87
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(357, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(140, 26)
        Me.Label4.TabIndex = 90
        Me.Label4.Text = "Use Mapping tab to fetch from" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "metadata file."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(112, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 13)
        Me.Label3.TabIndex = 89
        Me.Label3.Text = "<Existing File Name> ~"
        '
        'txtAppend
        '
        Me.txtAppend.Location = New System.Drawing.Point(230, 7)
        Me.txtAppend.Name = "txtAppend"
        Me.txtAppend.Size = New System.Drawing.Size(121, 20)
        Me.txtAppend.TabIndex = 88
        '
        'NewVersionOption
        '
        Me.NewVersionOption.AutoSize = True
        Me.NewVersionOption.Location = New System.Drawing.Point(38, 146)
        Me.NewVersionOption.Name = "NewVersionOption"
        Me.NewVersionOption.Size = New System.Drawing.Size(263, 17)
        Me.NewVersionOption.TabIndex = 87
        Me.NewVersionOption.Text = "Update existing file(s) and create a new version"
        Me.NewVersionOption.UseVisualStyleBackColor = True
        '
        'FileOptionsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ExisitingFileSettingsPanel)
        Me.Description = "Select file or folder settings"
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FileOptionsView"
        Me.Size = New System.Drawing.Size(694, 252)
        Me.Title = "File Options"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ExisitingFileSettingsPanel.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.structurePanel.ResumeLayout(False)
        Me.structurePanel.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.filePanel.ResumeLayout(False)
        Me.filePanel.PerformLayout()
        Me.CurrentUserCheckedOutGroupBox.ResumeLayout(False)
        Me.CurrentUserCheckedOutGroupBox.PerformLayout()
        Me.AppendPanel.ResumeLayout(False)
        Me.AppendPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DonotOverwriteFileRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OverwriteFileRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CreateNewVersionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FileOptionTitleLabel As System.Windows.Forms.Label
    Friend WithEvents ExisitingFileSettingsPanel As System.Windows.Forms.Panel
    Friend WithEvents CurrentUserCheckedOutGroupBox As System.Windows.Forms.Panel
    Friend WithEvents CUCheckinOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CULeaveAsIsOption As System.Windows.Forms.RadioButton
    Friend WithEvents CUOverwriteOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtAppend As System.Windows.Forms.TextBox
    Friend WithEvents txtPrepend As System.Windows.Forms.TextBox
    Friend WithEvents newFileNameOption As System.Windows.Forms.RadioButton
    Friend WithEvents AppendPanel As System.Windows.Forms.Panel
    Friend WithEvents NewVersionOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents ListSkipButton As System.Windows.Forms.RadioButton
    Friend WithEvents ListReplaceButton As System.Windows.Forms.RadioButton
    Friend WithEvents ListMergeButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents SiteMergeButton As System.Windows.Forms.RadioButton
    Friend WithEvents SiteSkipButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents structurePanel As System.Windows.Forms.Panel
    Friend WithEvents filePanel As System.Windows.Forms.Panel
End Class
End Namespace
