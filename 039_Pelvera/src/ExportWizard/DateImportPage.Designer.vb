Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateImportPage
    Inherits WizardViews.WizardPageBase

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FolderBrowser = New System.Windows.Forms.FolderBrowserDialog
        Me.FolderGroupPanel = New System.Windows.Forms.Panel
        Me.FolderModifiedLabel = New System.Windows.Forms.Label
        Me.FolderCreatedLabel = New System.Windows.Forms.Label
        Me.FolderModifiedOption = New System.Windows.Forms.ComboBox
        Me.FolderCreatedPanel = New System.Windows.Forms.Panel
        Me.FolderCreatedCombo = New System.Windows.Forms.ComboBox
        Me.FolderCreatedText = New System.Windows.Forms.TextBox
        Me.FolderModifiedPanel = New System.Windows.Forms.Panel
        Me.FolderModifiedCombo = New System.Windows.Forms.ComboBox
        Me.FolderModifiedText = New System.Windows.Forms.TextBox
        Me.FolderModifiedCheck = New System.Windows.Forms.CheckBox
        Me.FolderCreatedCheck = New System.Windows.Forms.CheckBox
        Me.FolderCreatedOption = New System.Windows.Forms.ComboBox
        Me.FolderGroupLabel = New System.Windows.Forms.Label
        Me.FileGroupPanel = New System.Windows.Forms.Panel
        Me.FileCreatedLabel = New System.Windows.Forms.Label
        Me.FileModifiedLabel = New System.Windows.Forms.Label
        Me.FileGroupLabel = New System.Windows.Forms.Label
        Me.FileModifiedOption = New System.Windows.Forms.ComboBox
        Me.FileCreatedPanel = New System.Windows.Forms.Panel
        Me.FileCreatedCombo = New System.Windows.Forms.ComboBox
        Me.FileCreatedText = New System.Windows.Forms.TextBox
        Me.FileModifiedPanel = New System.Windows.Forms.Panel
        Me.FileModifiedCombo = New System.Windows.Forms.ComboBox
        Me.FileModifiedText = New System.Windows.Forms.TextBox
        Me.FileModifiedCheck = New System.Windows.Forms.CheckBox
        Me.FileCreatedCheck = New System.Windows.Forms.CheckBox
        Me.FileCreatedOption = New System.Windows.Forms.ComboBox
        Me.DiscussionGroupPanel = New System.Windows.Forms.Panel
        Me.DiscussionLabel = New System.Windows.Forms.Label
        Me.DiscussionGroupLabel = New System.Windows.Forms.Label
        Me.DiscussionCheck = New System.Windows.Forms.CheckBox
        Me.DiscussionOption = New System.Windows.Forms.ComboBox
        Me.DiscussionPanel = New System.Windows.Forms.Panel
        Me.DiscussionCombo = New System.Windows.Forms.ComboBox
        Me.DiscussionText = New System.Windows.Forms.TextBox
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FolderGroupPanel.SuspendLayout()
        Me.FolderCreatedPanel.SuspendLayout()
        Me.FolderModifiedPanel.SuspendLayout()
        Me.FileGroupPanel.SuspendLayout()
        Me.FileCreatedPanel.SuspendLayout()
        Me.FileModifiedPanel.SuspendLayout()
        Me.DiscussionGroupPanel.SuspendLayout()
        Me.DiscussionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FolderGroupPanel
        '
        Me.FolderGroupPanel.Controls.Add(Me.FolderModifiedLabel)
        Me.FolderGroupPanel.Controls.Add(Me.FolderCreatedLabel)
        Me.FolderGroupPanel.Controls.Add(Me.FolderModifiedOption)
        Me.FolderGroupPanel.Controls.Add(Me.FolderCreatedPanel)
        Me.FolderGroupPanel.Controls.Add(Me.FolderModifiedPanel)
        Me.FolderGroupPanel.Controls.Add(Me.FolderModifiedCheck)
        Me.FolderGroupPanel.Controls.Add(Me.FolderCreatedCheck)
        Me.FolderGroupPanel.Controls.Add(Me.FolderCreatedOption)
        Me.FolderGroupPanel.Controls.Add(Me.FolderGroupLabel)
        Me.FolderGroupPanel.Location = New System.Drawing.Point(3, 3)
        Me.FolderGroupPanel.Name = "FolderGroupPanel"
        Me.FolderGroupPanel.Size = New System.Drawing.Size(624, 100)
        Me.FolderGroupPanel.TabIndex = 53
        '
        'FolderModifiedLabel
        '
        Me.FolderModifiedLabel.Location = New System.Drawing.Point(319, 61)
        Me.FolderModifiedLabel.Name = "FolderModifiedLabel"
        Me.FolderModifiedLabel.Size = New System.Drawing.Size(83, 18)
        Me.FolderModifiedLabel.TabIndex = 54
        Me.FolderModifiedLabel.Text = "label"
        Me.FolderModifiedLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FolderCreatedLabel
        '
        Me.FolderCreatedLabel.Location = New System.Drawing.Point(320, 30)
        Me.FolderCreatedLabel.Name = "FolderCreatedLabel"
        Me.FolderCreatedLabel.Size = New System.Drawing.Size(83, 18)
        Me.FolderCreatedLabel.TabIndex = 53
        Me.FolderCreatedLabel.Text = "label"
        Me.FolderCreatedLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FolderModifiedOption
        '
        Me.FolderModifiedOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderModifiedOption.Enabled = False
        Me.FolderModifiedOption.FormattingEnabled = True
        Me.FolderModifiedOption.Location = New System.Drawing.Point(123, 57)
        Me.FolderModifiedOption.Name = "FolderModifiedOption"
        Me.FolderModifiedOption.Size = New System.Drawing.Size(182, 21)
        Me.FolderModifiedOption.TabIndex = 46
        '
        'FolderCreatedPanel
        '
        Me.FolderCreatedPanel.Controls.Add(Me.FolderCreatedCombo)
        Me.FolderCreatedPanel.Controls.Add(Me.FolderCreatedText)
        Me.FolderCreatedPanel.Enabled = False
        Me.FolderCreatedPanel.Location = New System.Drawing.Point(403, 28)
        Me.FolderCreatedPanel.Name = "FolderCreatedPanel"
        Me.FolderCreatedPanel.Size = New System.Drawing.Size(198, 21)
        Me.FolderCreatedPanel.TabIndex = 44
        '
        'FolderCreatedCombo
        '
        Me.FolderCreatedCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderCreatedCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderCreatedCombo.FormattingEnabled = True
        Me.FolderCreatedCombo.Location = New System.Drawing.Point(0, 0)
        Me.FolderCreatedCombo.Name = "FolderCreatedCombo"
        Me.FolderCreatedCombo.Size = New System.Drawing.Size(198, 21)
        Me.FolderCreatedCombo.TabIndex = 0
        '
        'FolderCreatedText
        '
        Me.FolderCreatedText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderCreatedText.Location = New System.Drawing.Point(0, 0)
        Me.FolderCreatedText.Name = "FolderCreatedText"
        Me.FolderCreatedText.Size = New System.Drawing.Size(198, 20)
        Me.FolderCreatedText.TabIndex = 1
        Me.FolderCreatedText.Visible = False
        '
        'FolderModifiedPanel
        '
        Me.FolderModifiedPanel.Controls.Add(Me.FolderModifiedCombo)
        Me.FolderModifiedPanel.Controls.Add(Me.FolderModifiedText)
        Me.FolderModifiedPanel.Enabled = False
        Me.FolderModifiedPanel.Location = New System.Drawing.Point(403, 59)
        Me.FolderModifiedPanel.Name = "FolderModifiedPanel"
        Me.FolderModifiedPanel.Size = New System.Drawing.Size(198, 21)
        Me.FolderModifiedPanel.TabIndex = 47
        '
        'FolderModifiedCombo
        '
        Me.FolderModifiedCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderModifiedCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderModifiedCombo.FormattingEnabled = True
        Me.FolderModifiedCombo.Location = New System.Drawing.Point(0, 0)
        Me.FolderModifiedCombo.Name = "FolderModifiedCombo"
        Me.FolderModifiedCombo.Size = New System.Drawing.Size(198, 21)
        Me.FolderModifiedCombo.TabIndex = 0
        '
        'FolderModifiedText
        '
        Me.FolderModifiedText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderModifiedText.Location = New System.Drawing.Point(0, 0)
        Me.FolderModifiedText.Name = "FolderModifiedText"
        Me.FolderModifiedText.Size = New System.Drawing.Size(198, 20)
        Me.FolderModifiedText.TabIndex = 1
        Me.FolderModifiedText.Visible = False
        '
        'FolderModifiedCheck
        '
        Me.FolderModifiedCheck.AutoSize = True
        Me.FolderModifiedCheck.Location = New System.Drawing.Point(28, 59)
        Me.FolderModifiedCheck.Name = "FolderModifiedCheck"
        Me.FolderModifiedCheck.Size = New System.Drawing.Size(95, 17)
        Me.FolderModifiedCheck.TabIndex = 45
        Me.FolderModifiedCheck.Text = "CheckBox1"
        Me.FolderModifiedCheck.UseVisualStyleBackColor = True
        '
        'FolderCreatedCheck
        '
        Me.FolderCreatedCheck.AutoSize = True
        Me.FolderCreatedCheck.Location = New System.Drawing.Point(28, 26)
        Me.FolderCreatedCheck.Name = "FolderCreatedCheck"
        Me.FolderCreatedCheck.Size = New System.Drawing.Size(92, 17)
        Me.FolderCreatedCheck.TabIndex = 42
        Me.FolderCreatedCheck.Text = "CheckBox2"
        Me.FolderCreatedCheck.UseVisualStyleBackColor = True
        '
        'FolderCreatedOption
        '
        Me.FolderCreatedOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderCreatedOption.Enabled = False
        Me.FolderCreatedOption.FormattingEnabled = True
        Me.FolderCreatedOption.Location = New System.Drawing.Point(123, 27)
        Me.FolderCreatedOption.Name = "FolderCreatedOption"
        Me.FolderCreatedOption.Size = New System.Drawing.Size(182, 21)
        Me.FolderCreatedOption.TabIndex = 43
        '
        'FolderGroupLabel
        '
        Me.FolderGroupLabel.AutoSize = True
        Me.FolderGroupLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FolderGroupLabel.Location = New System.Drawing.Point(3, 0)
        Me.FolderGroupLabel.Name = "FolderGroupLabel"
        Me.FolderGroupLabel.Size = New System.Drawing.Size(124, 13)
        Me.FolderGroupLabel.TabIndex = 0
        Me.FolderGroupLabel.Text = "SiteCollectionSettings"
        '
        'FileGroupPanel
        '
        Me.FileGroupPanel.Controls.Add(Me.FileCreatedLabel)
        Me.FileGroupPanel.Controls.Add(Me.FileModifiedLabel)
        Me.FileGroupPanel.Controls.Add(Me.FileGroupLabel)
        Me.FileGroupPanel.Controls.Add(Me.FileModifiedOption)
        Me.FileGroupPanel.Controls.Add(Me.FileCreatedPanel)
        Me.FileGroupPanel.Controls.Add(Me.FileModifiedPanel)
        Me.FileGroupPanel.Controls.Add(Me.FileModifiedCheck)
        Me.FileGroupPanel.Controls.Add(Me.FileCreatedCheck)
        Me.FileGroupPanel.Controls.Add(Me.FileCreatedOption)
        Me.FileGroupPanel.Location = New System.Drawing.Point(3, 105)
        Me.FileGroupPanel.Name = "FileGroupPanel"
        Me.FileGroupPanel.Size = New System.Drawing.Size(624, 93)
        Me.FileGroupPanel.TabIndex = 54
        '
        'FileCreatedLabel
        '
        Me.FileCreatedLabel.Location = New System.Drawing.Point(319, 27)
        Me.FileCreatedLabel.Name = "FileCreatedLabel"
        Me.FileCreatedLabel.Size = New System.Drawing.Size(83, 18)
        Me.FileCreatedLabel.TabIndex = 56
        Me.FileCreatedLabel.Text = "label"
        Me.FileCreatedLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FileModifiedLabel
        '
        Me.FileModifiedLabel.Location = New System.Drawing.Point(319, 56)
        Me.FileModifiedLabel.Name = "FileModifiedLabel"
        Me.FileModifiedLabel.Size = New System.Drawing.Size(82, 18)
        Me.FileModifiedLabel.TabIndex = 55
        Me.FileModifiedLabel.Text = "label"
        Me.FileModifiedLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FileGroupLabel
        '
        Me.FileGroupLabel.AutoSize = True
        Me.FileGroupLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileGroupLabel.Location = New System.Drawing.Point(3, 0)
        Me.FileGroupLabel.Name = "FileGroupLabel"
        Me.FileGroupLabel.Size = New System.Drawing.Size(148, 13)
        Me.FileGroupLabel.TabIndex = 48
        Me.FileGroupLabel.Text = "DocumentLibrarySettings"
        '
        'FileModifiedOption
        '
        Me.FileModifiedOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileModifiedOption.Enabled = False
        Me.FileModifiedOption.FormattingEnabled = True
        Me.FileModifiedOption.Location = New System.Drawing.Point(123, 53)
        Me.FileModifiedOption.Name = "FileModifiedOption"
        Me.FileModifiedOption.Size = New System.Drawing.Size(182, 21)
        Me.FileModifiedOption.TabIndex = 46
        '
        'FileCreatedPanel
        '
        Me.FileCreatedPanel.Controls.Add(Me.FileCreatedCombo)
        Me.FileCreatedPanel.Controls.Add(Me.FileCreatedText)
        Me.FileCreatedPanel.Enabled = False
        Me.FileCreatedPanel.Location = New System.Drawing.Point(405, 23)
        Me.FileCreatedPanel.Name = "FileCreatedPanel"
        Me.FileCreatedPanel.Size = New System.Drawing.Size(198, 21)
        Me.FileCreatedPanel.TabIndex = 44
        '
        'FileCreatedCombo
        '
        Me.FileCreatedCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileCreatedCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileCreatedCombo.FormattingEnabled = True
        Me.FileCreatedCombo.Location = New System.Drawing.Point(0, 0)
        Me.FileCreatedCombo.Name = "FileCreatedCombo"
        Me.FileCreatedCombo.Size = New System.Drawing.Size(198, 21)
        Me.FileCreatedCombo.TabIndex = 0
        '
        'FileCreatedText
        '
        Me.FileCreatedText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileCreatedText.Location = New System.Drawing.Point(0, 0)
        Me.FileCreatedText.Name = "FileCreatedText"
        Me.FileCreatedText.Size = New System.Drawing.Size(198, 20)
        Me.FileCreatedText.TabIndex = 1
        Me.FileCreatedText.Visible = False
        '
        'FileModifiedPanel
        '
        Me.FileModifiedPanel.Controls.Add(Me.FileModifiedCombo)
        Me.FileModifiedPanel.Controls.Add(Me.FileModifiedText)
        Me.FileModifiedPanel.Enabled = False
        Me.FileModifiedPanel.Location = New System.Drawing.Point(405, 54)
        Me.FileModifiedPanel.Name = "FileModifiedPanel"
        Me.FileModifiedPanel.Size = New System.Drawing.Size(198, 21)
        Me.FileModifiedPanel.TabIndex = 47
        '
        'FileModifiedCombo
        '
        Me.FileModifiedCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileModifiedCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileModifiedCombo.FormattingEnabled = True
        Me.FileModifiedCombo.Location = New System.Drawing.Point(0, 0)
        Me.FileModifiedCombo.Name = "FileModifiedCombo"
        Me.FileModifiedCombo.Size = New System.Drawing.Size(198, 21)
        Me.FileModifiedCombo.TabIndex = 0
        '
        'FileModifiedText
        '
        Me.FileModifiedText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileModifiedText.Location = New System.Drawing.Point(0, 0)
        Me.FileModifiedText.Name = "FileModifiedText"
        Me.FileModifiedText.Size = New System.Drawing.Size(198, 20)
        Me.FileModifiedText.TabIndex = 1
        Me.FileModifiedText.Visible = False
        '
        'FileModifiedCheck
        '
        Me.FileModifiedCheck.AutoSize = True
        Me.FileModifiedCheck.Location = New System.Drawing.Point(28, 57)
        Me.FileModifiedCheck.Name = "FileModifiedCheck"
        Me.FileModifiedCheck.Size = New System.Drawing.Size(95, 17)
        Me.FileModifiedCheck.TabIndex = 45
        Me.FileModifiedCheck.Text = "CheckBox1"
        Me.FileModifiedCheck.UseVisualStyleBackColor = True
        '
        'FileCreatedCheck
        '
        Me.FileCreatedCheck.AutoSize = True
        Me.FileCreatedCheck.Location = New System.Drawing.Point(28, 26)
        Me.FileCreatedCheck.Name = "FileCreatedCheck"
        Me.FileCreatedCheck.Size = New System.Drawing.Size(92, 17)
        Me.FileCreatedCheck.TabIndex = 42
        Me.FileCreatedCheck.Text = "CheckBox2"
        Me.FileCreatedCheck.UseVisualStyleBackColor = True
        '
        'FileCreatedOption
        '
        Me.FileCreatedOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileCreatedOption.Enabled = False
        Me.FileCreatedOption.FormattingEnabled = True
        Me.FileCreatedOption.Location = New System.Drawing.Point(123, 22)
        Me.FileCreatedOption.Name = "FileCreatedOption"
        Me.FileCreatedOption.Size = New System.Drawing.Size(182, 21)
        Me.FileCreatedOption.TabIndex = 43
        '
        'DiscussionGroupPanel
        '
        Me.DiscussionGroupPanel.Controls.Add(Me.DiscussionLabel)
        Me.DiscussionGroupPanel.Controls.Add(Me.DiscussionGroupLabel)
        Me.DiscussionGroupPanel.Controls.Add(Me.DiscussionCheck)
        Me.DiscussionGroupPanel.Controls.Add(Me.DiscussionOption)
        Me.DiscussionGroupPanel.Controls.Add(Me.DiscussionPanel)
        Me.DiscussionGroupPanel.Location = New System.Drawing.Point(3, 204)
        Me.DiscussionGroupPanel.Name = "DiscussionGroupPanel"
        Me.DiscussionGroupPanel.Size = New System.Drawing.Size(624, 66)
        Me.DiscussionGroupPanel.TabIndex = 55
        '
        'DiscussionLabel
        '
        Me.DiscussionLabel.Location = New System.Drawing.Point(319, 31)
        Me.DiscussionLabel.Name = "DiscussionLabel"
        Me.DiscussionLabel.Size = New System.Drawing.Size(83, 18)
        Me.DiscussionLabel.TabIndex = 56
        Me.DiscussionLabel.Text = "label"
        Me.DiscussionLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'DiscussionGroupLabel
        '
        Me.DiscussionGroupLabel.AutoSize = True
        Me.DiscussionGroupLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DiscussionGroupLabel.Location = New System.Drawing.Point(3, 0)
        Me.DiscussionGroupLabel.Name = "DiscussionGroupLabel"
        Me.DiscussionGroupLabel.Size = New System.Drawing.Size(210, 13)
        Me.DiscussionGroupLabel.TabIndex = 48
        Me.DiscussionGroupLabel.Text = "DiscussionBoardSettings"
        '
        'DiscussionCheck
        '
        Me.DiscussionCheck.AutoSize = True
        Me.DiscussionCheck.Location = New System.Drawing.Point(27, 30)
        Me.DiscussionCheck.Name = "DiscussionCheck"
        Me.DiscussionCheck.Size = New System.Drawing.Size(93, 17)
        Me.DiscussionCheck.TabIndex = 42
        Me.DiscussionCheck.Text = "CheckBox3"
        Me.DiscussionCheck.UseVisualStyleBackColor = True
        '
        'DiscussionOption
        '
        Me.DiscussionOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DiscussionOption.Enabled = False
        Me.DiscussionOption.FormattingEnabled = True
        Me.DiscussionOption.Location = New System.Drawing.Point(123, 28)
        Me.DiscussionOption.Name = "DiscussionOption"
        Me.DiscussionOption.Size = New System.Drawing.Size(182, 21)
        Me.DiscussionOption.TabIndex = 43
        '
        'DiscussionPanel
        '
        Me.DiscussionPanel.Controls.Add(Me.DiscussionCombo)
        Me.DiscussionPanel.Controls.Add(Me.DiscussionText)
        Me.DiscussionPanel.Enabled = False
        Me.DiscussionPanel.Location = New System.Drawing.Point(403, 28)
        Me.DiscussionPanel.Name = "DiscussionPanel"
        Me.DiscussionPanel.Size = New System.Drawing.Size(198, 21)
        Me.DiscussionPanel.TabIndex = 44
        '
        'DiscussionCombo
        '
        Me.DiscussionCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiscussionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DiscussionCombo.FormattingEnabled = True
        Me.DiscussionCombo.Location = New System.Drawing.Point(0, 0)
        Me.DiscussionCombo.Name = "DiscussionCombo"
        Me.DiscussionCombo.Size = New System.Drawing.Size(198, 21)
        Me.DiscussionCombo.TabIndex = 0
        '
        'DiscussionText
        '
        Me.DiscussionText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiscussionText.Location = New System.Drawing.Point(0, 0)
        Me.DiscussionText.Name = "DiscussionText"
        Me.DiscussionText.Size = New System.Drawing.Size(198, 20)
        Me.DiscussionText.TabIndex = 1
        Me.DiscussionText.Visible = False
        '
        'DateImportPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DiscussionGroupPanel)
        Me.Controls.Add(Me.FolderGroupPanel)
        Me.Controls.Add(Me.FileGroupPanel)
        SetTitle(Strings2.PageTitle())
        Me.Name = "DateImportPage"
        Me.Size = New System.Drawing.Size(630, 307)
        SetDescription(Strings2.PageDescription())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FolderGroupPanel.ResumeLayout(False)
        Me.FolderGroupPanel.PerformLayout()
        Me.FolderCreatedPanel.ResumeLayout(False)
        Me.FolderCreatedPanel.PerformLayout()
        Me.FolderModifiedPanel.ResumeLayout(False)
        Me.FolderModifiedPanel.PerformLayout()
        Me.FileGroupPanel.ResumeLayout(False)
        Me.FileGroupPanel.PerformLayout()
        Me.FileCreatedPanel.ResumeLayout(False)
        Me.FileCreatedPanel.PerformLayout()
        Me.FileModifiedPanel.ResumeLayout(False)
        Me.FileModifiedPanel.PerformLayout()
        Me.DiscussionGroupPanel.ResumeLayout(False)
        Me.DiscussionGroupPanel.PerformLayout()
        Me.DiscussionPanel.ResumeLayout(False)
        Me.DiscussionPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents FolderGroupPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderModifiedLabel As System.Windows.Forms.Label
    Friend WithEvents FolderCreatedLabel As System.Windows.Forms.Label
    Friend WithEvents FolderModifiedOption As System.Windows.Forms.ComboBox
    Friend WithEvents FolderCreatedPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderCreatedCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FolderCreatedText As System.Windows.Forms.TextBox
    Friend WithEvents FolderModifiedPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderModifiedCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FolderModifiedText As System.Windows.Forms.TextBox
    Friend WithEvents FolderModifiedCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FolderCreatedCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FolderCreatedOption As System.Windows.Forms.ComboBox
    Friend WithEvents FolderGroupLabel As System.Windows.Forms.Label
    Friend WithEvents FileGroupPanel As System.Windows.Forms.Panel
    Friend WithEvents FileCreatedLabel As System.Windows.Forms.Label
    Friend WithEvents FileModifiedLabel As System.Windows.Forms.Label
    Friend WithEvents FileGroupLabel As System.Windows.Forms.Label
    Friend WithEvents FileModifiedOption As System.Windows.Forms.ComboBox
    Friend WithEvents FileCreatedPanel As System.Windows.Forms.Panel
    Friend WithEvents FileCreatedCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FileCreatedText As System.Windows.Forms.TextBox
    Friend WithEvents FileModifiedPanel As System.Windows.Forms.Panel
    Friend WithEvents FileModifiedCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FileModifiedText As System.Windows.Forms.TextBox
    Friend WithEvents FileModifiedCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FileCreatedCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FileCreatedOption As System.Windows.Forms.ComboBox
    Friend WithEvents DiscussionGroupPanel As System.Windows.Forms.Panel
    Friend WithEvents DiscussionLabel As System.Windows.Forms.Label
    Friend WithEvents DiscussionGroupLabel As System.Windows.Forms.Label
    Friend WithEvents DiscussionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DiscussionOption As System.Windows.Forms.ComboBox
    Friend WithEvents DiscussionPanel As System.Windows.Forms.Panel
    Friend WithEvents DiscussionCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DiscussionText As System.Windows.Forms.TextBox

End Class
End Namespace
