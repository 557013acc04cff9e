Namespace ExportWizard
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Friend Class BulkImportPage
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
            HeadingLabel = New System.Windows.Forms.Label()
            AppendRadio = New System.Windows.Forms.RadioButton()
            SkipRadio = New System.Windows.Forms.RadioButton()
            OverwriteRadio = New System.Windows.Forms.RadioButton()
            DescriptionLabel = New System.Windows.Forms.Label()
            SubtitleLabel = New System.Windows.Forms.Label()
            NoteLabel = New System.Windows.Forms.Label()
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'HeadingLabel
            '
            Me.HeadingLabel.AutoSize = True
            Me.HeadingLabel.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.HeadingLabel.Location = New System.Drawing.Point(3, 7)
            Me.HeadingLabel.Name = Strings2.GetTitleLabelName()
            Me.HeadingLabel.Size = New System.Drawing.Size(144, 13)
            Me.HeadingLabel.TabIndex = 0
            Me.HeadingLabel.Text = Strings2.GetBulkImportHeadingText()
            '
            'AppendRadio
            '
            Me.AppendRadio.AutoSize = True
            Me.AppendRadio.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.AppendRadio.Location = New System.Drawing.Point(153, 126)
            Me.AppendRadio.Name = Strings2.GetAppendRadioName()
            Me.AppendRadio.Size = New System.Drawing.Size(81, 17)
            Me.AppendRadio.TabIndex = 5
            Me.AppendRadio.TabStop = True
            Me.AppendRadio.Text = Strings2.GetAppendRadioText()
            Me.AppendRadio.UseVisualStyleBackColor = True
            '
            'SkipRadio
            '
            Me.SkipRadio.AutoSize = True
            Me.SkipRadio.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.SkipRadio.Location = New System.Drawing.Point(153, 5)
            Me.SkipRadio.Name = Strings2.GetSkipRadioName()
            Me.SkipRadio.Size = New System.Drawing.Size(120, 17)
            Me.SkipRadio.TabIndex = 1
            Me.SkipRadio.TabStop = True
            Me.SkipRadio.Text = Strings2.GetSkipRadioText()
            Me.SkipRadio.UseVisualStyleBackColor = True
            '
            'OverwriteRadio
            '
            Me.OverwriteRadio.AutoSize = True
            Me.OverwriteRadio.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.OverwriteRadio.Location = New System.Drawing.Point(153, 57)
            Me.OverwriteRadio.Name = Strings2.GetOverwriteRadioName()
            Me.OverwriteRadio.Size = New System.Drawing.Size(68, 17)
            Me.OverwriteRadio.TabIndex = 3
            Me.OverwriteRadio.TabStop = True
            Me.OverwriteRadio.Text = Strings2.GetOverwriteRadioText()
            Me.OverwriteRadio.UseVisualStyleBackColor = True
            '
            'DescriptionLabel
            '
            Me.DescriptionLabel.Location = New System.Drawing.Point(169, 78)
            Me.DescriptionLabel.Name = Strings2.GetTypeLabelName()
            Me.DescriptionLabel.Size = New System.Drawing.Size(341, 29)
            Me.DescriptionLabel.TabIndex = 4
            Me.DescriptionLabel.Text = Strings2.GetBulkImportDescriptionText()
            '
            'SubtitleLabel
            '
            Me.SubtitleLabel.Location = New System.Drawing.Point(169, 25)
            Me.SubtitleLabel.Name = Strings2.GetUrlLabelName()
            Me.SubtitleLabel.Size = New System.Drawing.Size(383, 20)
            Me.SubtitleLabel.TabIndex = 2
            Me.SubtitleLabel.Text = Strings2.GetBulkImportSubtitleText()
            '
            'NoteLabel
            '
            Me.NoteLabel.Location = New System.Drawing.Point(169, 146)
            Me.NoteLabel.Name = Strings2.GetNoteLabelName()
            Me.NoteLabel.Size = New System.Drawing.Size(366, 34)
            Me.NoteLabel.TabIndex = 6
            Me.NoteLabel.Text = Strings2.GetBulkImportNoteText()
            '
            'BulkImportPage
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.NoteLabel)
            Me.Controls.Add(Me.SubtitleLabel)
            Me.Controls.Add(Me.DescriptionLabel)
            Me.Controls.Add(Me.HeadingLabel)
            Me.Controls.Add(Me.AppendRadio)
            Me.Controls.Add(Me.SkipRadio)
            Me.Controls.Add(Me.OverwriteRadio)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            SetDescription(Strings2.GetBulkImportPageDescription())
            Me.Name = Strings2.GetBulkImportPageName()
            Me.Size = New System.Drawing.Size(630, 310)
            SetTitle(Strings2.GetBulkImportPageTitle())
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

        Friend WithEvents HeadingLabel As System.Windows.Forms.Label
        Friend WithEvents AppendRadio As System.Windows.Forms.RadioButton
        Friend WithEvents SkipRadio As System.Windows.Forms.RadioButton
        Friend WithEvents OverwriteRadio As System.Windows.Forms.RadioButton
        Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
        Friend WithEvents SubtitleLabel As System.Windows.Forms.Label
        Friend WithEvents NoteLabel As System.Windows.Forms.Label
    End Class
End Namespace
