Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VersioningPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VersioningPage))
        Me.ReplaceVersionRadio = New System.Windows.Forms.RadioButton()
        Me.NewVersionRadio = New System.Windows.Forms.RadioButton()
        Me.KeepBothRadio = New System.Windows.Forms.RadioButton()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.NoVersioningRadio = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'ReplaceVersionRadio
        '
        Me.ReplaceVersionRadio.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ReplaceVersionRadio.Location = New System.Drawing.Point(28, 82)
        Me.ReplaceVersionRadio.Name = "rbNoVersion"
        Me.ReplaceVersionRadio.Size = New System.Drawing.Size(461, 30)
        Me.ReplaceVersionRadio.TabIndex = 3
        Me.ReplaceVersionRadio.Text = "No, I don't need to have the versioning on the documents as it will override the " & _
    "existing document"
        Me.ReplaceVersionRadio.UseVisualStyleBackColor = True
        '
        'NewVersionRadio
        '
        Me.NewVersionRadio.AutoSize = True
        Me.NewVersionRadio.Location = New System.Drawing.Point(28, 130)
        Me.NewVersionRadio.Name = "rbVersion"
        Me.NewVersionRadio.Size = New System.Drawing.Size(278, 17)
        Me.NewVersionRadio.TabIndex = 4
        Me.NewVersionRadio.Text = "Yes, I need the versioning for each document exported"
        Me.NewVersionRadio.UseVisualStyleBackColor = True
        '
        'KeepBothRadio
        '
        Me.KeepBothRadio.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.KeepBothRadio.Location = New System.Drawing.Point(28, 163)
        Me.KeepBothRadio.Name = "rbMinorMajorVersion"
        Me.KeepBothRadio.Size = New System.Drawing.Size(423, 30)
        Me.KeepBothRadio.TabIndex = 5
        Me.KeepBothRadio.Text = "Yes, I need the versioning and Check-in/Check-out option in document"
        Me.KeepBothRadio.UseVisualStyleBackColor = True
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(3, 0)
        Me.DescriptionLabel.Name = "Label4"
        Me.DescriptionLabel.Size = New System.Drawing.Size(565, 33)
        Me.DescriptionLabel.TabIndex = 1
        Me.DescriptionLabel.Text = resources.GetString("Label4.Text")
        '
        'NoVersioningRadio
        '
        Me.NoVersioningRadio.AutoSize = True
        Me.NoVersioningRadio.Checked = True
        Me.NoVersioningRadio.Location = New System.Drawing.Point(28, 50)
        Me.NoVersioningRadio.Name = "rbNoModifyVersion"
        Me.NoVersioningRadio.Size = New System.Drawing.Size(239, 17)
        Me.NoVersioningRadio.TabIndex = 2
        Me.NoVersioningRadio.TabStop = True
        Me.NoVersioningRadio.Text = "No, I don't need to version the modified document"
        Me.NoVersioningRadio.UseVisualStyleBackColor = True
        '
        'VersioningPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.NoVersioningRadio)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.ReplaceVersionRadio)
        Me.Controls.Add(Me.NewVersionRadio)
        Me.Controls.Add(Me.KeepBothRadio)
        Me.Description = resources.GetString("$this.Description")
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "InitialPage"
        Me.Size = New System.Drawing.Size(582, 247)
        Me.Title = "Seamless Task Creation Wizard"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ReplaceVersionRadio As RadioButton
    Friend WithEvents NewVersionRadio As RadioButton
    Friend WithEvents KeepBothRadio As RadioButton
    Friend WithEvents DescriptionLabel As Label
    Friend WithEvents NoVersioningRadio As RadioButton
End Class
End Namespace
