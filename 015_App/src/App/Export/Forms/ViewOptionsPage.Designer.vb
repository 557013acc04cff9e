Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewOptionsPage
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
        Me.ViewOptionPanel = New System.Windows.Forms.Panel()
        Me.DefaultViewOption = New System.Windows.Forms.RadioButton()
        Me.AllViewOption = New System.Windows.Forms.RadioButton()
        Me.SelectedViewsTextBox = New System.Windows.Forms.TextBox()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.SpecifiedViewOption = New System.Windows.Forms.RadioButton()
        Me.DoNotExportViewOption = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ViewOptionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ViewOptionPanel
        '
        Me.ViewOptionPanel.Controls.Add(Me.DefaultViewOption)
        Me.ViewOptionPanel.Controls.Add(Me.AllViewOption)
        Me.ViewOptionPanel.Controls.Add(Me.SelectedViewsTextBox)
        Me.ViewOptionPanel.Controls.Add(Me.DescriptionLabel)
        Me.ViewOptionPanel.Controls.Add(Me.SpecifiedViewOption)
        Me.ViewOptionPanel.Controls.Add(Me.DoNotExportViewOption)
        Me.ViewOptionPanel.Controls.Add(Me.Label1)
        Me.ViewOptionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewOptionPanel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ViewOptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.ViewOptionPanel.Name = "ViewOptionPanel"
        Me.ViewOptionPanel.Size = New System.Drawing.Size(582, 300)
        Me.ViewOptionPanel.TabIndex = 0
        '
        'DefaultViewOption
        '
        Me.DefaultViewOption.AutoSize = True
        Me.DefaultViewOption.Location = New System.Drawing.Point(121, 40)
        Me.DefaultViewOption.Name = "DefaultViewOption"
        Me.DefaultViewOption.Size = New System.Drawing.Size(85, 17)
        Me.DefaultViewOption.TabIndex = 2
        Me.DefaultViewOption.Text = "Default View"
        Me.DefaultViewOption.UseVisualStyleBackColor = True
        '
        'AllViewOption
        '
        Me.AllViewOption.AutoSize = True
        Me.AllViewOption.Location = New System.Drawing.Point(121, 71)
        Me.AllViewOption.Name = "AllViewOption"
        Me.AllViewOption.Size = New System.Drawing.Size(66, 17)
        Me.AllViewOption.TabIndex = 3
        Me.AllViewOption.Text = "All Views"
        Me.AllViewOption.UseVisualStyleBackColor = True
        '
        'SelectedViewsTextBox
        '
        Me.SelectedViewsTextBox.Enabled = False
        Me.SelectedViewsTextBox.ForeColor = System.Drawing.SystemColors.GrayText
        Me.SelectedViewsTextBox.Location = New System.Drawing.Point(138, 125)
        Me.SelectedViewsTextBox.Multiline = True
        Me.SelectedViewsTextBox.Name = "SelectedViewsTextBox"
        Me.SelectedViewsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.SelectedViewsTextBox.Size = New System.Drawing.Size(245, 109)
        Me.SelectedViewsTextBox.TabIndex = 5
        Me.SelectedViewsTextBox.Tag = "DefaultText"
        Me.SelectedViewsTextBox.Text = "Enter view names separated by new line character..."
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(135, 239)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(365, 30)
        Me.DescriptionLabel.TabIndex = 6
        Me.DescriptionLabel.Text = "Give view names that need to be exported separated by new line character."
        '
        'SpecifiedViewOption
        '
        Me.SpecifiedViewOption.AutoSize = True
        Me.SpecifiedViewOption.Location = New System.Drawing.Point(121, 102)
        Me.SpecifiedViewOption.Name = "SpecifiedViewOption"
        Me.SpecifiedViewOption.Size = New System.Drawing.Size(91, 17)
        Me.SpecifiedViewOption.TabIndex = 4
        Me.SpecifiedViewOption.Text = "Given Views"
        Me.SpecifiedViewOption.UseVisualStyleBackColor = True
        '
        'DoNotExportViewOption
        '
        Me.DoNotExportViewOption.AutoSize = True
        Me.DoNotExportViewOption.Checked = True
        Me.DoNotExportViewOption.Location = New System.Drawing.Point(121, 9)
        Me.DoNotExportViewOption.Name = "DoNotExportViewOption"
        Me.DoNotExportViewOption.Size = New System.Drawing.Size(197, 17)
        Me.DoNotExportViewOption.TabIndex = 1
        Me.DoNotExportViewOption.TabStop = True
        Me.DoNotExportViewOption.Text = "Do not make any specifc view choice"
        Me.DoNotExportViewOption.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Exported Views"
        '
        'ViewOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ViewOptionPanel)
        Me.HeaderText = "Export Views"
        Me.Name = "ViewOptionsPage"
        Me.Size = New System.Drawing.Size(582, 300)
        Me.ViewDesc = "Select views that need to be exported."
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ViewOptionPanel.ResumeLayout(False)
        Me.ViewOptionPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ViewOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents SpecifiedViewOption As System.Windows.Forms.RadioButton
    Friend WithEvents DoNotExportViewOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SelectedViewsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AllViewOption As System.Windows.Forms.RadioButton
    Friend WithEvents DefaultViewOption As System.Windows.Forms.RadioButton
End Class
End Namespace
