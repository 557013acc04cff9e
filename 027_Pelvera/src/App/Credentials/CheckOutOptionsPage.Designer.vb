Namespace App.Credentials
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckOutOptionsPage
    Inherits ReportData.WizardPageBase

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CheckOutOptionsPage))
        Me.ExistingFileGroup = New System.Windows.Forms.GroupBox
        Me.ExistingFileKeepRadio = New System.Windows.Forms.RadioButton
        Me.ExistingFileReplaceRadio = New System.Windows.Forms.RadioButton
        Me.CheckedOutGroup = New System.Windows.Forms.GroupBox
        Me.CheckedOutThirdRadio = New System.Windows.Forms.RadioButton
        Me.CheckedOutFirstRadio = New System.Windows.Forms.RadioButton
        Me.CheckedOutSecondRadio = New System.Windows.Forms.RadioButton
        Me.ReasonTextBox = New System.Windows.Forms.TextBox
        Me.ReasonLabel = New System.Windows.Forms.Label
        Me.EditButton = New System.Windows.Forms.Button
        Me.PromptOnCheckOutCheckBox = New System.Windows.Forms.CheckBox
        Me.HeadingLabel = New System.Windows.Forms.Label
        Me.ExistingFileGroup.SuspendLayout()
        Me.CheckedOutGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'ExistingFileGroup
        '
        Me.ExistingFileGroup.Controls.Add(Me.ExistingFileKeepRadio)
        Me.ExistingFileGroup.Controls.Add(Me.ExistingFileReplaceRadio)
        Me.ExistingFileGroup.Location = New System.Drawing.Point(20, -3)
        Me.ExistingFileGroup.Name = App.Wizard.Strings2.ExistingFileGroupName
        Me.ExistingFileGroup.Size = New System.Drawing.Size(503, 78)
        Me.ExistingFileGroup.TabIndex = 1
        Me.ExistingFileGroup.TabStop = False
        Me.ExistingFileGroup.Text = App.Wizard.Strings2.ExistingFileGroupText
        '
        'ExistingFileKeepRadio
        '
        Me.ExistingFileKeepRadio.AutoSize = True
        Me.ExistingFileKeepRadio.Checked = True
        Me.ExistingFileKeepRadio.Location = New System.Drawing.Point(21, 21)
        Me.ExistingFileKeepRadio.Name = App.Wizard.Strings2.ExistingFileKeepRadioName
        Me.ExistingFileKeepRadio.Size = New System.Drawing.Size(302, 17)
        Me.ExistingFileKeepRadio.TabIndex = 0
        Me.ExistingFileKeepRadio.TabStop = True
        Me.ExistingFileKeepRadio.Text = App.Wizard.Strings2.ExistingFileKeepRadioText
        Me.ExistingFileKeepRadio.UseVisualStyleBackColor = True
        '
        'ExistingFileReplaceRadio
        '
        Me.ExistingFileReplaceRadio.AutoSize = True
        Me.ExistingFileReplaceRadio.Location = New System.Drawing.Point(21, 44)
        Me.ExistingFileReplaceRadio.Name = App.Wizard.Strings2.ExistingFileReplaceRadioName
        Me.ExistingFileReplaceRadio.Size = New System.Drawing.Size(326, 17)
        Me.ExistingFileReplaceRadio.TabIndex = 1
        Me.ExistingFileReplaceRadio.TabStop = True
        Me.ExistingFileReplaceRadio.Text = App.Wizard.Strings2.ExistingFileReplaceRadioText
        Me.ExistingFileReplaceRadio.UseVisualStyleBackColor = True
        '
        'CheckedOutGroup
        '
        Me.CheckedOutGroup.Controls.Add(Me.CheckedOutThirdRadio)
        Me.CheckedOutGroup.Controls.Add(Me.CheckedOutFirstRadio)
        Me.CheckedOutGroup.Controls.Add(Me.CheckedOutSecondRadio)
        Me.CheckedOutGroup.Location = New System.Drawing.Point(20, 80)
        Me.CheckedOutGroup.Name = App.Wizard.Strings2.CheckedOutGroupName
        Me.CheckedOutGroup.Size = New System.Drawing.Size(503, 97)
        Me.CheckedOutGroup.TabIndex = 2
        Me.CheckedOutGroup.TabStop = False
        Me.CheckedOutGroup.Text = App.Wizard.Strings2.CheckedOutGroupText
        '
        'CheckedOutThirdRadio
        '
        Me.CheckedOutThirdRadio.AutoSize = True
        Me.CheckedOutThirdRadio.Location = New System.Drawing.Point(21, 67)
        Me.CheckedOutThirdRadio.Name = App.Wizard.Strings2.CheckedOutThirdRadioName
        Me.CheckedOutThirdRadio.Size = New System.Drawing.Size(181, 17)
        Me.CheckedOutThirdRadio.TabIndex = 2
        Me.CheckedOutThirdRadio.TabStop = True
        Me.CheckedOutThirdRadio.Text = App.Wizard.Strings2.CheckedOutThirdRadioText
        Me.CheckedOutThirdRadio.UseVisualStyleBackColor = True
        '
        'CheckedOutFirstRadio
        '
        Me.CheckedOutFirstRadio.AutoSize = True
        Me.CheckedOutFirstRadio.Checked = True
        Me.CheckedOutFirstRadio.Location = New System.Drawing.Point(21, 21)
        Me.CheckedOutFirstRadio.Name = App.Wizard.Strings2.CheckedOutFirstRadioName
        Me.CheckedOutFirstRadio.Size = New System.Drawing.Size(79, 17)
        Me.CheckedOutFirstRadio.TabIndex = 0
        Me.CheckedOutFirstRadio.TabStop = True
        Me.CheckedOutFirstRadio.Text = App.Wizard.Strings2.CheckedOutFirstRadioText
        Me.CheckedOutFirstRadio.UseVisualStyleBackColor = True
        '
        'CheckedOutSecondRadio
        '
        Me.CheckedOutSecondRadio.AutoSize = True
        Me.CheckedOutSecondRadio.Location = New System.Drawing.Point(21, 44)
        Me.CheckedOutSecondRadio.Name = App.Wizard.Strings2.CheckedOutSecondRadioName
        Me.CheckedOutSecondRadio.Size = New System.Drawing.Size(143, 17)
        Me.CheckedOutSecondRadio.TabIndex = 1
        Me.CheckedOutSecondRadio.TabStop = True
        Me.CheckedOutSecondRadio.Text = App.Wizard.Strings2.CheckedOutSecondRadioText
        Me.CheckedOutSecondRadio.UseVisualStyleBackColor = True
        '
        'ReasonTextBox
        '
        Me.ReasonTextBox.Location = New System.Drawing.Point(185, 261)
        Me.ReasonTextBox.Name = App.Wizard.Strings2.ReasonTextBoxName
        Me.ReasonTextBox.Size = New System.Drawing.Size(334, 21)
        Me.ReasonTextBox.TabIndex = 26
        Me.ReasonTextBox.Text = App.Wizard.Strings2.ReasonTextBoxText
        Me.ReasonTextBox.Visible = False
        '
        'ReasonLabel
        '
        Me.ReasonLabel.AutoSize = True
        Me.ReasonLabel.Font = New System.Drawing.Font(App.Wizard.Strings2.DefaultFontName, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReasonLabel.Location = New System.Drawing.Point(17, 264)
        Me.ReasonLabel.Name = App.Wizard.Strings2.ReasonLabelName
        Me.ReasonLabel.Size = New System.Drawing.Size(165, 13)
        Me.ReasonLabel.TabIndex = 25
        Me.ReasonLabel.Text = App.Wizard.Strings2.ReasonLabelText
        Me.ReasonLabel.Visible = False
        '
        'EditButton
        '
        Me.EditButton.Location = New System.Drawing.Point(524, 259)
        Me.EditButton.Name = App.Wizard.Strings2.EditButtonName
        Me.EditButton.Size = New System.Drawing.Size(27, 23)
        Me.EditButton.TabIndex = 27
        Me.EditButton.Text = App.Wizard.Strings2.EditButtonText
        Me.EditButton.UseVisualStyleBackColor = True
        Me.EditButton.Visible = False
        '
        'PromptOnCheckOutCheckBox
        '
        Me.PromptOnCheckOutCheckBox.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.PromptOnCheckOutCheckBox.Location = New System.Drawing.Point(41, 212)
        Me.PromptOnCheckOutCheckBox.Name = App.Wizard.Strings2.PromptOnCheckOutCheckBoxName
        Me.PromptOnCheckOutCheckBox.Size = New System.Drawing.Size(574, 31)
        Me.PromptOnCheckOutCheckBox.TabIndex = 2
        Me.PromptOnCheckOutCheckBox.Text = resources.GetString(App.Wizard.Strings2.PromptOnCheckOutCheckBoxTextKey)
        Me.PromptOnCheckOutCheckBox.UseVisualStyleBackColor = True
        Me.PromptOnCheckOutCheckBox.Visible = False
        '
        'HeadingLabel
        '
        Me.HeadingLabel.AutoSize = True
        Me.HeadingLabel.Font = New System.Drawing.Font(App.Wizard.Strings2.DefaultFontName, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeadingLabel.Location = New System.Drawing.Point(17, 191)
        Me.HeadingLabel.Name = App.Wizard.Strings2.HeadingLabelName
        Me.HeadingLabel.Size = New System.Drawing.Size(108, 13)
        Me.HeadingLabel.TabIndex = 28
        Me.HeadingLabel.Text = App.Wizard.Strings2.HeadingLabelText
        Me.HeadingLabel.Visible = False
        '
        'CheckOutOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.HeadingLabel)
        Me.Controls.Add(Me.EditButton)
        Me.Controls.Add(Me.ReasonTextBox)
        Me.Controls.Add(Me.PromptOnCheckOutCheckBox)
        Me.Controls.Add(Me.ReasonLabel)
        Me.Controls.Add(Me.ExistingFileGroup)
        Me.Controls.Add(Me.CheckedOutGroup)
        Me.SetPageDescription(App.Wizard.Strings2.CheckOutPageDescription)
        Me.Name = App.Wizard.Strings2.CheckOutOptionsPageName
        Me.Size = New System.Drawing.Size(630, 307)
        Me.SetPageTitle(App.Wizard.Strings2.CheckOutPageTitle)
        Me.ExistingFileGroup.ResumeLayout(False)
        Me.ExistingFileGroup.PerformLayout()
        Me.CheckedOutGroup.ResumeLayout(False)
        Me.CheckedOutGroup.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ExistingFileGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ExistingFileKeepRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ExistingFileReplaceRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CheckedOutGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CheckedOutThirdRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CheckedOutFirstRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CheckedOutSecondRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ReasonTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ReasonLabel As System.Windows.Forms.Label
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents PromptOnCheckOutCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents HeadingLabel As System.Windows.Forms.Label

End Class
End Namespace
