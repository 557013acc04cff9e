Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BulkExportVersionPage
    Inherits Wizard.WizardPageBase

    'Overrides dispose to clean up the component list.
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
        Me.FirstVersionRadio = New System.Windows.Forms.RadioButton()
        Me.SecondVersionRadio = New System.Windows.Forms.RadioButton()
        Me.ThirdVersionRadio = New System.Windows.Forms.RadioButton()
        Me.FourthVersionRadio = New System.Windows.Forms.RadioButton()
        Me.HeadingLabel = New System.Windows.Forms.Label()
        Me.FirstDescriptionLabel = New System.Windows.Forms.Label()
        Me.SecondDescriptionLabel = New System.Windows.Forms.Label()
        Me.ThirdDescriptionLabel = New System.Windows.Forms.Label()
        Me.FourthDescriptionLabel = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FirstVersionRadio
        '
        Me.FirstVersionRadio.AutoSize = True
        Me.FirstVersionRadio.Font = New System.Drawing.Font(Strings2.GetBoldFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FirstVersionRadio.Location = New System.Drawing.Point(111, 6)
        Me.FirstVersionRadio.Name = Strings2.GetFirstVersionRadioName()
        Me.FirstVersionRadio.Size = New System.Drawing.Size(136, 17)
        Me.FirstVersionRadio.TabIndex = 1
        Me.FirstVersionRadio.TabStop = True
        Me.FirstVersionRadio.Text = Strings2.GetFirstVersionRadioText()
        Me.FirstVersionRadio.UseVisualStyleBackColor = True
        '
        'SecondVersionRadio
        '
        Me.SecondVersionRadio.AutoSize = True
        Me.SecondVersionRadio.Font = New System.Drawing.Font(Strings2.GetBoldFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecondVersionRadio.Location = New System.Drawing.Point(111, 58)
        Me.SecondVersionRadio.Name = Strings2.GetSecondVersionRadioName()
        Me.SecondVersionRadio.Size = New System.Drawing.Size(186, 17)
        Me.SecondVersionRadio.TabIndex = 3
        Me.SecondVersionRadio.TabStop = True
        Me.SecondVersionRadio.Text = Strings2.GetSecondVersionRadioText()
        Me.SecondVersionRadio.UseVisualStyleBackColor = True
        '
        'ThirdVersionRadio
        '
        Me.ThirdVersionRadio.AutoSize = True
        Me.ThirdVersionRadio.Font = New System.Drawing.Font(Strings2.GetBoldFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ThirdVersionRadio.Location = New System.Drawing.Point(111, 110)
        Me.ThirdVersionRadio.Name = Strings2.GetThirdVersionRadioName()
        Me.ThirdVersionRadio.Size = New System.Drawing.Size(202, 17)
        Me.ThirdVersionRadio.TabIndex = 5
        Me.ThirdVersionRadio.TabStop = True
        Me.ThirdVersionRadio.Text = Strings2.GetThirdVersionRadioText()
        Me.ThirdVersionRadio.UseVisualStyleBackColor = True
        '
        'FourthVersionRadio
        '
        Me.FourthVersionRadio.AutoSize = True
        Me.FourthVersionRadio.Font = New System.Drawing.Font(Strings2.GetBoldFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FourthVersionRadio.Location = New System.Drawing.Point(111, 170)
        Me.FourthVersionRadio.Name = Strings2.GetFourthVersionRadioName()
        Me.FourthVersionRadio.Size = New System.Drawing.Size(241, 17)
        Me.FourthVersionRadio.TabIndex = 7
        Me.FourthVersionRadio.TabStop = True
        Me.FourthVersionRadio.Text = Strings2.GetFourthVersionRadioText()
        Me.FourthVersionRadio.UseVisualStyleBackColor = True
        '
        'HeadingLabel
        '
        Me.HeadingLabel.AutoSize = True
        Me.HeadingLabel.Font = New System.Drawing.Font(Strings2.GetBoldFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeadingLabel.Location = New System.Drawing.Point(7, 8)
        Me.HeadingLabel.Name = Strings2.GetHeadingLabelName()
        Me.HeadingLabel.Size = New System.Drawing.Size(98, 13)
        Me.HeadingLabel.TabIndex = 0
        Me.HeadingLabel.Text = Strings2.GetHeadingLabelText()
        '
        'FirstDescriptionLabel
        '
        Me.FirstDescriptionLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FirstDescriptionLabel.Location = New System.Drawing.Point(127, 33)
        Me.FirstDescriptionLabel.Name = Strings2.GetFirstDescriptionLabelName()
        Me.FirstDescriptionLabel.Size = New System.Drawing.Size(268, 15)
        Me.FirstDescriptionLabel.TabIndex = 2
        Me.FirstDescriptionLabel.Text = Strings2.GetFirstDescriptionLabelText()
        '
        'SecondDescriptionLabel
        '
        Me.SecondDescriptionLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SecondDescriptionLabel.Location = New System.Drawing.Point(127, 85)
        Me.SecondDescriptionLabel.Name = Strings2.GetTypeLabelName()
        Me.SecondDescriptionLabel.Size = New System.Drawing.Size(305, 15)
        Me.SecondDescriptionLabel.TabIndex = 4
        Me.SecondDescriptionLabel.Text = Strings2.GetSecondDescriptionLabelText()
        '
        'ThirdDescriptionLabel
        '
        Me.ThirdDescriptionLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ThirdDescriptionLabel.Location = New System.Drawing.Point(127, 137)
        Me.ThirdDescriptionLabel.Name = Strings2.GetUrlLabelName()
        Me.ThirdDescriptionLabel.Size = New System.Drawing.Size(305, 23)
        Me.ThirdDescriptionLabel.TabIndex = 6
        Me.ThirdDescriptionLabel.Text = Strings2.GetThirdDescriptionLabelText()
        '
        'FourthDescriptionLabel
        '
        Me.FourthDescriptionLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FourthDescriptionLabel.Location = New System.Drawing.Point(127, 197)
        Me.FourthDescriptionLabel.Name = Strings2.GetFourthDescriptionLabelName()
        Me.FourthDescriptionLabel.Size = New System.Drawing.Size(368, 17)
        Me.FourthDescriptionLabel.TabIndex = 8
        Me.FourthDescriptionLabel.Text = Strings2.GetFourthDescriptionLabelText()
        '
        'BulkExportVersionPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FourthDescriptionLabel)
        Me.Controls.Add(Me.ThirdDescriptionLabel)
        Me.Controls.Add(Me.SecondDescriptionLabel)
        Me.Controls.Add(Me.FirstDescriptionLabel)
        Me.Controls.Add(Me.HeadingLabel)
        Me.Controls.Add(Me.FourthVersionRadio)
        Me.Controls.Add(Me.ThirdVersionRadio)
        Me.Controls.Add(Me.SecondVersionRadio)
        Me.Controls.Add(Me.FirstVersionRadio)
        SetPageFont(Strings2.GetPageFontName())
        Me.Name = Strings2.GetPageName()
        Me.Size = New System.Drawing.Size(630, 310)
        SetPageTitle(Strings2.GetPageTitle())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FirstVersionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SecondVersionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ThirdVersionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FourthVersionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents HeadingLabel As System.Windows.Forms.Label
    Friend WithEvents FirstDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents SecondDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents ThirdDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents FourthDescriptionLabel As System.Windows.Forms.Label
End Class
End Namespace
