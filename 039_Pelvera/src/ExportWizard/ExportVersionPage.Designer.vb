Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportVersionPage
    Inherits WizardViews.WizardPageBase

    'Control overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not (components Is Nothing) Then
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
        Me.EndRangeTextBox = New System.Windows.Forms.TextBox()
        Me.StartRangeLabel = New System.Windows.Forms.Label()
        Me.StartRangeTextBox = New System.Windows.Forms.TextBox()
        Me.SpecificRadio = New System.Windows.Forms.RadioButton()
        Me.AllVersionsRadio = New System.Windows.Forms.RadioButton()
        Me.LatestVersionRadio = New System.Windows.Forms.RadioButton()
        Me.CurrentVersionRadio = New System.Windows.Forms.RadioButton()
        Me.VersionOptionsPanel = New System.Windows.Forms.Panel()
        Me.ListedRadio = New System.Windows.Forms.RadioButton()
        Me.NumberRadio = New System.Windows.Forms.RadioButton()
        Me.RangeRadio = New System.Windows.Forms.RadioButton()
        Me.ListedPanel = New System.Windows.Forms.Panel()
        Me.ListedNumberTextBox = New System.Windows.Forms.TextBox()
        Me.ListedNumberLabel = New System.Windows.Forms.Label()
        Me.NumberPanel = New System.Windows.Forms.Panel()
        Me.NumberTextBox = New System.Windows.Forms.TextBox()
        Me.NumberLabel = New System.Windows.Forms.Label()
        Me.RangePanel = New System.Windows.Forms.Panel()
        Me.VersionLabel = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.VersionOptionsPanel.SuspendLayout()
        Me.ListedPanel.SuspendLayout()
        Me.NumberPanel.SuspendLayout()
        Me.RangePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'EndRangeTextBox
        '
        Me.EndRangeTextBox.Location = New System.Drawing.Point(156, 1)
        Me.EndRangeTextBox.Name = Strings2.ªв()
        Me.EndRangeTextBox.Size = New System.Drawing.Size(60, 20)
        Me.EndRangeTextBox.TabIndex = 2
        '
        'StartRangeLabel
        '
        Me.StartRangeLabel.AutoSize = True
        Me.StartRangeLabel.Location = New System.Drawing.Point(83, 5)
        Me.StartRangeLabel.Name = Strings2.ªг()
        Me.StartRangeLabel.Size = New System.Drawing.Size(66, 13)
        Me.StartRangeLabel.TabIndex = 1
        Me.StartRangeLabel.Text = Strings2.ªд()
        '
        'StartRangeTextBox
        '
        Me.StartRangeTextBox.Location = New System.Drawing.Point(3, 1)
        Me.StartRangeTextBox.Name = Strings2.ªе()
        Me.StartRangeTextBox.Size = New System.Drawing.Size(60, 20)
        Me.StartRangeTextBox.TabIndex = 0
        '
        'SpecificRadio
        '
        Me.SpecificRadio.AutoSize = True
        Me.SpecificRadio.Location = New System.Drawing.Point(120, 38)
        Me.SpecificRadio.Name = Strings2.ªж()
        Me.SpecificRadio.Size = New System.Drawing.Size(119, 17)
        Me.SpecificRadio.TabIndex = 3
        Me.SpecificRadio.Text = Strings2.ªз()
        Me.SpecificRadio.UseVisualStyleBackColor = True
        '
        'AllVersionsRadio
        '
        Me.AllVersionsRadio.AutoSize = True
        Me.AllVersionsRadio.Checked = True
        Me.AllVersionsRadio.Location = New System.Drawing.Point(120, 5)
        Me.AllVersionsRadio.Name = Strings2.ªи()
        Me.AllVersionsRadio.Size = New System.Drawing.Size(147, 17)
        Me.AllVersionsRadio.TabIndex = 1
        Me.AllVersionsRadio.TabStop = True
        Me.AllVersionsRadio.Text = Strings2.ªй()
        Me.AllVersionsRadio.UseVisualStyleBackColor = True
        '
        'LatestVersionRadio
        '
        Me.LatestVersionRadio.AutoSize = True
        Me.LatestVersionRadio.Location = New System.Drawing.Point(120, 177)
        Me.LatestVersionRadio.Name = Strings2.ªк()
        Me.LatestVersionRadio.Size = New System.Drawing.Size(167, 17)
        Me.LatestVersionRadio.TabIndex = 5
        Me.LatestVersionRadio.Text = Strings2.ªл()
        Me.LatestVersionRadio.UseVisualStyleBackColor = True
        '
        'CurrentVersionRadio
        '
        Me.CurrentVersionRadio.AutoSize = True
        Me.CurrentVersionRadio.Location = New System.Drawing.Point(120, 212)
        Me.CurrentVersionRadio.Name = Strings2.ªм()
        Me.CurrentVersionRadio.Size = New System.Drawing.Size(299, 17)
        Me.CurrentVersionRadio.TabIndex = 2
        Me.CurrentVersionRadio.Text = Strings2.ªн()
        Me.CurrentVersionRadio.UseVisualStyleBackColor = True
        Me.CurrentVersionRadio.Visible = False
        '
        'VersionOptionsPanel
        '
        Me.VersionOptionsPanel.Controls.Add(Me.ListedRadio)
        Me.VersionOptionsPanel.Controls.Add(Me.NumberRadio)
        Me.VersionOptionsPanel.Controls.Add(Me.RangeRadio)
        Me.VersionOptionsPanel.Controls.Add(Me.ListedPanel)
        Me.VersionOptionsPanel.Controls.Add(Me.NumberPanel)
        Me.VersionOptionsPanel.Controls.Add(Me.RangePanel)
        Me.VersionOptionsPanel.Enabled = False
        Me.VersionOptionsPanel.Location = New System.Drawing.Point(154, 69)
        Me.VersionOptionsPanel.Name = Strings2.ªо()
        Me.VersionOptionsPanel.Size = New System.Drawing.Size(411, 92)
        Me.VersionOptionsPanel.TabIndex = 4
        '
        'ListedRadio
        '
        Me.ListedRadio.AutoSize = True
        Me.ListedRadio.Location = New System.Drawing.Point(3, 66)
        Me.ListedRadio.Name = Strings2.ªп()
        Me.ListedRadio.Size = New System.Drawing.Size(152, 17)
        Me.ListedRadio.TabIndex = 4
        Me.ListedRadio.Text = Strings2.ªр()
        Me.ListedRadio.UseVisualStyleBackColor = True
        '
        'NumberRadio
        '
        Me.NumberRadio.AutoSize = True
        Me.NumberRadio.Location = New System.Drawing.Point(3, 35)
        Me.NumberRadio.Name = Strings2.ªс()
        Me.NumberRadio.Size = New System.Drawing.Size(45, 17)
        Me.NumberRadio.TabIndex = 2
        Me.NumberRadio.Text = Strings2.ªт()
        Me.NumberRadio.UseVisualStyleBackColor = True
        '
        'RangeRadio
        '
        Me.RangeRadio.AutoSize = True
        Me.RangeRadio.Checked = True
        Me.RangeRadio.Location = New System.Drawing.Point(3, 4)
        Me.RangeRadio.Name = Strings2.ªу()
        Me.RangeRadio.Size = New System.Drawing.Size(87, 17)
        Me.RangeRadio.TabIndex = 0
        Me.RangeRadio.TabStop = True
        Me.RangeRadio.Text = Strings2.ªф()
        Me.RangeRadio.UseVisualStyleBackColor = True
        '
        'ListedPanel
        '
        Me.ListedPanel.Controls.Add(Me.ListedNumberTextBox)
        Me.ListedPanel.Controls.Add(Me.ListedNumberLabel)
        Me.ListedPanel.Enabled = False
        Me.ListedPanel.Location = New System.Drawing.Point(164, 66)
        Me.ListedPanel.Name = Strings2.ªч()
        Me.ListedPanel.Size = New System.Drawing.Size(113, 23)
        Me.ListedPanel.TabIndex = 5
        '
        'ListedNumberTextBox
        '
        Me.ListedNumberTextBox.Location = New System.Drawing.Point(3, 0)
        Me.ListedNumberTextBox.Name = Strings2.ªц()
        Me.ListedNumberTextBox.Size = New System.Drawing.Size(60, 20)
        Me.ListedNumberTextBox.TabIndex = 0
        '
        'ListedNumberLabel
        '
        Me.ListedNumberLabel.AutoSize = True
        Me.ListedNumberLabel.Location = New System.Drawing.Point(65, 3)
        Me.ListedNumberLabel.Name = Strings2.ф()
        Me.ListedNumberLabel.Size = New System.Drawing.Size(29, 13)
        Me.ListedNumberLabel.TabIndex = 1
        Me.ListedNumberLabel.Text = Strings2.jpl()
        '
        'NumberPanel
        '
        Me.NumberPanel.Controls.Add(Me.NumberTextBox)
        Me.NumberPanel.Controls.Add(Me.NumberLabel)
        Me.NumberPanel.Enabled = False
        Me.NumberPanel.Location = New System.Drawing.Point(164, 33)
        Me.NumberPanel.Name = Strings2.ªш()
        Me.NumberPanel.Size = New System.Drawing.Size(191, 23)
        Me.NumberPanel.TabIndex = 3
        '
        'NumberTextBox
        '
        Me.NumberTextBox.Location = New System.Drawing.Point(3, 0)
        Me.NumberTextBox.Name = Strings2.ªщ()
        Me.NumberTextBox.Size = New System.Drawing.Size(60, 20)
        Me.NumberTextBox.TabIndex = 0
        '
        'NumberLabel
        '
        Me.NumberLabel.AutoSize = True
        Me.NumberLabel.Location = New System.Drawing.Point(65, 3)
        Me.NumberLabel.Name = Strings2.GetUrlLabelName()
        Me.NumberLabel.Size = New System.Drawing.Size(46, 13)
        Me.NumberLabel.TabIndex = 1
        Me.NumberLabel.Text = Strings2.ªъ()
        '
        'RangePanel
        '
        Me.RangePanel.Controls.Add(Me.StartRangeTextBox)
        Me.RangePanel.Controls.Add(Me.StartRangeLabel)
        Me.RangePanel.Controls.Add(Me.EndRangeTextBox)
        Me.RangePanel.Location = New System.Drawing.Point(164, 3)
        Me.RangePanel.Name = Strings2.ªы()
        Me.RangePanel.Size = New System.Drawing.Size(232, 24)
        Me.RangePanel.TabIndex = 1
        '
        'VersionLabel
        '
        Me.VersionLabel.AutoSize = True
        Me.VersionLabel.Location = New System.Drawing.Point(3, 5)
        Me.VersionLabel.Name = Strings2.GetTypeLabelName()
        Me.VersionLabel.Size = New System.Drawing.Size(84, 13)
        Me.VersionLabel.TabIndex = 0
        Me.VersionLabel.Text = Strings2.ªь()
        '
        'ExportVersionPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.VersionOptionsPanel)
        Me.Controls.Add(Me.CurrentVersionRadio)
        Me.Controls.Add(Me.SpecificRadio)
        Me.Controls.Add(Me.AllVersionsRadio)
        Me.Controls.Add(Me.LatestVersionRadio)
        Me.Controls.Add(Me.VersionLabel)
        Me.__n7fc9f99984959c3a45b80cfe(Strings2.ªэ())
        Me.Font = New System.Drawing.Font(Strings2.ffq(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = Strings2.ªЭ()
        Me.Size = New System.Drawing.Size(582, 247)
        Me.BYMBGZ(Strings2.ªю())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.VersionOptionsPanel.ResumeLayout(False)
        Me.VersionOptionsPanel.PerformLayout()
        Me.ListedPanel.ResumeLayout(False)
        Me.ListedPanel.PerformLayout()
        Me.NumberPanel.ResumeLayout(False)
        Me.NumberPanel.PerformLayout()
        Me.RangePanel.ResumeLayout(False)
        Me.RangePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents EndRangeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents StartRangeLabel As System.Windows.Forms.Label
    Friend WithEvents StartRangeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SpecificRadio As System.Windows.Forms.RadioButton
    Friend WithEvents AllVersionsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents LatestVersionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CurrentVersionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents VersionOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents ListedPanel As System.Windows.Forms.Panel
    Friend WithEvents ListedNumberTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ListedNumberLabel As System.Windows.Forms.Label
    Friend WithEvents NumberPanel As System.Windows.Forms.Panel
    Friend WithEvents NumberTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NumberLabel As System.Windows.Forms.Label
    Friend WithEvents RangePanel As System.Windows.Forms.Panel
    Friend WithEvents ListedRadio As System.Windows.Forms.RadioButton
    Friend WithEvents NumberRadio As System.Windows.Forms.RadioButton
    Friend WithEvents RangeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents VersionLabel As System.Windows.Forms.Label

End Class
End Namespace
