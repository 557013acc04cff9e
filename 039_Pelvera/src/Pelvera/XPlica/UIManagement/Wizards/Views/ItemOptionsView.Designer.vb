Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ItemOptionsView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ItemOptionsView))
        Me.Panel = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.UniqueColumnValuesPanel = New System.Windows.Forms.Panel()
        Me.refLabel = New System.Windows.Forms.Label()
        Me.cmbReferenceTemplates = New System.Windows.Forms.ComboBox()
        Me.btnManageTemplates = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.OverwriteItemRadioButton = New System.Windows.Forms.RadioButton()
        Me.SkipItemRadioButton = New System.Windows.Forms.RadioButton()
        Me.CreateNewVersionRadioButton = New System.Windows.Forms.RadioButton()
        Me.AttachmentPanel = New System.Windows.Forms.Panel()
        Me.AlternateFileNameTagPictureBox = New System.Windows.Forms.PictureBox()
        Me.AlternateFileMaskButton = New System.Windows.Forms.Button()
        Me.AlternateFileMaskTextBox = New System.Windows.Forms.TextBox()
        Me.AlternateFileNameLabel = New System.Windows.Forms.Label()
        Me.MigrateFromSourceRadioButton = New System.Windows.Forms.RadioButton()
        Me.DonotMigrateRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.UpdateRadioButton = New System.Windows.Forms.RadioButton()
        Me.CreateNewRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BalloonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ReferenceTemplateInfo = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel.SuspendLayout()
        Me.UniqueColumnValuesPanel.SuspendLayout()
        Me.AttachmentPanel.SuspendLayout()
        CType(Me.AlternateFileNameTagPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel
        '
        Me.Panel.Controls.Add(Me.Label2)
        Me.Panel.Controls.Add(Me.UniqueColumnValuesPanel)
        Me.Panel.Controls.Add(Me.GroupBox3)
        Me.Panel.Controls.Add(Me.GroupBox2)
        Me.Panel.Controls.Add(Me.GroupBox1)
        Me.Panel.Controls.Add(Me.OverwriteItemRadioButton)
        Me.Panel.Controls.Add(Me.SkipItemRadioButton)
        Me.Panel.Controls.Add(Me.CreateNewVersionRadioButton)
        Me.Panel.Controls.Add(Me.AttachmentPanel)
        Me.Panel.Controls.Add(Me.UpdateRadioButton)
        Me.Panel.Controls.Add(Me.CreateNewRadioButton)
        Me.Panel.Controls.Add(Me.Label1)
        Me.Panel.Location = New System.Drawing.Point(0, 0)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(694, 322)
        Me.Panel.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 125)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(674, 42)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'UniqueColumnValuesPanel
        '
        Me.UniqueColumnValuesPanel.Controls.Add(Me.refLabel)
        Me.UniqueColumnValuesPanel.Controls.Add(Me.cmbReferenceTemplates)
        Me.UniqueColumnValuesPanel.Controls.Add(Me.btnManageTemplates)
        Me.UniqueColumnValuesPanel.Location = New System.Drawing.Point(428, 52)
        Me.UniqueColumnValuesPanel.Name = "UniqueColumnValuesPanel"
        Me.UniqueColumnValuesPanel.Size = New System.Drawing.Size(263, 57)
        Me.UniqueColumnValuesPanel.TabIndex = 41
        '
        'refLabel
        '
        Me.refLabel.AutoSize = True
        Me.refLabel.Location = New System.Drawing.Point(2, 9)
        Me.refLabel.Name = "refLabel"
        Me.refLabel.Size = New System.Drawing.Size(114, 26)
        Me.refLabel.TabIndex = 8
        Me.refLabel.Text = "Use column value from settings"
        '
        'cmbReferenceTemplates
        '
        Me.cmbReferenceTemplates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReferenceTemplates.FormattingEnabled = True
        Me.cmbReferenceTemplates.Location = New System.Drawing.Point(122, 9)
        Me.cmbReferenceTemplates.Name = "cmbReferenceTemplates"
        Me.cmbReferenceTemplates.Size = New System.Drawing.Size(107, 21)
        Me.cmbReferenceTemplates.TabIndex = 3
        '
        'btnManageTemplates
        '
        Me.btnManageTemplates.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnManageTemplates.Location = New System.Drawing.Point(234, 8)
        Me.btnManageTemplates.Name = "btnManageTemplates"
        Me.btnManageTemplates.Size = New System.Drawing.Size(28, 23)
        Me.btnManageTemplates.TabIndex = 4
        Me.btnManageTemplates.Text = "..."
        Me.btnManageTemplates.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(388, 116)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(35, 2)
        Me.GroupBox3.TabIndex = 17
        Me.GroupBox3.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(422, 39)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(2, 81)
        Me.GroupBox2.TabIndex = 16
        Me.GroupBox2.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(389, 44)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(35, 2)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        '
        'OverwriteItemRadioButton
        '
        Me.OverwriteItemRadioButton.AutoSize = True
        Me.OverwriteItemRadioButton.Location = New System.Drawing.Point(13, 47)
        Me.OverwriteItemRadioButton.Name = "OverwriteItemRadioButton"
        Me.OverwriteItemRadioButton.Size = New System.Drawing.Size(297, 17)
        Me.OverwriteItemRadioButton.TabIndex = 0
        Me.OverwriteItemRadioButton.Text = "Update existing document or item and lose current version."
        Me.OverwriteItemRadioButton.UseVisualStyleBackColor = True
        '
        'SkipItemRadioButton
        '
        Me.SkipItemRadioButton.AutoSize = True
        Me.SkipItemRadioButton.Location = New System.Drawing.Point(13, 71)
        Me.SkipItemRadioButton.Name = "SkipItemRadioButton"
        Me.SkipItemRadioButton.Size = New System.Drawing.Size(226, 17)
        Me.SkipItemRadioButton.TabIndex = 2
        Me.SkipItemRadioButton.Text = "Skip this document or item if it exists."
        Me.SkipItemRadioButton.UseVisualStyleBackColor = True
        '
        'CreateNewVersionRadioButton
        '
        Me.CreateNewVersionRadioButton.AutoSize = True
        Me.CreateNewVersionRadioButton.Location = New System.Drawing.Point(13, 94)
        Me.CreateNewVersionRadioButton.Name = "CreateNewVersionRadioButton"
        Me.CreateNewVersionRadioButton.Size = New System.Drawing.Size(402, 17)
        Me.CreateNewVersionRadioButton.TabIndex = 1
        Me.CreateNewVersionRadioButton.Text = "Update existing document or item and create a new version from the migrated conte" & _
    "nt."
        Me.CreateNewVersionRadioButton.UseVisualStyleBackColor = True
        '
        'AttachmentPanel
        '
        Me.AttachmentPanel.Controls.Add(Me.AlternateFileNameTagPictureBox)
        Me.AttachmentPanel.Controls.Add(Me.AlternateFileMaskButton)
        Me.AttachmentPanel.Controls.Add(Me.AlternateFileMaskTextBox)
        Me.AttachmentPanel.Controls.Add(Me.AlternateFileNameLabel)
        Me.AttachmentPanel.Controls.Add(Me.MigrateFromSourceRadioButton)
        Me.AttachmentPanel.Controls.Add(Me.DonotMigrateRadioButton)
        Me.AttachmentPanel.Controls.Add(Me.Label3)
        Me.AttachmentPanel.Location = New System.Drawing.Point(0, 180)
        Me.AttachmentPanel.Name = "AttachmentPanel"
        Me.AttachmentPanel.Size = New System.Drawing.Size(688, 76)
        Me.AttachmentPanel.TabIndex = 6
        '
        'AlternateFileNameTagPictureBox
        '
        Me.AlternateFileNameTagPictureBox.Location = New System.Drawing.Point(543, 23)
        Me.AlternateFileNameTagPictureBox.Name = "AlternateFileNameTagPictureBox"
        Me.AlternateFileNameTagPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.AlternateFileNameTagPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.AlternateFileNameTagPictureBox.TabIndex = 39
        Me.AlternateFileNameTagPictureBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.AlternateFileNameTagPictureBox, "%SOURCE_SITE% - Source Web Path, %DESTINATION_SITE% - Destination Web Path, %SCHE" & _
        "DULE_NAME% - Schedule Name, %TICKS% - For Current Date and Time Parameters: dd/M" & _
        "/yyyy hh:mm:ss tt, %VERSION% - For US Version History: V1.0")
        '
        'AlternateFileMaskButton
        '
        Me.AlternateFileMaskButton.Location = New System.Drawing.Point(510, 20)
        Me.AlternateFileMaskButton.Name = "AlternateFileMaskButton"
        Me.AlternateFileMaskButton.Size = New System.Drawing.Size(27, 23)
        Me.AlternateFileMaskButton.TabIndex = 7
        Me.AlternateFileMaskButton.Text = "..."
        Me.AlternateFileMaskButton.UseVisualStyleBackColor = True
        '
        'AlternateFileMaskTextBox
        '
        Me.AlternateFileMaskTextBox.Location = New System.Drawing.Point(303, 22)
        Me.AlternateFileMaskTextBox.Name = "AlternateFileMaskTextBox"
        Me.AlternateFileMaskTextBox.Size = New System.Drawing.Size(201, 20)
        Me.AlternateFileMaskTextBox.TabIndex = 6
        '
        'AlternateFileNameLabel
        '
        Me.AlternateFileNameLabel.AutoSize = True
        Me.AlternateFileNameLabel.Location = New System.Drawing.Point(158, 25)
        Me.AlternateFileNameLabel.Name = "AlternateFileNameLabel"
        Me.AlternateFileNameLabel.Size = New System.Drawing.Size(139, 13)
        Me.AlternateFileNameLabel.TabIndex = 5
        Me.AlternateFileNameLabel.Text = "Use this file name for each file:"
        '
        'MigrateFromSourceRadioButton
        '
        Me.MigrateFromSourceRadioButton.AutoSize = True
        Me.MigrateFromSourceRadioButton.Checked = True
        Me.MigrateFromSourceRadioButton.Location = New System.Drawing.Point(13, 23)
        Me.MigrateFromSourceRadioButton.Name = "MigrateFromSourceRadioButton"
        Me.MigrateFromSourceRadioButton.Size = New System.Drawing.Size(138, 17)
        Me.MigrateFromSourceRadioButton.TabIndex = 1
        Me.MigrateFromSourceRadioButton.TabStop = True
        Me.MigrateFromSourceRadioButton.Text = "Use the original file name."
        Me.MigrateFromSourceRadioButton.UseVisualStyleBackColor = True
        '
        'DonotMigrateRadioButton
        '
        Me.DonotMigrateRadioButton.AutoSize = True
        Me.DonotMigrateRadioButton.Location = New System.Drawing.Point(13, 46)
        Me.DonotMigrateRadioButton.Name = "DonotMigrateRadioButton"
        Me.DonotMigrateRadioButton.Size = New System.Drawing.Size(155, 17)
        Me.DonotMigrateRadioButton.TabIndex = 2
        Me.DonotMigrateRadioButton.Text = "Do not import files or items."
        Me.DonotMigrateRadioButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(2, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(373, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Specify the file name to be imported from the Non-SharePoint location. "
        '
        'UpdateRadioButton
        '
        Me.UpdateRadioButton.AutoSize = True
        Me.UpdateRadioButton.Location = New System.Drawing.Point(262, 342)
        Me.UpdateRadioButton.Name = "UpdateRadioButton"
        Me.UpdateRadioButton.Size = New System.Drawing.Size(328, 17)
        Me.UpdateRadioButton.TabIndex = 2
        Me.UpdateRadioButton.Text = "Update the existing document or item and create a minor version."
        Me.UpdateRadioButton.UseVisualStyleBackColor = True
        '
        'CreateNewRadioButton
        '
        Me.CreateNewRadioButton.AutoSize = True
        Me.CreateNewRadioButton.Checked = True
        Me.CreateNewRadioButton.Location = New System.Drawing.Point(13, 24)
        Me.CreateNewRadioButton.Name = "CreateNewRadioButton"
        Me.CreateNewRadioButton.Size = New System.Drawing.Size(150, 17)
        Me.CreateNewRadioButton.TabIndex = 1
        Me.CreateNewRadioButton.TabStop = True
        Me.CreateNewRadioButton.Text = "Create a new document or item."
        Me.CreateNewRadioButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(1, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(250, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "If an item with field values already exists on the target:"
        '
        'BalloonToolTip
        '
        Me.BalloonToolTip.AutoPopDelay = 10000
        Me.BalloonToolTip.InitialDelay = 100
        Me.BalloonToolTip.IsBalloon = True
        Me.BalloonToolTip.ReshowDelay = 100
        Me.BalloonToolTip.ShowAlways = True
        Me.BalloonToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.BalloonToolTip.ToolTipTitle = "Alternate file name tags"
        '
        'ReferenceTemplateInfo
        '
        Me.ReferenceTemplateInfo.AutoPopDelay = 5000
        Me.ReferenceTemplateInfo.InitialDelay = 100
        Me.ReferenceTemplateInfo.IsBalloon = True
        Me.ReferenceTemplateInfo.ReshowDelay = 100
        Me.ReferenceTemplateInfo.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ReferenceTemplateInfo.ToolTipTitle = "Reference Information"
        '
        'ItemOptionsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel)
        Me.Description = "If an item with field values already exists on the target:"
        Me.Name = "ItemOptionsView"
        Me.Size = New System.Drawing.Size(694, 335)
        Me.Title = "Existing Item Update Options"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        Me.UniqueColumnValuesPanel.ResumeLayout(False)
        Me.UniqueColumnValuesPanel.PerformLayout()
        Me.AttachmentPanel.ResumeLayout(False)
        Me.AttachmentPanel.PerformLayout()
        CType(Me.AlternateFileNameTagPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents CreateNewVersionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OverwriteItemRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents UpdateRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CreateNewRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AttachmentPanel As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MigrateFromSourceRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DonotMigrateRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AlternateFileMaskButton As System.Windows.Forms.Button
    Friend WithEvents AlternateFileMaskTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AlternateFileNameLabel As System.Windows.Forms.Label
    Friend WithEvents BalloonToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents AlternateFileNameTagPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents refLabel As System.Windows.Forms.Label
    Friend WithEvents cmbReferenceTemplates As System.Windows.Forms.ComboBox
    Friend WithEvents btnManageTemplates As System.Windows.Forms.Button
    Friend WithEvents SkipItemRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ReferenceTemplateInfo As System.Windows.Forms.ToolTip
    Friend WithEvents UniqueColumnValuesPanel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
End Namespace
