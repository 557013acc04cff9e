Namespace App.Credentials
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class ImportSourcePage2
        Inherits ReportData.WizardPageBase

        'UserControl overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.TitleLabel = New System.Windows.Forms.Label()
            Me.DescriptionLabel = New System.Windows.Forms.Label()
            Me.AddRadio = New System.Windows.Forms.RadioButton()
            Me.EditRadio = New System.Windows.Forms.RadioButton()
            Me.EditButton = New System.Windows.Forms.Button()
            Me.AddButton = New System.Windows.Forms.Button()
            Me.SecondaryOptionRadio = New System.Windows.Forms.RadioButton()
            Me.PrimaryOptionRadio = New System.Windows.Forms.RadioButton()
            Me.OptionsGroup = New System.Windows.Forms.GroupBox()
            Me.WarningLabel = New System.Windows.Forms.Label()
            Me.DetailLabel = New System.Windows.Forms.Label()
            Me.ConfirmCheckBox = New System.Windows.Forms.CheckBox()
            Me.OptionsGroup.SuspendLayout()
            Me.SuspendLayout()
            '
            'TitleLabel
            '
            Me.TitleLabel.Location = New System.Drawing.Point(27, 20)
            Me.TitleLabel.Name = "Label7"
            Me.TitleLabel.Size = New System.Drawing.Size(330, 29)
            Me.TitleLabel.TabIndex = 0
            Me.TitleLabel.Text = "Specify the source of tasks"
            '
            'DescriptionLabel
            '
            Me.DescriptionLabel.Location = New System.Drawing.Point(27, 69)
            Me.DescriptionLabel.Name = "Label8"
            Me.DescriptionLabel.Size = New System.Drawing.Size(330, 26)
            Me.DescriptionLabel.TabIndex = 1
            Me.DescriptionLabel.Text = "Specify the location where the Source List and Destination List will get created." & _
        ""
            '
            'AddRadio
            '
            Me.AddRadio.AutoSize = True
            Me.AddRadio.Checked = True
            Me.AddRadio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.AddRadio.Location = New System.Drawing.Point(11, 0)
            Me.AddRadio.Name = "RadioButton1"
            Me.AddRadio.Size = New System.Drawing.Size(284, 17)
            Me.AddRadio.TabIndex = 2
            Me.AddRadio.TabStop = True
            Me.AddRadio.Text = "Use the following lists and libraries"
            Me.AddRadio.UseVisualStyleBackColor = True
            '
            'EditRadio
            '
            Me.EditRadio.AutoSize = True
            Me.EditRadio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.EditRadio.Location = New System.Drawing.Point(11, 46)
            Me.EditRadio.Name = "RadioButton2"
            Me.EditRadio.Size = New System.Drawing.Size(330, 17)
            Me.EditRadio.TabIndex = 3
            Me.EditRadio.TabStop = True
            Me.EditRadio.Text = "Specify metadata information for the following Destination Document Libraries"
            Me.EditRadio.UseVisualStyleBackColor = True
            '
            'EditButton
            '
            Me.EditButton.Enabled = False
            Me.EditButton.Location = New System.Drawing.Point(418, 46)
            Me.EditButton.Name = "Button1"
            Me.EditButton.Size = New System.Drawing.Size(75, 23)
            Me.EditButton.TabIndex = 4
            Me.EditButton.Text = "Configure"
            Me.EditButton.UseVisualStyleBackColor = True
            '
            'AddButton
            '
            Me.AddButton.Location = New System.Drawing.Point(418, 0)
            Me.AddButton.Name = "Button2"
            Me.AddButton.Size = New System.Drawing.Size(75, 23)
            Me.AddButton.TabIndex = 5
            Me.AddButton.Text = "Configure"
            Me.AddButton.UseVisualStyleBackColor = True
            '
            'SecondaryOptionRadio
            '
            Me.SecondaryOptionRadio.AutoSize = True
            Me.SecondaryOptionRadio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.SecondaryOptionRadio.Location = New System.Drawing.Point(19, 72)
            Me.SecondaryOptionRadio.Name = "RadioButton1"
            Me.SecondaryOptionRadio.Size = New System.Drawing.Size(175, 17)
            Me.SecondaryOptionRadio.TabIndex = 7
            Me.SecondaryOptionRadio.Text = "Configure for irregular patterns"
            Me.SecondaryOptionRadio.UseVisualStyleBackColor = True
            '
            'PrimaryOptionRadio
            '
            Me.PrimaryOptionRadio.AutoSize = True
            Me.PrimaryOptionRadio.Checked = True
            Me.PrimaryOptionRadio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.PrimaryOptionRadio.Location = New System.Drawing.Point(19, 20)
            Me.PrimaryOptionRadio.Name = "RadioButton2"
            Me.PrimaryOptionRadio.Size = New System.Drawing.Size(303, 17)
            Me.PrimaryOptionRadio.TabIndex = 6
            Me.PrimaryOptionRadio.TabStop = True
            Me.PrimaryOptionRadio.Text = "Configure for a pattern where only the last task is repeated"
            Me.PrimaryOptionRadio.UseVisualStyleBackColor = True
            '
            'OptionsGroup
            '
            Me.OptionsGroup.Controls.Add(Me.WarningLabel)
            Me.OptionsGroup.Controls.Add(Me.DetailLabel)
            Me.OptionsGroup.Controls.Add(Me.PrimaryOptionRadio)
            Me.OptionsGroup.Controls.Add(Me.SecondaryOptionRadio)
            Me.OptionsGroup.Location = New System.Drawing.Point(11, 102)
            Me.OptionsGroup.Name = "GroupBox1"
            Me.OptionsGroup.Size = New System.Drawing.Size(482, 122)
            Me.OptionsGroup.TabIndex = 8
            Me.OptionsGroup.TabStop = False
            Me.OptionsGroup.Text = "Advanced options for task information"
            '
            'WarningLabel
            '
            Me.WarningLabel.Location = New System.Drawing.Point(36, 92)
            Me.WarningLabel.Name = "Label2"
            Me.WarningLabel.Size = New System.Drawing.Size(436, 26)
            Me.WarningLabel.TabIndex = 9
            Me.WarningLabel.Text = "Please choose this option if the set of tasks repeating for different packages hav" & _
        "e different number of tasks (i.e) In an irregular pattern."
            '
            'DetailLabel
            '
            Me.DetailLabel.Location = New System.Drawing.Point(36, 40)
            Me.DetailLabel.Name = "Label1"
            Me.DetailLabel.Size = New System.Drawing.Size(436, 32)
            Me.DetailLabel.TabIndex = 8
            Me.DetailLabel.Text = "Please choose this option if the last set of tasks is repeating for a different pa" & _
        "ckages (i.e) In a regular pattern."
            '
            'ConfirmCheckBox
            '
            Me.ConfirmCheckBox.AutoSize = True
            Me.ConfirmCheckBox.Checked = True
            Me.ConfirmCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
            Me.ConfirmCheckBox.Location = New System.Drawing.Point(11, 264)
            Me.ConfirmCheckBox.Name = "CheckBox1"
            Me.ConfirmCheckBox.Size = New System.Drawing.Size(338, 17)
            Me.ConfirmCheckBox.TabIndex = 9
            Me.ConfirmCheckBox.Text = "Tick Mark this option if an additional tasks library needs to be created for sto" & _
        "ring the task histories"
            Me.ConfirmCheckBox.UseVisualStyleBackColor = True
            Me.ConfirmCheckBox.Visible = False
            '
            'ImportSourcePage2
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.Controls.Add(Me.ConfirmCheckBox)
            Me.Controls.Add(Me.OptionsGroup)
            Me.Controls.Add(Me.AddButton)
            Me.Controls.Add(Me.EditButton)
            Me.Controls.Add(Me.EditRadio)
            Me.Controls.Add(Me.AddRadio)
            Me.Controls.Add(Me.DescriptionLabel)
            Me.Controls.Add(Me.TitleLabel)
            Me.Implicits = ""
            Me.Name = "Step2"
            Me.Size = New System.Drawing.Size(630, 307)
            Me.Text = "Specify the task source for the package, Destination Document Libraries and Task " & _
        "information"
            Me.OptionsGroup.ResumeLayout(False)
            Me.OptionsGroup.PerformLayout()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents TitleLabel As System.Windows.Forms.Label
        Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
        Friend WithEvents AddRadio As System.Windows.Forms.RadioButton
        Friend WithEvents EditRadio As System.Windows.Forms.RadioButton
        Friend WithEvents EditButton As System.Windows.Forms.Button
        Friend WithEvents AddButton As System.Windows.Forms.Button
        Friend WithEvents SecondaryOptionRadio As System.Windows.Forms.RadioButton
        Friend WithEvents PrimaryOptionRadio As System.Windows.Forms.RadioButton
        Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
        Friend WithEvents DetailLabel As System.Windows.Forms.Label
        Friend WithEvents WarningLabel As System.Windows.Forms.Label
        Friend WithEvents ConfirmCheckBox As System.Windows.Forms.CheckBox

    End Class
End Namespace
