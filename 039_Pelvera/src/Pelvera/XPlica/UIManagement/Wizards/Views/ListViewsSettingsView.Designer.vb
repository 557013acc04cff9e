Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ListViewsSettingsView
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
        Me.SelectedViewsDescriptionLabel = New System.Windows.Forms.Label()
        Me.SelectedViewsTextBox = New System.Windows.Forms.TextBox()
        Me.ViewSettingsLabel = New System.Windows.Forms.Label()
        Me.MigrateSelectedViewOption = New System.Windows.Forms.RadioButton()
        Me.DoNotMigrateViewsOption = New System.Windows.Forms.RadioButton()
        Me.MigrateAllViewsOption = New System.Windows.Forms.RadioButton()
        Me.ViewOptionLabel = New System.Windows.Forms.Label()
        Me.OverwriteViewOptionPanel = New System.Windows.Forms.Panel()
        Me.DonotOverwriteOption = New System.Windows.Forms.RadioButton()
        Me.OverwriteViewOption = New System.Windows.Forms.RadioButton()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OverwriteViewOptionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'SelectedViewsDescriptionLabel
        '
        Me.SelectedViewsDescriptionLabel.Location = New System.Drawing.Point(387, 183)
        Me.SelectedViewsDescriptionLabel.Name = "SelectedViewsDescriptionLabel"
        Me.SelectedViewsDescriptionLabel.Size = New System.Drawing.Size(304, 28)
        Me.SelectedViewsDescriptionLabel.TabIndex = 18
        Me.SelectedViewsDescriptionLabel.Text = "Specify one of more views that would be migrated."
        '
        'SelectedViewsTextBox
        '
        Me.SelectedViewsTextBox.Enabled = False
        Me.SelectedViewsTextBox.ForeColor = System.Drawing.SystemColors.GrayText
        Me.SelectedViewsTextBox.Location = New System.Drawing.Point(155, 85)
        Me.SelectedViewsTextBox.Multiline = True
        Me.SelectedViewsTextBox.Name = "SelectedViewsTextBox"
        Me.SelectedViewsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.SelectedViewsTextBox.Size = New System.Drawing.Size(226, 126)
        Me.SelectedViewsTextBox.TabIndex = 17
        Me.SelectedViewsTextBox.Tag = ""
        Me.SelectedViewsTextBox.Text = "View Name 1"
        '
        'ViewSettingsLabel
        '
        Me.ViewSettingsLabel.AutoSize = True
        Me.ViewSettingsLabel.Location = New System.Drawing.Point(8, 4)
        Me.ViewSettingsLabel.Name = "ViewSettingsLabel"
        Me.ViewSettingsLabel.Size = New System.Drawing.Size(74, 13)
        Me.ViewSettingsLabel.TabIndex = 13
        Me.ViewSettingsLabel.Text = "View Settings"
        '
        'MigrateSelectedViewOption
        '
        Me.MigrateSelectedViewOption.AutoSize = True
        Me.MigrateSelectedViewOption.Location = New System.Drawing.Point(138, 62)
        Me.MigrateSelectedViewOption.Name = "MigrateSelectedViewOption"
        Me.MigrateSelectedViewOption.Size = New System.Drawing.Size(133, 17)
        Me.MigrateSelectedViewOption.TabIndex = 16
        Me.MigrateSelectedViewOption.Text = "Migrate the following views"
        Me.MigrateSelectedViewOption.UseVisualStyleBackColor = True
        '
        'DoNotMigrateViewsOption
        '
        Me.DoNotMigrateViewsOption.AutoSize = True
        Me.DoNotMigrateViewsOption.Checked = True
        Me.DoNotMigrateViewsOption.Location = New System.Drawing.Point(138, 4)
        Me.DoNotMigrateViewsOption.Name = "DoNotMigrateViewsOption"
        Me.DoNotMigrateViewsOption.Size = New System.Drawing.Size(124, 17)
        Me.DoNotMigrateViewsOption.TabIndex = 14
        Me.DoNotMigrateViewsOption.TabStop = True
        Me.DoNotMigrateViewsOption.Text = "Do not migrate views"
        Me.DoNotMigrateViewsOption.UseVisualStyleBackColor = True
        '
        'MigrateAllViewsOption
        '
        Me.MigrateAllViewsOption.AutoSize = True
        Me.MigrateAllViewsOption.Location = New System.Drawing.Point(138, 33)
        Me.MigrateAllViewsOption.Name = "MigrateAllViewsOption"
        Me.MigrateAllViewsOption.Size = New System.Drawing.Size(103, 17)
        Me.MigrateAllViewsOption.TabIndex = 15
        Me.MigrateAllViewsOption.Text = "Migrate all views"
        Me.MigrateAllViewsOption.UseVisualStyleBackColor = True
        '
        'ViewOptionLabel
        '
        Me.ViewOptionLabel.AutoSize = True
        Me.ViewOptionLabel.Location = New System.Drawing.Point(5, 250)
        Me.ViewOptionLabel.Name = "ViewOptionLabel"
        Me.ViewOptionLabel.Size = New System.Drawing.Size(336, 13)
        Me.ViewOptionLabel.TabIndex = 19
        Me.ViewOptionLabel.Text = "If a view with the same name already exists in the target, which option will be s" & _
    "elected?"
        '
        'OverwriteViewOptionPanel
        '
        Me.OverwriteViewOptionPanel.Controls.Add(Me.DonotOverwriteOption)
        Me.OverwriteViewOptionPanel.Controls.Add(Me.OverwriteViewOption)
        Me.OverwriteViewOptionPanel.Location = New System.Drawing.Point(155, 267)
        Me.OverwriteViewOptionPanel.Name = "OverwriteViewOptionPanel"
        Me.OverwriteViewOptionPanel.Size = New System.Drawing.Size(200, 61)
        Me.OverwriteViewOptionPanel.TabIndex = 20
        '
        'DonotOverwriteOption
        '
        Me.DonotOverwriteOption.AutoSize = True
        Me.DonotOverwriteOption.Checked = True
        Me.DonotOverwriteOption.Location = New System.Drawing.Point(17, 7)
        Me.DonotOverwriteOption.Name = "DonotOverwriteOption"
        Me.DonotOverwriteOption.Size = New System.Drawing.Size(103, 17)
        Me.DonotOverwriteOption.TabIndex = 21
        Me.DonotOverwriteOption.TabStop = True
        Me.DonotOverwriteOption.Text = "Don't overwrite"
        Me.DonotOverwriteOption.UseVisualStyleBackColor = True
        '
        'OverwriteViewOption
        '
        Me.OverwriteViewOption.AutoSize = True
        Me.OverwriteViewOption.Location = New System.Drawing.Point(17, 32)
        Me.OverwriteViewOption.Name = "OverwriteViewOption"
        Me.OverwriteViewOption.Size = New System.Drawing.Size(70, 17)
        Me.OverwriteViewOption.TabIndex = 22
        Me.OverwriteViewOption.Text = "Overwrite"
        Me.OverwriteViewOption.UseVisualStyleBackColor = True
        '
        'ListViewsSettingsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.OverwriteViewOptionPanel)
        Me.Controls.Add(Me.ViewOptionLabel)
        Me.Controls.Add(Me.SelectedViewsDescriptionLabel)
        Me.Controls.Add(Me.SelectedViewsTextBox)
        Me.Controls.Add(Me.ViewSettingsLabel)
        Me.Controls.Add(Me.MigrateSelectedViewOption)
        Me.Controls.Add(Me.DoNotMigrateViewsOption)
        Me.Controls.Add(Me.MigrateAllViewsOption)
        Me.Description = "Specify whether to migrate the views for the selected libraries into the target li" & _
    "braries."
        Me.Name = "ListViewsSettingsView"
        Me.Size = New System.Drawing.Size(694, 335)
        Me.Title = "View"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OverwriteViewOptionPanel.ResumeLayout(False)
        Me.OverwriteViewOptionPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SelectedViewsDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents SelectedViewsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ViewSettingsLabel As System.Windows.Forms.Label
    Friend WithEvents MigrateSelectedViewOption As System.Windows.Forms.RadioButton
    Friend WithEvents DoNotMigrateViewsOption As System.Windows.Forms.RadioButton
    Friend WithEvents MigrateAllViewsOption As System.Windows.Forms.RadioButton
    Friend WithEvents ViewOptionLabel As System.Windows.Forms.Label
    Friend WithEvents OverwriteViewOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents DonotOverwriteOption As System.Windows.Forms.RadioButton
    Friend WithEvents OverwriteViewOption As System.Windows.Forms.RadioButton
End Class
End Namespace
