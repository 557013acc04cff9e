Namespace Pelvera.Office.Application.Schedule
Partial Class ScheduleMonthOptionsDialog

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkMonthDec As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthNov As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthOct As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthSep As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthAug As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthJul As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthJun As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthMay As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthApr As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthMar As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthFeb As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthJan As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.chkMonthDec = New System.Windows.Forms.CheckBox()
        Me.chkMonthNov = New System.Windows.Forms.CheckBox()
        Me.chkMonthOct = New System.Windows.Forms.CheckBox()
        Me.chkMonthSep = New System.Windows.Forms.CheckBox()
        Me.chkMonthAug = New System.Windows.Forms.CheckBox()
        Me.chkMonthJul = New System.Windows.Forms.CheckBox()
        Me.chkMonthJun = New System.Windows.Forms.CheckBox()
        Me.chkMonthMay = New System.Windows.Forms.CheckBox()
        Me.chkMonthApr = New System.Windows.Forms.CheckBox()
        Me.chkMonthMar = New System.Windows.Forms.CheckBox()
        Me.chkMonthFeb = New System.Windows.Forms.CheckBox()
        Me.chkMonthJan = New System.Windows.Forms.CheckBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'chkMonthDec
        '
        Me.chkMonthDec.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthDec.Checked = True
        Me.chkMonthDec.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthDec.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMonthDec.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMonthDec.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthDec.Location = New System.Drawing.Point(176, 202)
        Me.chkMonthDec.Name = "chkMonthDec"
        Me.chkMonthDec.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMonthDec.Size = New System.Drawing.Size(96, 17)
        Me.chkMonthDec.TabIndex = 42
        Me.chkMonthDec.Tag = "12"
        Me.chkMonthDec.Text = "&December"
        '
        'chkMonthNov
        '
        Me.chkMonthNov.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthNov.Checked = True
        Me.chkMonthNov.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthNov.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMonthNov.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMonthNov.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthNov.Location = New System.Drawing.Point(176, 170)
        Me.chkMonthNov.Name = "chkMonthNov"
        Me.chkMonthNov.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMonthNov.Size = New System.Drawing.Size(96, 17)
        Me.chkMonthNov.TabIndex = 41
        Me.chkMonthNov.Tag = "11"
        Me.chkMonthNov.Text = "&November"
        '
        'chkMonthOct
        '
        Me.chkMonthOct.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthOct.Checked = True
        Me.chkMonthOct.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthOct.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMonthOct.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMonthOct.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthOct.Location = New System.Drawing.Point(176, 138)
        Me.chkMonthOct.Name = "chkMonthOct"
        Me.chkMonthOct.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMonthOct.Size = New System.Drawing.Size(88, 17)
        Me.chkMonthOct.TabIndex = 40
        Me.chkMonthOct.Tag = "10"
        Me.chkMonthOct.Text = "&October"
        '
        'chkMonthSep
        '
        Me.chkMonthSep.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthSep.Checked = True
        Me.chkMonthSep.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthSep.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMonthSep.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMonthSep.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthSep.Location = New System.Drawing.Point(176, 106)
        Me.chkMonthSep.Name = "chkMonthSep"
        Me.chkMonthSep.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMonthSep.Size = New System.Drawing.Size(96, 17)
        Me.chkMonthSep.TabIndex = 39
        Me.chkMonthSep.Tag = "9"
        Me.chkMonthSep.Text = "&September"
        '
        'chkMonthAug
        '
        Me.chkMonthAug.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthAug.Checked = True
        Me.chkMonthAug.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthAug.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMonthAug.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMonthAug.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthAug.Location = New System.Drawing.Point(176, 74)
        Me.chkMonthAug.Name = "chkMonthAug"
        Me.chkMonthAug.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMonthAug.Size = New System.Drawing.Size(72, 17)
        Me.chkMonthAug.TabIndex = 38
        Me.chkMonthAug.Tag = "8"
        Me.chkMonthAug.Text = "Au&gust"
        '
        'chkMonthJul
        '
        Me.chkMonthJul.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthJul.Checked = True
        Me.chkMonthJul.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthJul.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMonthJul.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMonthJul.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthJul.Location = New System.Drawing.Point(176, 42)
        Me.chkMonthJul.Name = "chkMonthJul"
        Me.chkMonthJul.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMonthJul.Size = New System.Drawing.Size(80, 17)
        Me.chkMonthJul.TabIndex = 37
        Me.chkMonthJul.Tag = "7"
        Me.chkMonthJul.Text = "Ju&ly"
        '
        'chkMonthJun
        '
        Me.chkMonthJun.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthJun.Checked = True
        Me.chkMonthJun.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthJun.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMonthJun.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMonthJun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthJun.Location = New System.Drawing.Point(24, 202)
        Me.chkMonthJun.Name = "chkMonthJun"
        Me.chkMonthJun.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMonthJun.Size = New System.Drawing.Size(56, 17)
        Me.chkMonthJun.TabIndex = 36
        Me.chkMonthJun.Tag = "6"
        Me.chkMonthJun.Text = "J&une"
        '
        'chkMonthMay
        '
        Me.chkMonthMay.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthMay.Checked = True
        Me.chkMonthMay.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthMay.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMonthMay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMonthMay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthMay.Location = New System.Drawing.Point(24, 170)
        Me.chkMonthMay.Name = "chkMonthMay"
        Me.chkMonthMay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMonthMay.Size = New System.Drawing.Size(49, 17)
        Me.chkMonthMay.TabIndex = 35
        Me.chkMonthMay.Tag = "5"
        Me.chkMonthMay.Text = "Ma&y"
        '
        'chkMonthApr
        '
        Me.chkMonthApr.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthApr.Checked = True
        Me.chkMonthApr.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthApr.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMonthApr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMonthApr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthApr.Location = New System.Drawing.Point(24, 138)
        Me.chkMonthApr.Name = "chkMonthApr"
        Me.chkMonthApr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMonthApr.Size = New System.Drawing.Size(49, 17)
        Me.chkMonthApr.TabIndex = 34
        Me.chkMonthApr.Tag = "4"
        Me.chkMonthApr.Text = "&April"
        '
        'chkMonthMar
        '
        Me.chkMonthMar.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthMar.Checked = True
        Me.chkMonthMar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthMar.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMonthMar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMonthMar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthMar.Location = New System.Drawing.Point(24, 106)
        Me.chkMonthMar.Name = "chkMonthMar"
        Me.chkMonthMar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMonthMar.Size = New System.Drawing.Size(57, 17)
        Me.chkMonthMar.TabIndex = 33
        Me.chkMonthMar.Tag = "3"
        Me.chkMonthMar.Text = "&March"
        '
        'chkMonthFeb
        '
        Me.chkMonthFeb.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthFeb.Checked = True
        Me.chkMonthFeb.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthFeb.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMonthFeb.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMonthFeb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthFeb.Location = New System.Drawing.Point(24, 74)
        Me.chkMonthFeb.Name = "chkMonthFeb"
        Me.chkMonthFeb.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMonthFeb.Size = New System.Drawing.Size(72, 17)
        Me.chkMonthFeb.TabIndex = 32
        Me.chkMonthFeb.Tag = "2"
        Me.chkMonthFeb.Text = "&February"
        '
        'chkMonthJan
        '
        Me.chkMonthJan.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthJan.Checked = True
        Me.chkMonthJan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthJan.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMonthJan.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMonthJan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthJan.Location = New System.Drawing.Point(24, 42)
        Me.chkMonthJan.Name = "chkMonthJan"
        Me.chkMonthJan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMonthJan.Size = New System.Drawing.Size(65, 17)
        Me.chkMonthJan.TabIndex = 31
        Me.chkMonthJan.Tag = "1"
        Me.chkMonthJan.Text = "&January"
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblDescription.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDescription.Location = New System.Drawing.Point(11, 10)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDescription.Size = New System.Drawing.Size(273, 17)
        Me.lblDescription.TabIndex = 30
        Me.lblDescription.Text = "Please select the months you would like the task to run"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(204, 236)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 44
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(120, 236)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 43
        Me.cmdOK.Text = "OK"
        '
        'ScheduleMonthOptionsDialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(294, 268)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.chkMonthJan)
        Me.Controls.Add(Me.chkMonthFeb)
        Me.Controls.Add(Me.chkMonthMar)
        Me.Controls.Add(Me.chkMonthApr)
        Me.Controls.Add(Me.chkMonthMay)
        Me.Controls.Add(Me.chkMonthJun)
        Me.Controls.Add(Me.chkMonthJul)
        Me.Controls.Add(Me.chkMonthAug)
        Me.Controls.Add(Me.chkMonthSep)
        Me.Controls.Add(Me.chkMonthOct)
        Me.Controls.Add(Me.chkMonthNov)
        Me.Controls.Add(Me.chkMonthDec)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ScheduleMonthOptionsDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Months"
        Me.ResumeLayout(False)

    End Sub

End Class

End Namespace
