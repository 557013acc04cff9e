Imports Pelvera.XPlica.Exporting.Model
Imports System.Windows.Forms

Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SharePointViewsPage
    Inherits WizardViews.WizardPageBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try

    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

        ViewsNoteLabel = New System.Windows.Forms.Label
        ViewsTextBox = New System.Windows.Forms.TextBox
        TitleLabel = New System.Windows.Forms.Label
        SelectViewsRadio = New System.Windows.Forms.RadioButton
        AllViewsRadio = New System.Windows.Forms.RadioButton
        NoViewsRadio = New System.Windows.Forms.RadioButton
        ExistingViewsLabel = New System.Windows.Forms.Label
        ExistingViewsPanel = New System.Windows.Forms.Panel
        KeepExistingRadio = New System.Windows.Forms.RadioButton
        ReplaceExistingRadio = New System.Windows.Forms.RadioButton
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        ExistingViewsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ViewsNoteLabel
        '
        Me.ViewsNoteLabel.Location = New System.Drawing.Point(387, 183)
        Me.ViewsNoteLabel.Name = LabelView_6182
        Me.ViewsNoteLabel.Size = New System.Drawing.Size(304, 28)
        Me.ViewsNoteLabel.TabIndex = 18
        Me.ViewsNoteLabel.Text = ViewAlLabelMsg_9182
        '
        'ViewsTextBox
        '
        Me.ViewsTextBox.Enabled = False
        Me.ViewsTextBox.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ViewsTextBox.Location = New System.Drawing.Point(155, 85)
        Me.ViewsTextBox.Multiline = True
        Me.ViewsTextBox.Name = TxtSelectedView_9128
        Me.ViewsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ViewsTextBox.Size = New System.Drawing.Size(226, 126)
        Me.ViewsTextBox.TabIndex = 17
        Me.ViewsTextBox.Tag = BlankString_9228
        Me.ViewsTextBox.Text = TxtSelectMesssg_9128
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Location = New System.Drawing.Point(8, 4)
        Me.TitleLabel.Name = LabelWhichView_6182
        Me.TitleLabel.Size = New System.Drawing.Size(74, 13)
        Me.TitleLabel.TabIndex = 13
        Me.TitleLabel.Text = LabelWhichView_6182
        '
        'SelectViewsRadio
        '
        Me.SelectViewsRadio.AutoSize = True
        Me.SelectViewsRadio.Location = New System.Drawing.Point(138, 62)
        Me.SelectViewsRadio.Name = RadioValueSelected_1292
        Me.SelectViewsRadio.Size = New System.Drawing.Size(133, 17)
        Me.SelectViewsRadio.TabIndex = 16
        Me.SelectViewsRadio.Text = RadioSelectedView_9128
        Me.SelectViewsRadio.UseVisualStyleBackColor = True
        '
        'AllViewsRadio
        '
        Me.AllViewsRadio.AutoSize = True
        Me.AllViewsRadio.Checked = True
        Me.AllViewsRadio.Location = New System.Drawing.Point(138, 4)
        Me.AllViewsRadio.Name = RadioValueNone_1112
        Me.AllViewsRadio.Size = New System.Drawing.Size(124, 17)
        Me.AllViewsRadio.TabIndex = 14
        Me.AllViewsRadio.TabStop = True
        Me.AllViewsRadio.Text = RadioNoneString_9128
        Me.AllViewsRadio.UseVisualStyleBackColor = True
        '
        'NoViewsRadio
        '
        Me.NoViewsRadio.AutoSize = True
        Me.NoViewsRadio.Location = New System.Drawing.Point(138, 33)
        Me.NoViewsRadio.Name = RadioValueAll_917
        Me.NoViewsRadio.Size = New System.Drawing.Size(103, 17)
        Me.NoViewsRadio.TabIndex = 15
        Me.NoViewsRadio.Text = RadioViewAll_917
        Me.NoViewsRadio.UseVisualStyleBackColor = True
        '
        'ExistingViewsLabel
        '
        Me.ExistingViewsLabel.AutoSize = True
        Me.ExistingViewsLabel.Location = New System.Drawing.Point(5, 250)
        Me.ExistingViewsLabel.Name = LblExisting_91243
        Me.ExistingViewsLabel.Size = New System.Drawing.Size(336, 13)
        Me.ExistingViewsLabel.TabIndex = 19
        Me.ExistingViewsLabel.Text = LblExisting_91243
        '
        'ExistingViewsPanel
        '
        Me.ExistingViewsPanel.Controls.Add(Me.KeepExistingRadio)
        Me.ExistingViewsPanel.Controls.Add(Me.ReplaceExistingRadio)
        Me.ExistingViewsPanel.Location = New System.Drawing.Point(155, 267)
        Me.ExistingViewsPanel.Name = ViewSettingPanel_1212
        Me.ExistingViewsPanel.Size = New System.Drawing.Size(200, 61)
        Me.ExistingViewsPanel.TabIndex = 20
        '
        'KeepExistingRadio
        '
        Me.KeepExistingRadio.AutoSize = True
        Me.KeepExistingRadio.Checked = True
        Me.KeepExistingRadio.Location = New System.Drawing.Point(17, 7)
        Me.KeepExistingRadio.Name = RadioButtonCopySettings1_820
        Me.KeepExistingRadio.Size = New System.Drawing.Size(103, 17)
        Me.KeepExistingRadio.TabIndex = 21
        Me.KeepExistingRadio.TabStop = True
        Me.KeepExistingRadio.Text = RadioButtonCopySettings1_820
        Me.KeepExistingRadio.UseVisualStyleBackColor = True
        '
        'ReplaceExistingRadio
        '
        Me.ReplaceExistingRadio.AutoSize = True
        Me.ReplaceExistingRadio.Location = New System.Drawing.Point(17, 32)
        Me.ReplaceExistingRadio.Name = RadioButtonCopySettings2_820
        Me.ReplaceExistingRadio.Size = New System.Drawing.Size(70, 17)
        Me.ReplaceExistingRadio.TabIndex = 22
        Me.ReplaceExistingRadio.Text = RadioButtonCopySettings2_820
        Me.ReplaceExistingRadio.UseVisualStyleBackColor = True
        '
        'SharePointViewsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ExistingViewsPanel)
        Me.Controls.Add(Me.ExistingViewsLabel)
        Me.Controls.Add(Me.ViewsNoteLabel)
        Me.Controls.Add(Me.ViewsTextBox)
        Me.Controls.Add(Me.TitleLabel)
        Me.Controls.Add(Me.SelectViewsRadio)
        Me.Controls.Add(Me.AllViewsRadio)
        Me.Controls.Add(Me.NoViewsRadio)
        Me.HeaderTitle = ViewHeading_02_912
        Me.Name = FormView
        Me.Size = New System.Drawing.Size(694, 335)
        Me.WhatsThisText = ViewWhatIsThis_02_912
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        ExistingViewsPanel.ResumeLayout(False)
        ExistingViewsPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ViewsNoteLabel As System.Windows.Forms.Label
    Friend WithEvents ViewsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents SelectViewsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents AllViewsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents NoViewsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ExistingViewsLabel As Label
    Friend WithEvents ExistingViewsPanel As Panel
    Friend WithEvents KeepExistingRadio As RadioButton
    Friend WithEvents ReplaceExistingRadio As RadioButton
End Class
End Namespace
