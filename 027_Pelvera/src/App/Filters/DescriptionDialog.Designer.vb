Namespace App.Filters
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DescriptionDialog
    Inherits Global.WizardFramework.WizardPageBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DescriptionDialog))
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DescriptionLabel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionLabel.Name = Global.TaskWizard.UiText.DescriptionLabelName()
        Me.DescriptionLabel.Size = New System.Drawing.Size(630, 307)
        Me.DescriptionLabel.TabIndex = 4
        Me.DescriptionLabel.Text = resources.GetString(Global.TaskWizard.UiText.DescriptionLabelTextKey())
        '
        'DescriptionDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.DescriptionLabel)
        ApplyFontResource(Global.TaskWizard.UiText.ThisFontKey())
        Me.Name = Global.TaskWizard.UiText.DescriptionDialogName()
        Me.Size = New System.Drawing.Size(630, 307)
        ApplyTextResource(Global.TaskWizard.UiText.ThisTextKey())
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents DescriptionLabel As System.Windows.Forms.Label

End Class
End Namespace
