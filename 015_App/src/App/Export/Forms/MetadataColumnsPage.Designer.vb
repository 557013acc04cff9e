Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataColumnsPage
    Inherits WizardViews.WizardPageBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MetadataColumnsPage))
        Me.FileSystemFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.ExportAllColumnsOption = New System.Windows.Forms.RadioButton()
        Me.ColumnSettingsPanel = New System.Windows.Forms.Panel()
        Me.AllColumnsPictureBox = New System.Windows.Forms.PictureBox()
        Me.UserDefinedColumnsPictureBox = New System.Windows.Forms.PictureBox()
        Me.DoNotExportColumnsOption = New System.Windows.Forms.RadioButton()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.SelectedColumnsTextBox = New System.Windows.Forms.TextBox()
        Me.ExportSelectedOption = New System.Windows.Forms.RadioButton()
        Me.ExportAllUserDefinedColumnsOption = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BalloonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ColumnSettingsPanel.SuspendLayout()
        CType(Me.AllColumnsPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserDefinedColumnsPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ExportAllColumnsOption
        '
        Me.ExportAllColumnsOption.AutoSize = True
        Me.ExportAllColumnsOption.Location = New System.Drawing.Point(121, 40)
        Me.ExportAllColumnsOption.Name = (ReportStrings.ªъ())
        Me.ExportAllColumnsOption.Size = New System.Drawing.Size(111, 17)
        Me.ExportAllColumnsOption.TabIndex = 5
        Me.ExportAllColumnsOption.Text = (ReportStrings.Ә())
        Me.ExportAllColumnsOption.UseVisualStyleBackColor = True
        '
        'ColumnSettingsPanel
        '
        Me.ColumnSettingsPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColumnSettingsPanel.Controls.Add(Me.AllColumnsPictureBox)
        Me.ColumnSettingsPanel.Controls.Add(Me.UserDefinedColumnsPictureBox)
        Me.ColumnSettingsPanel.Controls.Add(Me.DoNotExportColumnsOption)
        Me.ColumnSettingsPanel.Controls.Add(Me.DescriptionLabel)
        Me.ColumnSettingsPanel.Controls.Add(Me.SelectedColumnsTextBox)
        Me.ColumnSettingsPanel.Controls.Add(Me.ExportSelectedOption)
        Me.ColumnSettingsPanel.Controls.Add(Me.ExportAllUserDefinedColumnsOption)
        Me.ColumnSettingsPanel.Controls.Add(Me.ExportAllColumnsOption)
        Me.ColumnSettingsPanel.Controls.Add(Me.Label2)
        Me.ColumnSettingsPanel.Location = New System.Drawing.Point(3, 3)
        Me.ColumnSettingsPanel.Name = (ReportStrings.gfr())
        Me.ColumnSettingsPanel.Size = New System.Drawing.Size(624, 301)
        Me.ColumnSettingsPanel.TabIndex = 7
        '
        'AllColumnsPictureBox
        '
        Me.AllColumnsPictureBox.Location = New System.Drawing.Point(238, 41)
        Me.AllColumnsPictureBox.Name = (ReportStrings.ªш())
        Me.AllColumnsPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.AllColumnsPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.AllColumnsPictureBox.TabIndex = 12
        Me.AllColumnsPictureBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.AllColumnsPictureBox, resources.GetString(ReportStrings.gfs()))
        '
        'UserDefinedColumnsPictureBox
        '
        Me.UserDefinedColumnsPictureBox.Location = New System.Drawing.Point(301, 72)
        Me.UserDefinedColumnsPictureBox.Name = (ReportStrings.ªч())
        Me.UserDefinedColumnsPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.UserDefinedColumnsPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.UserDefinedColumnsPictureBox.TabIndex = 11
        Me.UserDefinedColumnsPictureBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.UserDefinedColumnsPictureBox, (ReportStrings.gft()))
        '
        'DoNotExportColumnsOption
        '
        Me.DoNotExportColumnsOption.AutoSize = True
        Me.DoNotExportColumnsOption.Location = New System.Drawing.Point(121, 9)
        Me.DoNotExportColumnsOption.Name = (ReportStrings.gfu())
        Me.DoNotExportColumnsOption.Size = New System.Drawing.Size(133, 17)
        Me.DoNotExportColumnsOption.TabIndex = 10
        Me.DoNotExportColumnsOption.TabStop = True
        Me.DoNotExportColumnsOption.Text = (ReportStrings.gfv())
        Me.DoNotExportColumnsOption.UseVisualStyleBackColor = True
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Enabled = False
        Me.DescriptionLabel.Location = New System.Drawing.Point(135, 245)
        Me.DescriptionLabel.Name = (ReportStrings.dos())
        Me.DescriptionLabel.Size = New System.Drawing.Size(365, 30)
        Me.DescriptionLabel.TabIndex = 9
        Me.DescriptionLabel.Text = (ReportStrings.ªр())
        '
        'SelectedColumnsTextBox
        '
        Me.SelectedColumnsTextBox.Enabled = False
        Me.SelectedColumnsTextBox.ForeColor = System.Drawing.SystemColors.GrayText
        Me.SelectedColumnsTextBox.Location = New System.Drawing.Point(138, 125)
        Me.SelectedColumnsTextBox.Multiline = True
        Me.SelectedColumnsTextBox.Name = (ReportStrings.ªу())
        Me.SelectedColumnsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.SelectedColumnsTextBox.Size = New System.Drawing.Size(245, 109)
        Me.SelectedColumnsTextBox.TabIndex = 8
        Me.SelectedColumnsTextBox.Tag = (ReportStrings.ªЬ())
        Me.SelectedColumnsTextBox.Text = (ReportStrings.ªф())
        '
        'ExportSelectedOption
        '
        Me.ExportSelectedOption.AutoSize = True
        Me.ExportSelectedOption.Location = New System.Drawing.Point(121, 102)
        Me.ExportSelectedOption.Name = (ReportStrings.ªт())
        Me.ExportSelectedOption.Size = New System.Drawing.Size(141, 17)
        Me.ExportSelectedOption.TabIndex = 7
        Me.ExportSelectedOption.Text = (ReportStrings.Ө())
        Me.ExportSelectedOption.UseVisualStyleBackColor = True
        '
        'ExportAllUserDefinedColumnsOption
        '
        Me.ExportAllUserDefinedColumnsOption.AutoSize = True
        Me.ExportAllUserDefinedColumnsOption.Checked = True
        Me.ExportAllUserDefinedColumnsOption.Location = New System.Drawing.Point(121, 71)
        Me.ExportAllUserDefinedColumnsOption.Name = (ReportStrings.gii())
        Me.ExportAllUserDefinedColumnsOption.Size = New System.Drawing.Size(174, 17)
        Me.ExportAllUserDefinedColumnsOption.TabIndex = 6
        Me.ExportAllUserDefinedColumnsOption.TabStop = True
        Me.ExportAllUserDefinedColumnsOption.Text = (ReportStrings.ә())
        Me.ExportAllUserDefinedColumnsOption.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 9)
        Me.Label2.Name = (ReportStrings.gia())
        Me.Label2.Size = New System.Drawing.Size(88, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = (ReportStrings.ªс())
        '
        'BalloonToolTip
        '
        Me.BalloonToolTip.AutoPopDelay = 10000
        Me.BalloonToolTip.InitialDelay = 100
        Me.BalloonToolTip.IsBalloon = True
        Me.BalloonToolTip.ReshowDelay = 100
        Me.BalloonToolTip.ShowAlways = True
        Me.BalloonToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.BalloonToolTip.ToolTipTitle = (ReportStrings.enk())
        '
        'MetadataColumnsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ColumnSettingsPanel)
        Me.Description = (ReportStrings.gfw())
        Me.Name = (ReportStrings.gih())
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = (ReportStrings.gfx())
        Me.ColumnSettingsPanel.ResumeLayout(False)
        Me.ColumnSettingsPanel.PerformLayout()
        CType(Me.AllColumnsPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserDefinedColumnsPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FileSystemFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ExportAllColumnsOption As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnSettingsPanel As System.Windows.Forms.Panel
    Friend WithEvents ExportSelectedOption As System.Windows.Forms.RadioButton
    Friend WithEvents ExportAllUserDefinedColumnsOption As System.Windows.Forms.RadioButton
    Friend WithEvents SelectedColumnsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents DoNotExportColumnsOption As System.Windows.Forms.RadioButton
    Friend WithEvents AllColumnsPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents UserDefinedColumnsPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents BalloonToolTip As System.Windows.Forms.ToolTip
End Class
End Namespace
