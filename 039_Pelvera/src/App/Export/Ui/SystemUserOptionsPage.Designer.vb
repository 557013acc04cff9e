Namespace App.Export.Ui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SystemUserOptionsPage
    Inherits WizardFramework.WizardPageBase

    'Control overrides dispose to clean up the component list.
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
        Me.FolderOptionsPanel = New System.Windows.Forms.Panel()
        Me.FolderModifiedByLabel = New System.Windows.Forms.Label()
        Me.FolderCreatedByLabel = New System.Windows.Forms.Label()
        Me.FolderModifiedByCombo = New System.Windows.Forms.ComboBox()
        Me.ImportFolderCreatedByCheck = New System.Windows.Forms.CheckBox()
        Me.FolderCreatedByPanel = New System.Windows.Forms.Panel()
        Me.FolderCreatedByUserCombo = New System.Windows.Forms.ComboBox()
        Me.FolderCreatedByTextBox = New System.Windows.Forms.TextBox()
        Me.ImportFolderModifiedByCheck = New System.Windows.Forms.CheckBox()
        Me.FolderModifiedByPanel = New System.Windows.Forms.Panel()
        Me.FolderModifiedByUserCombo = New System.Windows.Forms.ComboBox()
        Me.FolderModifiedByTextBox = New System.Windows.Forms.TextBox()
        Me.FolderCreatedByCombo = New System.Windows.Forms.ComboBox()
        Me.FolderHeadingLabel = New System.Windows.Forms.Label()
        Me.FailSafePanel = New System.Windows.Forms.Panel()
        Me.FailSafeGroupBox = New System.Windows.Forms.GroupBox()
        Me.FailSafeActionCombo = New System.Windows.Forms.ComboBox()
        Me.FileOptionsPanel = New System.Windows.Forms.Panel()
        Me.FileModifiedByLabel = New System.Windows.Forms.Label()
        Me.FileCreatedByLabel = New System.Windows.Forms.Label()
        Me.FileModifiedByCombo = New System.Windows.Forms.ComboBox()
        Me.FileCreatedByPanel = New System.Windows.Forms.Panel()
        Me.FileCreatedByUserCombo = New System.Windows.Forms.ComboBox()
        Me.FileCreatedByTextBox = New System.Windows.Forms.TextBox()
        Me.ImportFileModifiedByCheck = New System.Windows.Forms.CheckBox()
        Me.ImportFileCreatedByCheck = New System.Windows.Forms.CheckBox()
        Me.FileModifiedByPanel = New System.Windows.Forms.Panel()
        Me.FileModifiedByUserCombo = New System.Windows.Forms.ComboBox()
        Me.FileModifiedByTextBox = New System.Windows.Forms.TextBox()
        Me.FileCreatedByCombo = New System.Windows.Forms.ComboBox()
        Me.FileHeadingLabel = New System.Windows.Forms.Label()
        Dim lbl_CreatedBy As System.Windows.Forms.Label
        lbl_CreatedBy = New System.Windows.Forms.Label()
        Me.FolderOptionsPanel.SuspendLayout()
        Me.FolderCreatedByPanel.SuspendLayout()
        Me.FolderModifiedByPanel.SuspendLayout()
        Me.FailSafePanel.SuspendLayout()
        Me.FileOptionsPanel.SuspendLayout()
        Me.FileCreatedByPanel.SuspendLayout()
        Me.FileModifiedByPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_CreatedBy
        '
        lbl_CreatedBy.AutoSize = True
        lbl_CreatedBy.Location = New System.Drawing.Point(15, 11)
        lbl_CreatedBy.Name = ResourceStrings.bcd()
        lbl_CreatedBy.Size = New System.Drawing.Size(202, 13)
        lbl_CreatedBy.TabIndex = 2
        lbl_CreatedBy.Text = ResourceStrings.bce()
        '
        'FolderOptionsPanel
        '
        Me.FolderOptionsPanel.Controls.Add(Me.FolderModifiedByLabel)
        Me.FolderOptionsPanel.Controls.Add(Me.FolderCreatedByLabel)
        Me.FolderOptionsPanel.Controls.Add(Me.FolderModifiedByCombo)
        Me.FolderOptionsPanel.Controls.Add(Me.ImportFolderCreatedByCheck)
        Me.FolderOptionsPanel.Controls.Add(Me.FolderCreatedByPanel)
        Me.FolderOptionsPanel.Controls.Add(Me.ImportFolderModifiedByCheck)
        Me.FolderOptionsPanel.Controls.Add(Me.FolderModifiedByPanel)
        Me.FolderOptionsPanel.Controls.Add(Me.FolderCreatedByCombo)
        Me.FolderOptionsPanel.Controls.Add(Me.FolderHeadingLabel)
        Me.FolderOptionsPanel.Location = New System.Drawing.Point(3, 3)
        Me.FolderOptionsPanel.Name = ResourceStrings.bcf()
        Me.FolderOptionsPanel.Size = New System.Drawing.Size(624, 92)
        Me.FolderOptionsPanel.TabIndex = 0
        '
        'FolderModifiedByLabel
        '
        Me.FolderModifiedByLabel.Location = New System.Drawing.Point(324, 57)
        Me.FolderModifiedByLabel.Name = ResourceStrings.bcg()
        Me.FolderModifiedByLabel.Size = New System.Drawing.Size(83, 18)
        Me.FolderModifiedByLabel.TabIndex = 6
        Me.FolderModifiedByLabel.Text = ResourceStrings.bbs()
        Me.FolderModifiedByLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FolderCreatedByLabel
        '
        Me.FolderCreatedByLabel.Location = New System.Drawing.Point(324, 29)
        Me.FolderCreatedByLabel.Name = ResourceStrings.bch()
        Me.FolderCreatedByLabel.Size = New System.Drawing.Size(83, 18)
        Me.FolderCreatedByLabel.TabIndex = 2
        Me.FolderCreatedByLabel.Text = ResourceStrings.bbs()
        Me.FolderCreatedByLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FolderModifiedByCombo
        '
        Me.FolderModifiedByCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderModifiedByCombo.Enabled = False
        Me.FolderModifiedByCombo.FormattingEnabled = True
        Me.FolderModifiedByCombo.Location = New System.Drawing.Point(126, 55)
        Me.FolderModifiedByCombo.Name = ResourceStrings.bci()
        Me.FolderModifiedByCombo.Size = New System.Drawing.Size(179, 21)
        Me.FolderModifiedByCombo.TabIndex = 5
        '
        'ImportFolderCreatedByCheck
        '
        Me.ImportFolderCreatedByCheck.AutoSize = True
        Me.ImportFolderCreatedByCheck.Location = New System.Drawing.Point(31, 28)
        Me.ImportFolderCreatedByCheck.Name = ResourceStrings.bcj()
        Me.ImportFolderCreatedByCheck.Size = New System.Drawing.Size(81, 17)
        Me.ImportFolderCreatedByCheck.TabIndex = 0
        Me.ImportFolderCreatedByCheck.Text = ResourceStrings.bck()
        Me.ImportFolderCreatedByCheck.UseVisualStyleBackColor = True
        '
        'FolderCreatedByPanel
        '
        Me.FolderCreatedByPanel.Controls.Add(Me.FolderCreatedByUserCombo)
        Me.FolderCreatedByPanel.Controls.Add(Me.FolderCreatedByTextBox)
        Me.FolderCreatedByPanel.Enabled = False
        Me.FolderCreatedByPanel.Location = New System.Drawing.Point(413, 26)
        Me.FolderCreatedByPanel.Name = ResourceStrings.bcl()
        Me.FolderCreatedByPanel.Size = New System.Drawing.Size(198, 21)
        Me.FolderCreatedByPanel.TabIndex = 3
        '
        'FolderCreatedByUserCombo
        '
        Me.FolderCreatedByUserCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderCreatedByUserCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderCreatedByUserCombo.FormattingEnabled = True
        Me.FolderCreatedByUserCombo.Location = New System.Drawing.Point(0, 0)
        Me.FolderCreatedByUserCombo.Name = ResourceStrings.bcm()
        Me.FolderCreatedByUserCombo.Size = New System.Drawing.Size(198, 21)
        Me.FolderCreatedByUserCombo.TabIndex = 0
        '
        'FolderCreatedByTextBox
        '
        Me.FolderCreatedByTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderCreatedByTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderCreatedByTextBox.Name = ResourceStrings.bcn()
        Me.FolderCreatedByTextBox.Size = New System.Drawing.Size(198, 20)
        Me.FolderCreatedByTextBox.TabIndex = 1
        Me.FolderCreatedByTextBox.Visible = False
        '
        'ImportFolderModifiedByCheck
        '
        Me.ImportFolderModifiedByCheck.AutoSize = True
        Me.ImportFolderModifiedByCheck.Location = New System.Drawing.Point(31, 57)
        Me.ImportFolderModifiedByCheck.Name = ResourceStrings.bco()
        Me.ImportFolderModifiedByCheck.Size = New System.Drawing.Size(84, 17)
        Me.ImportFolderModifiedByCheck.TabIndex = 4
        Me.ImportFolderModifiedByCheck.Text = ResourceStrings.bcp()
        Me.ImportFolderModifiedByCheck.UseVisualStyleBackColor = True
        '
        'FolderModifiedByPanel
        '
        Me.FolderModifiedByPanel.Controls.Add(Me.FolderModifiedByUserCombo)
        Me.FolderModifiedByPanel.Controls.Add(Me.FolderModifiedByTextBox)
        Me.FolderModifiedByPanel.Enabled = False
        Me.FolderModifiedByPanel.Location = New System.Drawing.Point(413, 55)
        Me.FolderModifiedByPanel.Name = ResourceStrings.bcq()
        Me.FolderModifiedByPanel.Size = New System.Drawing.Size(198, 21)
        Me.FolderModifiedByPanel.TabIndex = 7
        '
        'FolderModifiedByUserCombo
        '
        Me.FolderModifiedByUserCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderModifiedByUserCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderModifiedByUserCombo.FormattingEnabled = True
        Me.FolderModifiedByUserCombo.Location = New System.Drawing.Point(0, 0)
        Me.FolderModifiedByUserCombo.Name = ResourceStrings.bcr()
        Me.FolderModifiedByUserCombo.Size = New System.Drawing.Size(198, 21)
        Me.FolderModifiedByUserCombo.TabIndex = 0
        '
        'FolderModifiedByTextBox
        '
        Me.FolderModifiedByTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderModifiedByTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderModifiedByTextBox.Name = ResourceStrings.bcs()
        Me.FolderModifiedByTextBox.Size = New System.Drawing.Size(198, 20)
        Me.FolderModifiedByTextBox.TabIndex = 1
        Me.FolderModifiedByTextBox.Visible = False
        '
        'FolderCreatedByCombo
        '
        Me.FolderCreatedByCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderCreatedByCombo.Enabled = False
        Me.FolderCreatedByCombo.FormattingEnabled = True
        Me.FolderCreatedByCombo.Location = New System.Drawing.Point(125, 26)
        Me.FolderCreatedByCombo.Name = ResourceStrings.bct()
        Me.FolderCreatedByCombo.Size = New System.Drawing.Size(179, 21)
        Me.FolderCreatedByCombo.TabIndex = 1
        '
        'FolderHeadingLabel
        '
        Me.FolderHeadingLabel.AutoSize = True
        Me.FolderHeadingLabel.Font = New System.Drawing.Font(ResourceStrings.bcu(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FolderHeadingLabel.Location = New System.Drawing.Point(3, 0)
        Me.FolderHeadingLabel.Name = ResourceStrings.Σ()
        Me.FolderHeadingLabel.Size = New System.Drawing.Size(123, 13)
        Me.FolderHeadingLabel.TabIndex = 0
        Me.FolderHeadingLabel.Text = ResourceStrings.bcv()
        '
        'FailSafePanel
        '
        Me.FailSafePanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FailSafePanel.Controls.Add(Me.FailSafeGroupBox)
        Me.FailSafePanel.Controls.Add(Me.FailSafeActionCombo)
        Me.FailSafePanel.Controls.Add(lbl_CreatedBy)
        Me.FailSafePanel.Enabled = False
        Me.FailSafePanel.Location = New System.Drawing.Point(3, 202)
        Me.FailSafePanel.Name = ResourceStrings.bcw()
        Me.FailSafePanel.Size = New System.Drawing.Size(625, 52)
        Me.FailSafePanel.TabIndex = 2
        '
        'FailSafeGroupBox
        '
        Me.FailSafeGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.FailSafeGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.FailSafeGroupBox.Name = ResourceStrings.bcx()
        Me.FailSafeGroupBox.Size = New System.Drawing.Size(625, 2)
        Me.FailSafeGroupBox.TabIndex = 2
        Me.FailSafeGroupBox.TabStop = False
        Me.FailSafeGroupBox.Visible = False
        '
        'FailSafeActionCombo
        '
        Me.FailSafeActionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FailSafeActionCombo.FormattingEnabled = True
        Me.FailSafeActionCombo.Items.AddRange(New Object() {ResourceStrings.bcy(), ResourceStrings.bcz()})
        Me.FailSafeActionCombo.Location = New System.Drawing.Point(250, 8)
        Me.FailSafeActionCombo.Name = ResourceStrings.bda()
        Me.FailSafeActionCombo.Size = New System.Drawing.Size(152, 21)
        Me.FailSafeActionCombo.TabIndex = 3
        '
        'FileOptionsPanel
        '
        Me.FileOptionsPanel.Controls.Add(Me.FileModifiedByLabel)
        Me.FileOptionsPanel.Controls.Add(Me.FileCreatedByLabel)
        Me.FileOptionsPanel.Controls.Add(Me.FileModifiedByCombo)
        Me.FileOptionsPanel.Controls.Add(Me.FileCreatedByPanel)
        Me.FileOptionsPanel.Controls.Add(Me.ImportFileModifiedByCheck)
        Me.FileOptionsPanel.Controls.Add(Me.ImportFileCreatedByCheck)
        Me.FileOptionsPanel.Controls.Add(Me.FileModifiedByPanel)
        Me.FileOptionsPanel.Controls.Add(Me.FileCreatedByCombo)
        Me.FileOptionsPanel.Controls.Add(Me.FileHeadingLabel)
        Me.FileOptionsPanel.Location = New System.Drawing.Point(3, 103)
        Me.FileOptionsPanel.Name = ResourceStrings.bdb()
        Me.FileOptionsPanel.Size = New System.Drawing.Size(624, 96)
        Me.FileOptionsPanel.TabIndex = 1
        '
        'FileModifiedByLabel
        '
        Me.FileModifiedByLabel.Location = New System.Drawing.Point(324, 58)
        Me.FileModifiedByLabel.Name = ResourceStrings.bdc()
        Me.FileModifiedByLabel.Size = New System.Drawing.Size(83, 18)
        Me.FileModifiedByLabel.TabIndex = 6
        Me.FileModifiedByLabel.Text = ResourceStrings.bbs()
        Me.FileModifiedByLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FileCreatedByLabel
        '
        Me.FileCreatedByLabel.Location = New System.Drawing.Point(324, 29)
        Me.FileCreatedByLabel.Name = ResourceStrings.bdd()
        Me.FileCreatedByLabel.Size = New System.Drawing.Size(83, 18)
        Me.FileCreatedByLabel.TabIndex = 2
        Me.FileCreatedByLabel.Text = ResourceStrings.bbs()
        Me.FileCreatedByLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FileModifiedByCombo
        '
        Me.FileModifiedByCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileModifiedByCombo.Enabled = False
        Me.FileModifiedByCombo.FormattingEnabled = True
        Me.FileModifiedByCombo.Location = New System.Drawing.Point(125, 55)
        Me.FileModifiedByCombo.Name = ResourceStrings.bde()
        Me.FileModifiedByCombo.Size = New System.Drawing.Size(179, 21)
        Me.FileModifiedByCombo.TabIndex = 5
        '
        'FileCreatedByPanel
        '
        Me.FileCreatedByPanel.Controls.Add(Me.FileCreatedByUserCombo)
        Me.FileCreatedByPanel.Controls.Add(Me.FileCreatedByTextBox)
        Me.FileCreatedByPanel.Enabled = False
        Me.FileCreatedByPanel.Location = New System.Drawing.Point(413, 25)
        Me.FileCreatedByPanel.Name = ResourceStrings.bdf()
        Me.FileCreatedByPanel.Size = New System.Drawing.Size(198, 21)
        Me.FileCreatedByPanel.TabIndex = 3
        '
        'FileCreatedByUserCombo
        '
        Me.FileCreatedByUserCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileCreatedByUserCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileCreatedByUserCombo.FormattingEnabled = True
        Me.FileCreatedByUserCombo.Location = New System.Drawing.Point(0, 0)
        Me.FileCreatedByUserCombo.Name = ResourceStrings.bdg()
        Me.FileCreatedByUserCombo.Size = New System.Drawing.Size(198, 21)
        Me.FileCreatedByUserCombo.TabIndex = 0
        '
        'FileCreatedByTextBox
        '
        Me.FileCreatedByTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileCreatedByTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FileCreatedByTextBox.Name = ResourceStrings.bdh()
        Me.FileCreatedByTextBox.Size = New System.Drawing.Size(198, 20)
        Me.FileCreatedByTextBox.TabIndex = 1
        Me.FileCreatedByTextBox.Visible = False
        '
        'ImportFileModifiedByCheck
        '
        Me.ImportFileModifiedByCheck.AutoSize = True
        Me.ImportFileModifiedByCheck.Location = New System.Drawing.Point(30, 57)
        Me.ImportFileModifiedByCheck.Name = ResourceStrings.bdi()
        Me.ImportFileModifiedByCheck.Size = New System.Drawing.Size(84, 17)
        Me.ImportFileModifiedByCheck.TabIndex = 4
        Me.ImportFileModifiedByCheck.Text = ResourceStrings.bcp()
        Me.ImportFileModifiedByCheck.UseVisualStyleBackColor = True
        '
        'ImportFileCreatedByCheck
        '
        Me.ImportFileCreatedByCheck.AutoSize = True
        Me.ImportFileCreatedByCheck.Location = New System.Drawing.Point(31, 29)
        Me.ImportFileCreatedByCheck.Name = ResourceStrings.bdj()
        Me.ImportFileCreatedByCheck.Size = New System.Drawing.Size(81, 17)
        Me.ImportFileCreatedByCheck.TabIndex = 0
        Me.ImportFileCreatedByCheck.Text = ResourceStrings.bck()
        Me.ImportFileCreatedByCheck.UseVisualStyleBackColor = True
        '
        'FileModifiedByPanel
        '
        Me.FileModifiedByPanel.Controls.Add(Me.FileModifiedByUserCombo)
        Me.FileModifiedByPanel.Controls.Add(Me.FileModifiedByTextBox)
        Me.FileModifiedByPanel.Enabled = False
        Me.FileModifiedByPanel.Location = New System.Drawing.Point(413, 55)
        Me.FileModifiedByPanel.Name = ResourceStrings.bdk()
        Me.FileModifiedByPanel.Size = New System.Drawing.Size(198, 21)
        Me.FileModifiedByPanel.TabIndex = 7
        '
        'FileModifiedByUserCombo
        '
        Me.FileModifiedByUserCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileModifiedByUserCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileModifiedByUserCombo.FormattingEnabled = True
        Me.FileModifiedByUserCombo.Location = New System.Drawing.Point(0, 0)
        Me.FileModifiedByUserCombo.Name = ResourceStrings.bdl()
        Me.FileModifiedByUserCombo.Size = New System.Drawing.Size(198, 21)
        Me.FileModifiedByUserCombo.TabIndex = 0
        '
        'FileModifiedByTextBox
        '
        Me.FileModifiedByTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileModifiedByTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FileModifiedByTextBox.Name = ResourceStrings.bdm()
        Me.FileModifiedByTextBox.Size = New System.Drawing.Size(198, 20)
        Me.FileModifiedByTextBox.TabIndex = 1
        Me.FileModifiedByTextBox.Visible = False
        '
        'FileCreatedByCombo
        '
        Me.FileCreatedByCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileCreatedByCombo.Enabled = False
        Me.FileCreatedByCombo.FormattingEnabled = True
        Me.FileCreatedByCombo.Location = New System.Drawing.Point(125, 25)
        Me.FileCreatedByCombo.Name = ResourceStrings.bdn()
        Me.FileCreatedByCombo.Size = New System.Drawing.Size(179, 21)
        Me.FileCreatedByCombo.TabIndex = 1
        '
        'FileHeadingLabel
        '
        Me.FileHeadingLabel.AutoSize = True
        Me.FileHeadingLabel.Font = New System.Drawing.Font(ResourceStrings.bcu(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileHeadingLabel.Location = New System.Drawing.Point(3, -1)
        Me.FileHeadingLabel.Name = ResourceStrings.Ο()
        Me.FileHeadingLabel.Size = New System.Drawing.Size(147, 13)
        Me.FileHeadingLabel.TabIndex = 0
        Me.FileHeadingLabel.Text = ResourceStrings.bdo()
        '
        'SystemUserOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FolderOptionsPanel)
        Me.Controls.Add(Me.FailSafePanel)
        Me.Controls.Add(Me.FileOptionsPanel)
        __n7fc9f99984959c3a45b80cfe(ResourceStrings.bdp())
        Me.Name = ResourceStrings.bbl()
        Me.Size = New System.Drawing.Size(630, 307)
        BYMBGZ(ResourceStrings.bdq())
        Me.FolderOptionsPanel.ResumeLayout(False)
        Me.FolderOptionsPanel.PerformLayout()
        Me.FolderCreatedByPanel.ResumeLayout(False)
        Me.FolderCreatedByPanel.PerformLayout()
        Me.FolderModifiedByPanel.ResumeLayout(False)
        Me.FolderModifiedByPanel.PerformLayout()
        Me.FailSafePanel.ResumeLayout(False)
        Me.FailSafePanel.PerformLayout()
        Me.FileOptionsPanel.ResumeLayout(False)
        Me.FileOptionsPanel.PerformLayout()
        Me.FileCreatedByPanel.ResumeLayout(False)
        Me.FileCreatedByPanel.PerformLayout()
        Me.FileModifiedByPanel.ResumeLayout(False)
        Me.FileModifiedByPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FolderOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderModifiedByLabel As System.Windows.Forms.Label
    Friend WithEvents FolderCreatedByLabel As System.Windows.Forms.Label
    Friend WithEvents FolderModifiedByCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ImportFolderCreatedByCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FolderCreatedByPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderCreatedByUserCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FolderCreatedByTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ImportFolderModifiedByCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FolderModifiedByPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderModifiedByUserCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FolderModifiedByTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FolderCreatedByCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FolderHeadingLabel As System.Windows.Forms.Label
    Friend WithEvents FailSafePanel As System.Windows.Forms.Panel
    Friend WithEvents FailSafeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents FailSafeActionCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FileOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents FileModifiedByLabel As System.Windows.Forms.Label
    Friend WithEvents FileCreatedByLabel As System.Windows.Forms.Label
    Friend WithEvents FileModifiedByCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FileCreatedByPanel As System.Windows.Forms.Panel
    Friend WithEvents FileCreatedByUserCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FileCreatedByTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ImportFileModifiedByCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ImportFileCreatedByCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FileModifiedByPanel As System.Windows.Forms.Panel
    Friend WithEvents FileModifiedByUserCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FileModifiedByTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileCreatedByCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FileHeadingLabel As System.Windows.Forms.Label

End Class
End Namespace
