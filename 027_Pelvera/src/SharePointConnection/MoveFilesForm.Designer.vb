Imports TaskWizard

Namespace SharePointConnection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MoveFilesForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MoveFilesForm))
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.txtTargetLocation = New System.Windows.Forms.TextBox()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.optMoveFilesIncludeWarnings = New System.Windows.Forms.RadioButton()
        Me.TitlePanel = New System.Windows.Forms.Panel()
        Me.Sep1 = New System.Windows.Forms.GroupBox()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.DeleteTheFileAlreadyExistsCheckbox = New System.Windows.Forms.CheckBox()
        Me.CreateCurrentTimeStampFolderCheckbox = New System.Windows.Forms.CheckBox()
        Me.CreateUnavailableFoldersCheckBox = New System.Windows.Forms.CheckBox()
        Me.OpenActivityLogButton = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.optMoveAllFiles = New System.Windows.Forms.RadioButton()
        Me.optMoveFilesNoWarnings = New System.Windows.Forms.RadioButton()
        Me.optDoNotMove = New System.Windows.Forms.RadioButton()
        Me.ActionLabel = New System.Windows.Forms.Label()
        Me.MoveProgress = New System.Windows.Forms.ProgressBar()
        Me.FileOptionsLabel = New System.Windows.Forms.Label()
        Me.FolderBrowserButton = New System.Windows.Forms.Button()
        Me.MoveFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.TitlePanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Font = New System.Drawing.Font(UiText.Ι(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTarget.Location = New System.Drawing.Point(6, 109)
        Me.lblTarget.Name = UiText.dsc()
        Me.lblTarget.Size = New System.Drawing.Size(83, 13)
        Me.lblTarget.TabIndex = 2
        Me.lblTarget.Text = UiText.dsd()
        '
        'txtTargetLocation
        '
        Me.txtTargetLocation.Location = New System.Drawing.Point(95, 106)
        Me.txtTargetLocation.Name = UiText.dse()
        Me.txtTargetLocation.Size = New System.Drawing.Size(274, 21)
        Me.txtTargetLocation.TabIndex = 3
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(256, 241)
        Me.OKButton.Name = UiText.dah()
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 6
        Me.OKButton.Text = UiText.cxo()
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(337, 241)
        Me.btnCancel.Name = UiText.dsf()
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = UiText.cxm()
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'optMoveFilesIncludeWarnings
        '
        Me.optMoveFilesIncludeWarnings.AutoSize = True
        Me.optMoveFilesIncludeWarnings.Dock = System.Windows.Forms.DockStyle.Top
        Me.optMoveFilesIncludeWarnings.Location = New System.Drawing.Point(0, 44)
        Me.optMoveFilesIncludeWarnings.Name = UiText.dsg()
        Me.optMoveFilesIncludeWarnings.Padding = New System.Windows.Forms.Padding(0, 3, 0, 2)
        Me.optMoveFilesIncludeWarnings.Size = New System.Drawing.Size(318, 22)
        Me.optMoveFilesIncludeWarnings.TabIndex = 2
        Me.optMoveFilesIncludeWarnings.TabStop = True
        Me.optMoveFilesIncludeWarnings.Text = UiText.gpe()
        Me.optMoveFilesIncludeWarnings.UseVisualStyleBackColor = True
        '
        'TitlePanel
        '
        Me.TitlePanel.Controls.Add(Me.Sep1)
        Me.TitlePanel.Controls.Add(Me.TitleLabel)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = UiText.ddg()
        Me.TitlePanel.Padding = New System.Windows.Forms.Padding(2)
        Me.TitlePanel.Size = New System.Drawing.Size(425, 51)
        Me.TitlePanel.TabIndex = 0
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(2, 45)
        Me.Sep1.Name = UiText.cxj()
        Me.Sep1.Size = New System.Drawing.Size(421, 4)
        Me.Sep1.TabIndex = 2
        Me.Sep1.TabStop = False
        Me.Sep1.Text = UiText.ctv()
        '
        'TitleLabel
        '
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TitleLabel.Location = New System.Drawing.Point(2, 2)
        Me.TitleLabel.Name = UiText.csa()
        Me.TitleLabel.Size = New System.Drawing.Size(421, 47)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = resources.GetString(UiText.djm())
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.DeleteTheFileAlreadyExistsCheckbox)
        Me.Panel1.Controls.Add(Me.CreateCurrentTimeStampFolderCheckbox)
        Me.Panel1.Controls.Add(Me.CreateUnavailableFoldersCheckBox)
        Me.Panel1.Controls.Add(Me.OpenActivityLogButton)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.ActionLabel)
        Me.Panel1.Controls.Add(Me.MoveProgress)
        Me.Panel1.Controls.Add(Me.FileOptionsLabel)
        Me.Panel1.Controls.Add(Me.FolderBrowserButton)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.OKButton)
        Me.Panel1.Controls.Add(Me.txtTargetLocation)
        Me.Panel1.Controls.Add(Me.lblTarget)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 51)
        Me.Panel1.Name = UiText.Λ()
        Me.Panel1.Size = New System.Drawing.Size(425, 276)
        Me.Panel1.TabIndex = 1
        '
        'DeleteTheFileAlreadyExistsCheckbox
        '
        Me.DeleteTheFileAlreadyExistsCheckbox.AutoSize = True
        Me.DeleteTheFileAlreadyExistsCheckbox.Location = New System.Drawing.Point(95, 161)
        Me.DeleteTheFileAlreadyExistsCheckbox.Name = UiText.dsh()
        Me.DeleteTheFileAlreadyExistsCheckbox.Size = New System.Drawing.Size(279, 17)
        Me.DeleteTheFileAlreadyExistsCheckbox.TabIndex = 7
        Me.DeleteTheFileAlreadyExistsCheckbox.Text = UiText.dsi()
        Me.DeleteTheFileAlreadyExistsCheckbox.UseVisualStyleBackColor = True
        '
        'CreateCurrentTimeStampFolderCheckbox
        '
        Me.CreateCurrentTimeStampFolderCheckbox.AutoSize = True
        Me.CreateCurrentTimeStampFolderCheckbox.Location = New System.Drawing.Point(95, 161)
        Me.CreateCurrentTimeStampFolderCheckbox.Name = UiText.dsj()
        Me.CreateCurrentTimeStampFolderCheckbox.Size = New System.Drawing.Size(284, 17)
        Me.CreateCurrentTimeStampFolderCheckbox.TabIndex = 6
        Me.CreateCurrentTimeStampFolderCheckbox.Text = UiText.dsk()
        Me.CreateCurrentTimeStampFolderCheckbox.UseVisualStyleBackColor = True
        '
        'CreateUnavailableFoldersCheckBox
        '
        Me.CreateUnavailableFoldersCheckBox.AutoSize = True
        Me.CreateUnavailableFoldersCheckBox.Location = New System.Drawing.Point(95, 138)
        Me.CreateUnavailableFoldersCheckBox.Name = UiText.dsl()
        Me.CreateUnavailableFoldersCheckBox.Size = New System.Drawing.Size(221, 17)
        Me.CreateUnavailableFoldersCheckBox.TabIndex = 5
        Me.CreateUnavailableFoldersCheckBox.Text = UiText.dsm()
        Me.CreateUnavailableFoldersCheckBox.UseVisualStyleBackColor = True
        '
        'OpenActivityLogButton
        '
        Me.OpenActivityLogButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpenActivityLogButton.Location = New System.Drawing.Point(9, 241)
        Me.OpenActivityLogButton.Name = UiText.dsn()
        Me.OpenActivityLogButton.Size = New System.Drawing.Size(127, 23)
        Me.OpenActivityLogButton.TabIndex = 13
        Me.OpenActivityLogButton.Text = UiText.dso()
        Me.OpenActivityLogButton.UseVisualStyleBackColor = True
        Me.OpenActivityLogButton.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.optMoveAllFiles)
        Me.Panel2.Controls.Add(Me.optMoveFilesIncludeWarnings)
        Me.Panel2.Controls.Add(Me.optMoveFilesNoWarnings)
        Me.Panel2.Controls.Add(Me.optDoNotMove)
        Me.Panel2.Location = New System.Drawing.Point(95, 8)
        Me.Panel2.Name = UiText.Ε()
        Me.Panel2.Size = New System.Drawing.Size(318, 91)
        Me.Panel2.TabIndex = 12
        '
        'optMoveAllFiles
        '
        Me.optMoveAllFiles.AutoSize = True
        Me.optMoveAllFiles.Dock = System.Windows.Forms.DockStyle.Top
        Me.optMoveAllFiles.Location = New System.Drawing.Point(0, 66)
        Me.optMoveAllFiles.Name = UiText.dsp()
        Me.optMoveAllFiles.Padding = New System.Windows.Forms.Padding(0, 3, 0, 2)
        Me.optMoveAllFiles.Size = New System.Drawing.Size(318, 22)
        Me.optMoveAllFiles.TabIndex = 9
        Me.optMoveAllFiles.TabStop = True
        Me.optMoveAllFiles.Text = UiText.dsq()
        Me.optMoveAllFiles.UseVisualStyleBackColor = True
        '
        'optMoveFilesNoWarnings
        '
        Me.optMoveFilesNoWarnings.AutoSize = True
        Me.optMoveFilesNoWarnings.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.optMoveFilesNoWarnings.Dock = System.Windows.Forms.DockStyle.Top
        Me.optMoveFilesNoWarnings.Location = New System.Drawing.Point(0, 22)
        Me.optMoveFilesNoWarnings.Name = UiText.dsr()
        Me.optMoveFilesNoWarnings.Padding = New System.Windows.Forms.Padding(0, 3, 0, 2)
        Me.optMoveFilesNoWarnings.Size = New System.Drawing.Size(318, 22)
        Me.optMoveFilesNoWarnings.TabIndex = 1
        Me.optMoveFilesNoWarnings.Text = UiText.dss()
        Me.optMoveFilesNoWarnings.UseVisualStyleBackColor = True
        '
        'optDoNotMove
        '
        Me.optDoNotMove.AutoSize = True
        Me.optDoNotMove.Checked = True
        Me.optDoNotMove.Dock = System.Windows.Forms.DockStyle.Top
        Me.optDoNotMove.Location = New System.Drawing.Point(0, 0)
        Me.optDoNotMove.Name = UiText.dst()
        Me.optDoNotMove.Padding = New System.Windows.Forms.Padding(0, 3, 0, 2)
        Me.optDoNotMove.Size = New System.Drawing.Size(318, 22)
        Me.optDoNotMove.TabIndex = 0
        Me.optDoNotMove.TabStop = True
        Me.optDoNotMove.Text = UiText.dsu()
        Me.optDoNotMove.UseVisualStyleBackColor = True
        Me.optDoNotMove.Visible = False
        '
        'ActionLabel
        '
        Me.ActionLabel.AutoSize = True
        Me.ActionLabel.Location = New System.Drawing.Point(6, 196)
        Me.ActionLabel.Name = UiText.dsv()
        Me.ActionLabel.Size = New System.Drawing.Size(53, 13)
        Me.ActionLabel.TabIndex = 11
        Me.ActionLabel.Text = UiText.dsw()
        Me.ActionLabel.Visible = False
        '
        'MoveProgress
        '
        Me.MoveProgress.Location = New System.Drawing.Point(9, 213)
        Me.MoveProgress.Name = UiText.dsx()
        Me.MoveProgress.Size = New System.Drawing.Size(403, 16)
        Me.MoveProgress.TabIndex = 10
        Me.MoveProgress.Visible = False
        '
        'FileOptionsLabel
        '
        Me.FileOptionsLabel.AutoSize = True
        Me.FileOptionsLabel.Font = New System.Drawing.Font(UiText.Ι(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileOptionsLabel.Location = New System.Drawing.Point(6, 13)
        Me.FileOptionsLabel.Name = UiText.dsy()
        Me.FileOptionsLabel.Size = New System.Drawing.Size(67, 13)
        Me.FileOptionsLabel.TabIndex = 8
        Me.FileOptionsLabel.Text = UiText.dsz()
        '
        'FolderBrowserButton
        '
        Me.FolderBrowserButton.Location = New System.Drawing.Point(375, 105)
        Me.FolderBrowserButton.Name = UiText.dta()
        Me.FolderBrowserButton.Size = New System.Drawing.Size(27, 23)
        Me.FolderBrowserButton.TabIndex = 4
        Me.FolderBrowserButton.Text = UiText.cxw()
        Me.FolderBrowserButton.UseVisualStyleBackColor = True
        '
        'MoveFolderBrowserDialog
        '
        '
        'MoveFilesForm
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(425, 327)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TitlePanel)
        Me.Font = New System.Drawing.Font(UiText.Ι(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = UiText.dro()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = UiText.drv()
        Me.TitlePanel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents txtTargetLocation As System.Windows.Forms.TextBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents optMoveFilesIncludeWarnings As System.Windows.Forms.RadioButton
    Friend WithEvents TitlePanel As System.Windows.Forms.Panel
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents FolderBrowserButton As System.Windows.Forms.Button
    Friend WithEvents MoveFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents optDoNotMove As System.Windows.Forms.RadioButton
    Friend WithEvents optMoveFilesNoWarnings As System.Windows.Forms.RadioButton
    Friend WithEvents FileOptionsLabel As System.Windows.Forms.Label
    Friend WithEvents CreateUnavailableFoldersCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Friend WithEvents optMoveAllFiles As System.Windows.Forms.RadioButton
    Friend WithEvents ActionLabel As System.Windows.Forms.Label
    Friend WithEvents MoveProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents OpenActivityLogButton As System.Windows.Forms.Button
    Friend WithEvents DeleteTheFileAlreadyExistsCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents CreateCurrentTimeStampFolderCheckbox As System.Windows.Forms.CheckBox

End Class
End Namespace
