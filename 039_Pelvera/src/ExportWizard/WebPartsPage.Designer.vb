Namespace ExportWizard
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Friend Class WebPartsPage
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
            TitleLabel = New System.Windows.Forms.Label()
            IncludeAllRadio = New System.Windows.Forms.RadioButton()
            ExcludeRadio = New System.Windows.Forms.RadioButton()
            NoteLabel = New System.Windows.Forms.Label()
            HintLabel = New System.Windows.Forms.Label()
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'TitleLabel
            '
            Me.TitleLabel.AutoSize = True
            Me.TitleLabel.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.TitleLabel.Location = New System.Drawing.Point(10, 6)
            Me.TitleLabel.Name = Strings2.GetTitleLabelName()
            Me.TitleLabel.Size = New System.Drawing.Size(108, 13)
            Me.TitleLabel.TabIndex = 12
            Me.TitleLabel.Text = Strings2.GetWebPartsTitleText()
            '
            'IncludeAllRadio
            '
            Me.IncludeAllRadio.AutoSize = True
            Me.IncludeAllRadio.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.IncludeAllRadio.Location = New System.Drawing.Point(124, 4)
            Me.IncludeAllRadio.Name = Strings2.GetIncludeAllRadioName()
            Me.IncludeAllRadio.Size = New System.Drawing.Size(128, 17)
            Me.IncludeAllRadio.TabIndex = 13
            Me.IncludeAllRadio.TabStop = True
            Me.IncludeAllRadio.Text = Strings2.GetIncludeAllRadioText()
            Me.IncludeAllRadio.UseVisualStyleBackColor = True
            '
            'ExcludeRadio
            '
            Me.ExcludeRadio.AutoSize = True
            Me.ExcludeRadio.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ExcludeRadio.Location = New System.Drawing.Point(124, 50)
            Me.ExcludeRadio.Name = Strings2.GetExcludeRadioName()
            Me.ExcludeRadio.Size = New System.Drawing.Size(129, 17)
            Me.ExcludeRadio.TabIndex = 14
            Me.ExcludeRadio.TabStop = True
            Me.ExcludeRadio.Text = Strings2.GetExcludeRadioText()
            Me.ExcludeRadio.UseVisualStyleBackColor = True
            '
            'NoteLabel
            '
            Me.NoteLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.NoteLabel.Location = New System.Drawing.Point(141, 28)
            Me.NoteLabel.Name = Strings2.GetUrlLabelName()
            Me.NoteLabel.Size = New System.Drawing.Size(380, 15)
            Me.NoteLabel.TabIndex = 18
            Me.NoteLabel.Text = Strings2.GetWebPartsNoteText()
            '
            'HintLabel
            '
            Me.HintLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.HintLabel.Location = New System.Drawing.Point(141, 74)
            Me.HintLabel.Name = Strings2.GetTypeLabelName()
            Me.HintLabel.Size = New System.Drawing.Size(345, 22)
            Me.HintLabel.TabIndex = 19
            Me.HintLabel.Text = Strings2.GetWebPartsHintText()
            '
            'WebPartsPage
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.HintLabel)
            Me.Controls.Add(Me.NoteLabel)
            Me.Controls.Add(Me.ExcludeRadio)
            Me.Controls.Add(Me.IncludeAllRadio)
            Me.Controls.Add(Me.TitleLabel)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.Name = Strings2.GetWebPartsPageName()
            Me.Size = New System.Drawing.Size(630, 310)
            SetTitle(Strings2.GetWebPartsPageTitle())
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

        Friend WithEvents TitleLabel As System.Windows.Forms.Label
        Friend WithEvents IncludeAllRadio As System.Windows.Forms.RadioButton
        Friend WithEvents ExcludeRadio As System.Windows.Forms.RadioButton
        Friend WithEvents NoteLabel As System.Windows.Forms.Label
        Friend WithEvents HintLabel As System.Windows.Forms.Label
    End Class
End Namespace
