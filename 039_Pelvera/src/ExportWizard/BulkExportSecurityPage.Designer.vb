Namespace ExportWizard
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Friend Class BulkExportSecurityPage
        Inherits WizardViews.WizardPageBase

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

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            SecurityRadio = New System.Windows.Forms.RadioButton()
            NoSecurityRadio = New System.Windows.Forms.RadioButton()
            DetailLabel = New System.Windows.Forms.Label()
            HintLabel = New System.Windows.Forms.Label()
            TitleLabel = New System.Windows.Forms.Label()
            AdditionalCheckBox = New System.Windows.Forms.CheckBox()
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'SecurityRadio
            '
            Me.SecurityRadio.AutoSize = True
            Me.SecurityRadio.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.SecurityRadio.Location = New System.Drawing.Point(114, 53)
            Me.SecurityRadio.Name = Strings2.GetSecurityRadioName()
            Me.SecurityRadio.Size = New System.Drawing.Size(364, 17)
            Me.SecurityRadio.TabIndex = 0
            Me.SecurityRadio.TabStop = True
            Me.SecurityRadio.Text = Strings2.GetSecurityRadioText()
            Me.SecurityRadio.UseVisualStyleBackColor = True
            '
            'NoSecurityRadio
            '
            Me.NoSecurityRadio.AutoSize = True
            Me.NoSecurityRadio.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.NoSecurityRadio.Location = New System.Drawing.Point(114, 3)
            Me.NoSecurityRadio.Name = Strings2.GetNoSecurityRadioName()
            Me.NoSecurityRadio.Size = New System.Drawing.Size(184, 17)
            Me.NoSecurityRadio.TabIndex = 1
            Me.NoSecurityRadio.TabStop = True
            Me.NoSecurityRadio.Text = Strings2.GetNoSecurityRadioText()
            Me.NoSecurityRadio.UseVisualStyleBackColor = True
            '
            'DetailLabel
            '
            Me.DetailLabel.Location = New System.Drawing.Point(130, 73)
            Me.DetailLabel.Name = Strings2.GetDetailLabelName()
            Me.DetailLabel.Size = New System.Drawing.Size(485, 32)
            Me.DetailLabel.TabIndex = 7
            Me.DetailLabel.Text = Strings2.GetSecurityDetailText()
            '
            'HintLabel
            '
            Me.HintLabel.Location = New System.Drawing.Point(130, 23)
            Me.HintLabel.Name = Strings2.GetTypeLabelName()
            Me.HintLabel.Size = New System.Drawing.Size(273, 19)
            Me.HintLabel.TabIndex = 8
            Me.HintLabel.Text = Strings2.GetSecurityHintText()
            '
            'TitleLabel
            '
            Me.TitleLabel.AutoSize = True
            Me.TitleLabel.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.TitleLabel.Location = New System.Drawing.Point(5, 5)
            Me.TitleLabel.Name = Strings2.GetTitleLabelName()
            Me.TitleLabel.Size = New System.Drawing.Size(103, 13)
            Me.TitleLabel.TabIndex = 10
            Me.TitleLabel.Text = Strings2.GetSecurityTitleText()
            '
            'AdditionalCheckBox
            '
            Me.AdditionalCheckBox.AutoSize = True
            Me.AdditionalCheckBox.Location = New System.Drawing.Point(133, 108)
            Me.AdditionalCheckBox.Name = Strings2.GetAdditionalCheckBoxName()
            Me.AdditionalCheckBox.Size = New System.Drawing.Size(242, 17)
            Me.AdditionalCheckBox.TabIndex = 11
            Me.AdditionalCheckBox.Text = Strings2.GetAdditionalCheckBoxText()
            Me.AdditionalCheckBox.UseVisualStyleBackColor = True
            Me.AdditionalCheckBox.Visible = False
            '
            'BulkExportSecurityPage
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.AdditionalCheckBox)
            Me.Controls.Add(Me.TitleLabel)
            Me.Controls.Add(Me.HintLabel)
            Me.Controls.Add(Me.DetailLabel)
            Me.Controls.Add(Me.NoSecurityRadio)
            Me.Controls.Add(Me.SecurityRadio)
            SetDescription(Strings2.GetSecurityPageDescription())
            Me.Name = Strings2.GetSecurityPageName()
            Me.Size = New System.Drawing.Size(630, 307)
            SetTitle(Strings2.GetSecurityPageTitle())
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

        Friend WithEvents SecurityRadio As System.Windows.Forms.RadioButton
        Friend WithEvents NoSecurityRadio As System.Windows.Forms.RadioButton
        Friend WithEvents DetailLabel As System.Windows.Forms.Label
        Friend WithEvents HintLabel As System.Windows.Forms.Label
        Friend WithEvents TitleLabel As System.Windows.Forms.Label
        Friend WithEvents AdditionalCheckBox As System.Windows.Forms.CheckBox
    End Class
End Namespace
