Namespace App.Export.Ui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContentTypePage
    Inherits WizardFramework.WizardPageBase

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

    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FolderBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.FolderLabel = New System.Windows.Forms.Label()
        Me.FolderSpecificRadio = New System.Windows.Forms.RadioButton()
        Me.FolderAnyRadio = New System.Windows.Forms.RadioButton()
        Me.FolderValuePanel = New System.Windows.Forms.Panel()
        Me.FolderNameCombo = New System.Windows.Forms.ComboBox()
        Me.FolderNameTextBox = New System.Windows.Forms.TextBox()
        Me.FolderModeCombo = New System.Windows.Forms.ComboBox()
        Me.FolderHeaderLabel = New System.Windows.Forms.Label()
        Me.FilePanel = New System.Windows.Forms.Panel()
        Me.FileValueLabel = New System.Windows.Forms.Label()
        Me.FileSpecificRadio = New System.Windows.Forms.RadioButton()
        Me.FileAnyRadio = New System.Windows.Forms.RadioButton()
        Me.FileHeaderLabel = New System.Windows.Forms.Label()
        Me.FileValuePanel = New System.Windows.Forms.Panel()
        Me.FileNameCombo = New System.Windows.Forms.ComboBox()
        Me.FileNameTextBox = New System.Windows.Forms.TextBox()
        Me.FileModeCombo = New System.Windows.Forms.ComboBox()
        Me.TopPanel.SuspendLayout()
        Me.FolderValuePanel.SuspendLayout()
        Me.FilePanel.SuspendLayout()
        Me.FileValuePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.FolderLabel)
        Me.TopPanel.Controls.Add(Me.FolderSpecificRadio)
        Me.TopPanel.Controls.Add(Me.FolderAnyRadio)
        Me.TopPanel.Controls.Add(Me.FolderValuePanel)
        Me.TopPanel.Controls.Add(Me.FolderModeCombo)
        Me.TopPanel.Controls.Add(Me.FolderHeaderLabel)
        Me.TopPanel.Location = New System.Drawing.Point(3, 3)
        Me.TopPanel.Name = ResourceStrings.bcf()
        Me.TopPanel.Size = New System.Drawing.Size(596, 129)
        Me.TopPanel.TabIndex = 0
        '
        'FolderLabel
        '
        Me.FolderLabel.Location = New System.Drawing.Point(61, 88)
        Me.FolderLabel.Name = ResourceStrings.byw()
        Me.FolderLabel.Size = New System.Drawing.Size(160, 18)
        Me.FolderLabel.TabIndex = 3
        Me.FolderLabel.Text = ResourceStrings.byp()
        Me.FolderLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FolderSpecificRadio
        '
        Me.FolderSpecificRadio.AutoSize = True
        Me.FolderSpecificRadio.Location = New System.Drawing.Point(44, 59)
        Me.FolderSpecificRadio.Name = ResourceStrings.byx()
        Me.FolderSpecificRadio.Size = New System.Drawing.Size(170, 17)
        Me.FolderSpecificRadio.TabIndex = 1
        Me.FolderSpecificRadio.Text = ResourceStrings.byy()
        Me.FolderSpecificRadio.UseVisualStyleBackColor = True
        '
        'FolderAnyRadio
        '
        Me.FolderAnyRadio.AutoSize = True
        Me.FolderAnyRadio.Checked = True
        Me.FolderAnyRadio.Location = New System.Drawing.Point(44, 27)
        Me.FolderAnyRadio.Name = ResourceStrings.byz()
        Me.FolderAnyRadio.Size = New System.Drawing.Size(265, 17)
        Me.FolderAnyRadio.TabIndex = 0
        Me.FolderAnyRadio.TabStop = True
        Me.FolderAnyRadio.Text = ResourceStrings.bza()
        Me.FolderAnyRadio.UseVisualStyleBackColor = True
        '
        'FolderValuePanel
        '
        Me.FolderValuePanel.Controls.Add(Me.FolderNameCombo)
        Me.FolderValuePanel.Controls.Add(Me.FolderNameTextBox)
        Me.FolderValuePanel.Enabled = False
        Me.FolderValuePanel.Location = New System.Drawing.Point(235, 85)
        Me.FolderValuePanel.Name = ResourceStrings.bzb()
        Me.FolderValuePanel.Size = New System.Drawing.Size(296, 21)
        Me.FolderValuePanel.TabIndex = 44
        '
        'FolderNameCombo
        '
        Me.FolderNameCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderNameCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderNameCombo.FormattingEnabled = True
        Me.FolderNameCombo.Location = New System.Drawing.Point(0, 0)
        Me.FolderNameCombo.Name = ResourceStrings.bzc()
        Me.FolderNameCombo.Size = New System.Drawing.Size(296, 21)
        Me.FolderNameCombo.TabIndex = 0
        '
        'FolderNameTextBox
        '
        Me.FolderNameTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderNameTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderNameTextBox.Name = ResourceStrings.bzd()
        Me.FolderNameTextBox.Size = New System.Drawing.Size(296, 20)
        Me.FolderNameTextBox.TabIndex = 1
        Me.FolderNameTextBox.Visible = False
        '
        'FolderModeCombo
        '
        Me.FolderModeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderModeCombo.Enabled = False
        Me.FolderModeCombo.FormattingEnabled = True
        Me.FolderModeCombo.Location = New System.Drawing.Point(235, 58)
        Me.FolderModeCombo.Name = ResourceStrings.bze()
        Me.FolderModeCombo.Size = New System.Drawing.Size(296, 21)
        Me.FolderModeCombo.TabIndex = 2
        '
        'FolderHeaderLabel
        '
        Me.FolderHeaderLabel.AutoSize = True
        Me.FolderHeaderLabel.Font = New System.Drawing.Font(ResourceStrings.bcu(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FolderHeaderLabel.Location = New System.Drawing.Point(3, 0)
        Me.FolderHeaderLabel.Name = ResourceStrings.Ο()
        Me.FolderHeaderLabel.Size = New System.Drawing.Size(167, 13)
        Me.FolderHeaderLabel.TabIndex = 0
        Me.FolderHeaderLabel.Text = ResourceStrings.bzf()
        '
        'FilePanel
        '
        Me.FilePanel.Controls.Add(Me.FileValueLabel)
        Me.FilePanel.Controls.Add(Me.FileSpecificRadio)
        Me.FilePanel.Controls.Add(Me.FileAnyRadio)
        Me.FilePanel.Controls.Add(Me.FileHeaderLabel)
        Me.FilePanel.Controls.Add(Me.FileValuePanel)
        Me.FilePanel.Controls.Add(Me.FileModeCombo)
        Me.FilePanel.Location = New System.Drawing.Point(3, 138)
        Me.FilePanel.Name = ResourceStrings.bdb()
        Me.FilePanel.Size = New System.Drawing.Size(596, 126)
        Me.FilePanel.TabIndex = 1
        '
        'FileValueLabel
        '
        Me.FileValueLabel.Location = New System.Drawing.Point(61, 87)
        Me.FileValueLabel.Name = ResourceStrings.bzg()
        Me.FileValueLabel.Size = New System.Drawing.Size(160, 18)
        Me.FileValueLabel.TabIndex = 4
        Me.FileValueLabel.Text = ResourceStrings.byp()
        Me.FileValueLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FileSpecificRadio
        '
        Me.FileSpecificRadio.AutoSize = True
        Me.FileSpecificRadio.Location = New System.Drawing.Point(44, 57)
        Me.FileSpecificRadio.Name = ResourceStrings.bzh()
        Me.FileSpecificRadio.Size = New System.Drawing.Size(178, 17)
        Me.FileSpecificRadio.TabIndex = 2
        Me.FileSpecificRadio.Text = ResourceStrings.bzi()
        Me.FileSpecificRadio.UseVisualStyleBackColor = True
        '
        'FileAnyRadio
        '
        Me.FileAnyRadio.AutoSize = True
        Me.FileAnyRadio.Checked = True
        Me.FileAnyRadio.Location = New System.Drawing.Point(44, 26)
        Me.FileAnyRadio.Name = ResourceStrings.bzj()
        Me.FileAnyRadio.Size = New System.Drawing.Size(256, 17)
        Me.FileAnyRadio.TabIndex = 1
        Me.FileAnyRadio.TabStop = True
        Me.FileAnyRadio.Text = ResourceStrings.bzk()
        Me.FileAnyRadio.UseVisualStyleBackColor = True
        '
        'FileHeaderLabel
        '
        Me.FileHeaderLabel.AutoSize = True
        Me.FileHeaderLabel.Font = New System.Drawing.Font(ResourceStrings.bcu(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileHeaderLabel.Location = New System.Drawing.Point(3, 0)
        Me.FileHeaderLabel.Name = ResourceStrings.ґ()
        Me.FileHeaderLabel.Size = New System.Drawing.Size(191, 13)
        Me.FileHeaderLabel.TabIndex = 0
        Me.FileHeaderLabel.Text = ResourceStrings.bzl()
        '
        'FileValuePanel
        '
        Me.FileValuePanel.Controls.Add(Me.FileNameCombo)
        Me.FileValuePanel.Controls.Add(Me.FileNameTextBox)
        Me.FileValuePanel.Enabled = False
        Me.FileValuePanel.Location = New System.Drawing.Point(235, 84)
        Me.FileValuePanel.Name = ResourceStrings.bzm()
        Me.FileValuePanel.Size = New System.Drawing.Size(296, 21)
        Me.FileValuePanel.TabIndex = 4
        '
        'FileNameCombo
        '
        Me.FileNameCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileNameCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileNameCombo.FormattingEnabled = True
        Me.FileNameCombo.Location = New System.Drawing.Point(0, 0)
        Me.FileNameCombo.Name = ResourceStrings.bzn()
        Me.FileNameCombo.Size = New System.Drawing.Size(296, 21)
        Me.FileNameCombo.TabIndex = 0
        '
        'FileNameTextBox
        '
        Me.FileNameTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileNameTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FileNameTextBox.Name = ResourceStrings.bzo()
        Me.FileNameTextBox.Size = New System.Drawing.Size(296, 20)
        Me.FileNameTextBox.TabIndex = 1
        Me.FileNameTextBox.Visible = False
        '
        'FileModeCombo
        '
        Me.FileModeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileModeCombo.Enabled = False
        Me.FileModeCombo.FormattingEnabled = True
        Me.FileModeCombo.Location = New System.Drawing.Point(235, 57)
        Me.FileModeCombo.Name = ResourceStrings.bzp()
        Me.FileModeCombo.Size = New System.Drawing.Size(296, 21)
        Me.FileModeCombo.TabIndex = 3
        '
        'ContentTypePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.FilePanel)
        Me.__n7fc9f99984959c3a45b80cfe(ResourceStrings.bzq())
        Me.Font = New System.Drawing.Font(ResourceStrings.bap(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = ResourceStrings.byu()
        Me.Size = New System.Drawing.Size(630, 307)
        Me.BYMBGZ(ResourceStrings.bzr())
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        Me.FolderValuePanel.ResumeLayout(False)
        Me.FolderValuePanel.PerformLayout()
        Me.FilePanel.ResumeLayout(False)
        Me.FilePanel.PerformLayout()
        Me.FileValuePanel.ResumeLayout(False)
        Me.FileValuePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderLabel As System.Windows.Forms.Label
    Friend WithEvents FolderSpecificRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FolderAnyRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FolderValuePanel As System.Windows.Forms.Panel
    Friend WithEvents FolderNameCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FolderNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FolderModeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FolderHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents FilePanel As System.Windows.Forms.Panel
    Friend WithEvents FileValueLabel As System.Windows.Forms.Label
    Friend WithEvents FileSpecificRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FileAnyRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FileHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents FileValuePanel As System.Windows.Forms.Panel
    Friend WithEvents FileNameCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FileNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileModeCombo As System.Windows.Forms.ComboBox
End Class
End Namespace
