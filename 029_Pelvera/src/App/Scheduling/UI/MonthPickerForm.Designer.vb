Namespace App.Scheduling.UI
Partial Class MonthPickerForm
    Inherits System.Windows.Forms.Form

    ' <summary>
    ' Clean up any resources being used.
    ' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' <summary>
    ' Required designer variable.
    ' </summary>
    Private components As System.ComponentModel.IContainer

    ' <summary>
    ' Required method for Designer support - do not modify
    ' the contents of this method with the code editor.
    ' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.DecemberCheck = New System.Windows.Forms.CheckBox
        Me.NovemberCheck = New System.Windows.Forms.CheckBox
        Me.OctoberCheck = New System.Windows.Forms.CheckBox
        Me.SeptemberCheck = New System.Windows.Forms.CheckBox
        Me.AugustCheck = New System.Windows.Forms.CheckBox
        Me.JulyCheck = New System.Windows.Forms.CheckBox
        Me.JuneCheck = New System.Windows.Forms.CheckBox
        Me.MayCheck = New System.Windows.Forms.CheckBox
        Me.AprilCheck = New System.Windows.Forms.CheckBox
        Me.MarchCheck = New System.Windows.Forms.CheckBox
        Me.FebruaryCheck = New System.Windows.Forms.CheckBox
        Me.JanuaryCheck = New System.Windows.Forms.CheckBox
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.OkBtn = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'DecemberCheck
        '
        Me.DecemberCheck.BackColor = System.Drawing.SystemColors.Control
        Me.DecemberCheck.Checked = True
        Me.DecemberCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DecemberCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.DecemberCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DecemberCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DecemberCheck.Location = New System.Drawing.Point(176, 202)
        Me.DecemberCheck.Name = "chkMonthDec"
        Me.DecemberCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DecemberCheck.Size = New System.Drawing.Size(96, 17)
        Me.DecemberCheck.TabIndex = 42
        Me.DecemberCheck.Tag = "12"
        Me.DecemberCheck.Text = "December"
        '
        'NovemberCheck
        '
        Me.NovemberCheck.BackColor = System.Drawing.SystemColors.Control
        Me.NovemberCheck.Checked = True
        Me.NovemberCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.NovemberCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.NovemberCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.NovemberCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.NovemberCheck.Location = New System.Drawing.Point(176, 170)
        Me.NovemberCheck.Name = "chkMonthNov"
        Me.NovemberCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NovemberCheck.Size = New System.Drawing.Size(96, 17)
        Me.NovemberCheck.TabIndex = 41
        Me.NovemberCheck.Tag = "11"
        Me.NovemberCheck.Text = "November"
        '
        'OctoberCheck
        '
        Me.OctoberCheck.BackColor = System.Drawing.SystemColors.Control
        Me.OctoberCheck.Checked = True
        Me.OctoberCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OctoberCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.OctoberCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OctoberCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OctoberCheck.Location = New System.Drawing.Point(176, 138)
        Me.OctoberCheck.Name = "chkMonthOct"
        Me.OctoberCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OctoberCheck.Size = New System.Drawing.Size(88, 17)
        Me.OctoberCheck.TabIndex = 40
        Me.OctoberCheck.Tag = "10"
        Me.OctoberCheck.Text = "October"
        '
        'SeptemberCheck
        '
        Me.SeptemberCheck.BackColor = System.Drawing.SystemColors.Control
        Me.SeptemberCheck.Checked = True
        Me.SeptemberCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SeptemberCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.SeptemberCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SeptemberCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SeptemberCheck.Location = New System.Drawing.Point(176, 106)
        Me.SeptemberCheck.Name = "chkMonthSep"
        Me.SeptemberCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SeptemberCheck.Size = New System.Drawing.Size(96, 17)
        Me.SeptemberCheck.TabIndex = 39
        Me.SeptemberCheck.Tag = "9"
        Me.SeptemberCheck.Text = "September"
        '
        'AugustCheck
        '
        Me.AugustCheck.BackColor = System.Drawing.SystemColors.Control
        Me.AugustCheck.Checked = True
        Me.AugustCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AugustCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.AugustCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AugustCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AugustCheck.Location = New System.Drawing.Point(176, 74)
        Me.AugustCheck.Name = "chkMonthAug"
        Me.AugustCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AugustCheck.Size = New System.Drawing.Size(72, 17)
        Me.AugustCheck.TabIndex = 38
        Me.AugustCheck.Tag = "8"
        Me.AugustCheck.Text = "August"
        '
        'JulyCheck
        '
        Me.JulyCheck.BackColor = System.Drawing.SystemColors.Control
        Me.JulyCheck.Checked = True
        Me.JulyCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.JulyCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.JulyCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.JulyCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.JulyCheck.Location = New System.Drawing.Point(176, 42)
        Me.JulyCheck.Name = "chkMonthJul"
        Me.JulyCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.JulyCheck.Size = New System.Drawing.Size(80, 17)
        Me.JulyCheck.TabIndex = 37
        Me.JulyCheck.Tag = "7"
        Me.JulyCheck.Text = "July"
        '
        'JuneCheck
        '
        Me.JuneCheck.BackColor = System.Drawing.SystemColors.Control
        Me.JuneCheck.Checked = True
        Me.JuneCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.JuneCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.JuneCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.JuneCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.JuneCheck.Location = New System.Drawing.Point(24, 202)
        Me.JuneCheck.Name = "chkMonthJun"
        Me.JuneCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.JuneCheck.Size = New System.Drawing.Size(56, 17)
        Me.JuneCheck.TabIndex = 36
        Me.JuneCheck.Tag = "6"
        Me.JuneCheck.Text = "June"
        '
        'MayCheck
        '
        Me.MayCheck.BackColor = System.Drawing.SystemColors.Control
        Me.MayCheck.Checked = True
        Me.MayCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MayCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.MayCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.MayCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MayCheck.Location = New System.Drawing.Point(24, 170)
        Me.MayCheck.Name = "chkMonthMay"
        Me.MayCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MayCheck.Size = New System.Drawing.Size(49, 17)
        Me.MayCheck.TabIndex = 35
        Me.MayCheck.Tag = "5"
        Me.MayCheck.Text = "May"
        '
        'AprilCheck
        '
        Me.AprilCheck.BackColor = System.Drawing.SystemColors.Control
        Me.AprilCheck.Checked = True
        Me.AprilCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AprilCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.AprilCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AprilCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AprilCheck.Location = New System.Drawing.Point(24, 138)
        Me.AprilCheck.Name = "chkMonthApr"
        Me.AprilCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AprilCheck.Size = New System.Drawing.Size(49, 17)
        Me.AprilCheck.TabIndex = 34
        Me.AprilCheck.Tag = "4"
        Me.AprilCheck.Text = "April"
        '
        'MarchCheck
        '
        Me.MarchCheck.BackColor = System.Drawing.SystemColors.Control
        Me.MarchCheck.Checked = True
        Me.MarchCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MarchCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.MarchCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.MarchCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MarchCheck.Location = New System.Drawing.Point(24, 106)
        Me.MarchCheck.Name = "chkMonthMar"
        Me.MarchCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MarchCheck.Size = New System.Drawing.Size(57, 17)
        Me.MarchCheck.TabIndex = 33
        Me.MarchCheck.Tag = "3"
        Me.MarchCheck.Text = "March"
        '
        'FebruaryCheck
        '
        Me.FebruaryCheck.BackColor = System.Drawing.SystemColors.Control
        Me.FebruaryCheck.Checked = True
        Me.FebruaryCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FebruaryCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.FebruaryCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FebruaryCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FebruaryCheck.Location = New System.Drawing.Point(24, 74)
        Me.FebruaryCheck.Name = "chkMonthFeb"
        Me.FebruaryCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FebruaryCheck.Size = New System.Drawing.Size(72, 17)
        Me.FebruaryCheck.TabIndex = 32
        Me.FebruaryCheck.Tag = "2"
        Me.FebruaryCheck.Text = "February"
        '
        'JanuaryCheck
        '
        Me.JanuaryCheck.BackColor = System.Drawing.SystemColors.Control
        Me.JanuaryCheck.Checked = True
        Me.JanuaryCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.JanuaryCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.JanuaryCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.JanuaryCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.JanuaryCheck.Location = New System.Drawing.Point(24, 42)
        Me.JanuaryCheck.Name = "chkMonthJan"
        Me.JanuaryCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.JanuaryCheck.Size = New System.Drawing.Size(65, 17)
        Me.JanuaryCheck.TabIndex = 31
        Me.JanuaryCheck.Tag = "1"
        Me.JanuaryCheck.Text = "January"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.Control
        Me.DescriptionLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.DescriptionLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DescriptionLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DescriptionLabel.Location = New System.Drawing.Point(11, 10)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DescriptionLabel.Size = New System.Drawing.Size(273, 17)
        Me.DescriptionLabel.TabIndex = 30
        Me.DescriptionLabel.Text = "Select the month(s) during which this setting should be executed"
        '
        'CancelBtn
        '
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CancelBtn.Location = New System.Drawing.Point(204, 236)
        Me.CancelBtn.Name = "cmdCancel"
        Me.CancelBtn.TabIndex = 44
        Me.CancelBtn.Text = "&Cancel"
        '
        'OkBtn
        '
        Me.OkBtn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OkBtn.Location = New System.Drawing.Point(120, 236)
        Me.OkBtn.Name = "cmdOK"
        Me.OkBtn.TabIndex = 43
        Me.OkBtn.Text = "&OK"
        '
        'MonthPickerForm
        '
        Me.AcceptButton = Me.OkBtn
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(294, 268)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.JanuaryCheck)
        Me.Controls.Add(Me.FebruaryCheck)
        Me.Controls.Add(Me.MarchCheck)
        Me.Controls.Add(Me.AprilCheck)
        Me.Controls.Add(Me.MayCheck)
        Me.Controls.Add(Me.JuneCheck)
        Me.Controls.Add(Me.JulyCheck)
        Me.Controls.Add(Me.AugustCheck)
        Me.Controls.Add(Me.SeptemberCheck)
        Me.Controls.Add(Me.OctoberCheck)
        Me.Controls.Add(Me.NovemberCheck)
        Me.Controls.Add(Me.DecemberCheck)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OkBtn)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MonthSelection"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Month(s)"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents OkBtn As System.Windows.Forms.Button
    Friend WithEvents DecemberCheck As System.Windows.Forms.CheckBox
    Friend WithEvents NovemberCheck As System.Windows.Forms.CheckBox
    Friend WithEvents OctoberCheck As System.Windows.Forms.CheckBox
    Friend WithEvents SeptemberCheck As System.Windows.Forms.CheckBox
    Friend WithEvents AugustCheck As System.Windows.Forms.CheckBox
    Friend WithEvents JulyCheck As System.Windows.Forms.CheckBox
    Friend WithEvents JuneCheck As System.Windows.Forms.CheckBox
    Friend WithEvents MayCheck As System.Windows.Forms.CheckBox
    Friend WithEvents AprilCheck As System.Windows.Forms.CheckBox
    Friend WithEvents MarchCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FebruaryCheck As System.Windows.Forms.CheckBox
    Friend WithEvents JanuaryCheck As System.Windows.Forms.CheckBox

End Class
End Namespace
