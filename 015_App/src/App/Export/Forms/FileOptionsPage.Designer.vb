Imports Pelvera.Windows.Application.UI
Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileOptionsPage
    Inherits WizardPageBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileOptionsPage))
        Me.FileSystemFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.RetainModifiedDateCheckBox = New System.Windows.Forms.CheckBox
        Me.RetainCreatedDateCheckBox = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.MaskPanel = New System.Windows.Forms.Panel
        Me.AlternateFileMaskPictureBox = New System.Windows.Forms.PictureBox
        Me.showAlternateFileNameMaskButton = New System.Windows.Forms.Button
        Me.AlternateFileNameMaskTextBox = New System.Windows.Forms.TextBox
        Me.AlternateFileNameLabel = New System.Windows.Forms.Label
        Me.FileMaskRadioButton = New System.Windows.Forms.RadioButton
        Me.OverwriteRadioButton = New System.Windows.Forms.RadioButton
        Me.DoNotOverwriteRadioButton = New System.Windows.Forms.RadioButton
        Me.BallonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.MaskPanel.SuspendLayout()
        CType(Me.AlternateFileMaskPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RetainModifiedDateCheckBox
        '
        Me.RetainModifiedDateCheckBox.AutoSize = True
        Me.RetainModifiedDateCheckBox.Location = New System.Drawing.Point(34, 84)
        Me.RetainModifiedDateCheckBox.Name = "RetainModifiedDateCheckBox"
        Me.RetainModifiedDateCheckBox.Size = New System.Drawing.Size(125, 17)
        Me.RetainModifiedDateCheckBox.TabIndex = 1
        Me.RetainModifiedDateCheckBox.Text = "Retain modified date"
        Me.RetainModifiedDateCheckBox.UseVisualStyleBackColor = True
        '
        'RetainCreatedDateCheckBox
        '
        Me.RetainCreatedDateCheckBox.AutoSize = True
        Me.RetainCreatedDateCheckBox.Location = New System.Drawing.Point(34, 61)
        Me.RetainCreatedDateCheckBox.Name = "RetainCreatedDateCheckBox"
        Me.RetainCreatedDateCheckBox.Size = New System.Drawing.Size(122, 17)
        Me.RetainCreatedDateCheckBox.TabIndex = 2
        Me.RetainCreatedDateCheckBox.Text = "Retain created date"
        Me.RetainCreatedDateCheckBox.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.RetainModifiedDateCheckBox)
        Me.Panel1.Controls.Add(Me.RetainCreatedDateCheckBox)
        Me.Panel1.Location = New System.Drawing.Point(0, 177)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(605, 153)
        Me.Panel1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(20, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(550, 44)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.MaskPanel)
        Me.Panel2.Controls.Add(Me.FileMaskRadioButton)
        Me.Panel2.Controls.Add(Me.OverwriteRadioButton)
        Me.Panel2.Controls.Add(Me.DoNotOverwriteRadioButton)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(605, 132)
        Me.Panel2.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(20, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(361, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "With the same name"
        '
        'MaskPanel
        '
        Me.MaskPanel.Controls.Add(Me.AlternateFileMaskPictureBox)
        Me.MaskPanel.Controls.Add(Me.showAlternateFileNameMaskButton)
        Me.MaskPanel.Controls.Add(Me.AlternateFileNameMaskTextBox)
        Me.MaskPanel.Controls.Add(Me.AlternateFileNameLabel)
        Me.MaskPanel.Location = New System.Drawing.Point(64, 90)
        Me.MaskPanel.Name = "MaskPanel"
        Me.MaskPanel.Size = New System.Drawing.Size(479, 30)
        Me.MaskPanel.TabIndex = 4
        '
        'AlternateFileMaskPictureBox
        '
        Me.AlternateFileMaskPictureBox.Location = New System.Drawing.Point(445, 5)
        Me.AlternateFileMaskPictureBox.Name = "AlternateFileMaskPictureBox"
        Me.AlternateFileMaskPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.AlternateFileMaskPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.AlternateFileMaskPictureBox.TabIndex = 96
        Me.AlternateFileMaskPictureBox.TabStop = False
        Me.BallonToolTip.SetToolTip(Me.AlternateFileMaskPictureBox, "You can rename the file by using a combination of static text and macros. Click e" & _
                "llipsis to insert macros.")
        '
        'showAlternateFileNameMaskButton
        '
        Me.showAlternateFileNameMaskButton.Location = New System.Drawing.Point(406, 2)
        Me.showAlternateFileNameMaskButton.Name = "showAlternateFileNameMaskButton"
        Me.showAlternateFileNameMaskButton.Size = New System.Drawing.Size(33, 23)
        Me.showAlternateFileNameMaskButton.TabIndex = 4
        Me.showAlternateFileNameMaskButton.Text = "..."
        Me.showAlternateFileNameMaskButton.UseVisualStyleBackColor = True
        '
        'AlternateFileNameMaskTextBox
        '
        Me.AlternateFileNameMaskTextBox.Location = New System.Drawing.Point(157, 3)
        Me.AlternateFileNameMaskTextBox.Name = "AlternateFileNameMaskTextBox"
        Me.AlternateFileNameMaskTextBox.Size = New System.Drawing.Size(242, 21)
        Me.AlternateFileNameMaskTextBox.TabIndex = 3
        Me.AlternateFileNameMaskTextBox.Text = "%i%"
        '
        'AlternateFileNameLabel
        '
        Me.AlternateFileNameLabel.AutoSize = True
        Me.AlternateFileNameLabel.Location = New System.Drawing.Point(16, 6)
        Me.AlternateFileNameLabel.Name = "AlternateFileNameLabel"
        Me.AlternateFileNameLabel.Size = New System.Drawing.Size(132, 13)
        Me.AlternateFileNameLabel.TabIndex = 2
        Me.AlternateFileNameLabel.Text = "Enter alternate file name"
        '
        'FileMaskRadioButton
        '
        Me.FileMaskRadioButton.AutoSize = True
        Me.FileMaskRadioButton.Location = New System.Drawing.Point(34, 72)
        Me.FileMaskRadioButton.Name = "FileMaskRadioButton"
        Me.FileMaskRadioButton.Size = New System.Drawing.Size(329, 17)
        Me.FileMaskRadioButton.TabIndex = 3
        Me.FileMaskRadioButton.Text = "Rename if the file has the same name by using a below mask :"
        Me.FileMaskRadioButton.UseVisualStyleBackColor = True
        '
        'OverwriteRadioButton
        '
        Me.OverwriteRadioButton.AutoSize = True
        Me.OverwriteRadioButton.Location = New System.Drawing.Point(35, 47)
        Me.OverwriteRadioButton.Name = "OverwriteRadioButton"
        Me.OverwriteRadioButton.Size = New System.Drawing.Size(149, 17)
        Me.OverwriteRadioButton.TabIndex = 2
        Me.OverwriteRadioButton.Text = "Overwrite existing file"
        Me.OverwriteRadioButton.UseVisualStyleBackColor = True
        '
        'DoNotOverwriteRadioButton
        '
        Me.DoNotOverwriteRadioButton.AutoSize = True
        Me.DoNotOverwriteRadioButton.Checked = True
        Me.DoNotOverwriteRadioButton.Location = New System.Drawing.Point(35, 22)
        Me.DoNotOverwriteRadioButton.Name = "DoNotOverwriteRadioButton"
        Me.DoNotOverwriteRadioButton.Size = New System.Drawing.Size(182, 17)
        Me.DoNotOverwriteRadioButton.TabIndex = 1
        Me.DoNotOverwriteRadioButton.TabStop = True
        Me.DoNotOverwriteRadioButton.Text = "Do not overwrite existing file"
        Me.DoNotOverwriteRadioButton.UseVisualStyleBackColor = True
        '
        'BallonToolTip
        '
        Me.BallonToolTip.AutoPopDelay = 10000
        Me.BallonToolTip.InitialDelay = 500
        Me.BallonToolTip.IsBalloon = True
        Me.BallonToolTip.ReshowDelay = 500
        Me.BallonToolTip.ShowAlways = True
        Me.BallonToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.BallonToolTip.ToolTipTitle = "Help"
        '
        'FileOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.ErrorState = "None"
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FileOptionsPage"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Size = New System.Drawing.Size(605, 395)
        Me.TitleBar = "File > Options"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.MaskPanel.ResumeLayout(False)
        Me.MaskPanel.PerformLayout()
        CType(Me.AlternateFileMaskPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FileSystemFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents RetainModifiedDateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RetainCreatedDateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MaskPanel As System.Windows.Forms.Panel
    Friend WithEvents showAlternateFileNameMaskButton As System.Windows.Forms.Button
    Friend WithEvents AlternateFileNameMaskTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AlternateFileNameLabel As System.Windows.Forms.Label
    Friend WithEvents FileMaskRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OverwriteRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DoNotOverwriteRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents BallonToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents AlternateFileMaskPictureBox As System.Windows.Forms.PictureBox
End Class
End Namespace
