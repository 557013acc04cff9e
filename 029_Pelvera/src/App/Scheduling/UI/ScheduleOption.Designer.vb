Namespace App.Scheduling.UI
Partial Class ScheduleOption
    Inherits System.Windows.Forms.Form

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkEndDate = New System.Windows.Forms.CheckBox
        Me.EndDatePicker = New System.Windows.Forms.DateTimePicker
        Me.lblStartDate = New System.Windows.Forms.Label
        Me.StartDatePicker = New System.Windows.Forms.DateTimePicker
        Me.RepeatGroupBox = New System.Windows.Forms.GroupBox
        Me.DurationLabel = New System.Windows.Forms.Label
        Me.MinuteUpDown = New System.Windows.Forms.NumericUpDown
        Me.HourUpDown = New System.Windows.Forms.NumericUpDown
        Me.EveryUpDown = New System.Windows.Forms.NumericUpDown
        Me.chkStopTaskIfStillRunning = New System.Windows.Forms.CheckBox
        Me.chkRepeatTask = New System.Windows.Forms.CheckBox
        Me.cmbEvery = New System.Windows.Forms.ComboBox
        Me.lblUntil = New System.Windows.Forms.Label
        Me.lblEvery = New System.Windows.Forms.Label
        Me.lblHours = New System.Windows.Forms.Label
        Me.lblMinutes = New System.Windows.Forms.Label
        Me.OkButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.RepeatGroupBox.SuspendLayout()
        CType(Me.MinuteUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HourUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EveryUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkEndDate
        '
        Me.chkEndDate.BackColor = System.Drawing.SystemColors.Control
        Me.chkEndDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkEndDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEndDate.Location = New System.Drawing.Point(8, 40)
        Me.chkEndDate.Name = "chkEndDate"
        Me.chkEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkEndDate.Size = New System.Drawing.Size(74, 17)
        Me.chkEndDate.TabIndex = 9
        Me.chkEndDate.Text = "End Date:"
        '
        'dtpEndDate
        '
        Me.EndDatePicker.Location = New System.Drawing.Point(116, 40)
        Me.EndDatePicker.Name = "dtpEndDate"
        Me.EndDatePicker.Size = New System.Drawing.Size(185, 21)
        Me.EndDatePicker.TabIndex = 10
        '
        'lblStartDate
        '
        Me.lblStartDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblStartDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStartDate.Location = New System.Drawing.Point(24, 12)
        Me.lblStartDate.Name = "lblStartDate"
        Me.lblStartDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStartDate.Size = New System.Drawing.Size(58, 17)
        Me.lblStartDate.TabIndex = 7
        Me.lblStartDate.Text = "Start Date:"
        '
        'dtpStartDate
        '
        Me.StartDatePicker.Location = New System.Drawing.Point(116, 12)
        Me.StartDatePicker.Name = "dtpStartDate"
        Me.StartDatePicker.Size = New System.Drawing.Size(185, 21)
        Me.StartDatePicker.TabIndex = 8
        '
        'grpRepeatTask
        '
        Me.RepeatGroupBox.Controls.Add(Me.DurationLabel)
        Me.RepeatGroupBox.Controls.Add(Me.MinuteUpDown)
        Me.RepeatGroupBox.Controls.Add(Me.HourUpDown)
        Me.RepeatGroupBox.Controls.Add(Me.EveryUpDown)
        Me.RepeatGroupBox.Controls.Add(Me.chkStopTaskIfStillRunning)
        Me.RepeatGroupBox.Controls.Add(Me.chkRepeatTask)
        Me.RepeatGroupBox.Controls.Add(Me.cmbEvery)
        Me.RepeatGroupBox.Controls.Add(Me.lblUntil)
        Me.RepeatGroupBox.Controls.Add(Me.lblEvery)
        Me.RepeatGroupBox.Controls.Add(Me.lblHours)
        Me.RepeatGroupBox.Controls.Add(Me.lblMinutes)
        Me.RepeatGroupBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RepeatGroupBox.Location = New System.Drawing.Point(8, 68)
        Me.RepeatGroupBox.Name = "grpRepeatTask"
        Me.RepeatGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RepeatGroupBox.Size = New System.Drawing.Size(334, 129)
        Me.RepeatGroupBox.TabIndex = 11
        Me.RepeatGroupBox.TabStop = False
        '
        'lblDuration
        '
        Me.DurationLabel.Enabled = False
        Me.DurationLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DurationLabel.Location = New System.Drawing.Point(50, 65)
        Me.DurationLabel.Name = "lblDuration"
        Me.DurationLabel.Size = New System.Drawing.Size(56, 14)
        Me.DurationLabel.TabIndex = 5
        Me.DurationLabel.Text = "Duration:"
        '
        'nudMinute
        '
        Me.MinuteUpDown.Enabled = False
        Me.MinuteUpDown.Location = New System.Drawing.Point(208, 62)
        Me.MinuteUpDown.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.MinuteUpDown.Name = "nudMinute"
        Me.MinuteUpDown.Size = New System.Drawing.Size(48, 21)
        Me.MinuteUpDown.TabIndex = 8
        Me.MinuteUpDown.Tag = "nudEvery"
        Me.MinuteUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nudHour
        '
        Me.HourUpDown.Enabled = False
        Me.HourUpDown.Location = New System.Drawing.Point(108, 62)
        Me.HourUpDown.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.HourUpDown.Name = "nudHour"
        Me.HourUpDown.Size = New System.Drawing.Size(53, 21)
        Me.HourUpDown.TabIndex = 6
        Me.HourUpDown.Tag = "nudMinute"
        Me.HourUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nudEvery
        '
        Me.EveryUpDown.Enabled = False
        Me.EveryUpDown.Location = New System.Drawing.Point(54, 25)
        Me.EveryUpDown.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.EveryUpDown.Name = "nudEvery"
        Me.EveryUpDown.Size = New System.Drawing.Size(48, 21)
        Me.EveryUpDown.TabIndex = 2
        Me.EveryUpDown.Tag = "nudMinute"
        Me.EveryUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkStopTaskIfStillRunning
        '
        Me.chkStopTaskIfStillRunning.BackColor = System.Drawing.SystemColors.Control
        Me.chkStopTaskIfStillRunning.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkStopTaskIfStillRunning.Enabled = False
        Me.chkStopTaskIfStillRunning.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkStopTaskIfStillRunning.Location = New System.Drawing.Point(54, 94)
        Me.chkStopTaskIfStillRunning.Name = "chkStopTaskIfStillRunning"
        Me.chkStopTaskIfStillRunning.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkStopTaskIfStillRunning.Size = New System.Drawing.Size(250, 17)
        Me.chkStopTaskIfStillRunning.TabIndex = 10
        Me.chkStopTaskIfStillRunning.Text = "Stop task if it is still running after duration"
        '
        'chkRepeatTask
        '
        Me.chkRepeatTask.BackColor = System.Drawing.SystemColors.Control
        Me.chkRepeatTask.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkRepeatTask.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRepeatTask.Location = New System.Drawing.Point(12, -1)
        Me.chkRepeatTask.Name = "chkRepeatTask"
        Me.chkRepeatTask.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkRepeatTask.Size = New System.Drawing.Size(87, 17)
        Me.chkRepeatTask.TabIndex = 0
        Me.chkRepeatTask.Text = "Repeat Task"
        '
        'cmbEvery
        '
        Me.cmbEvery.BackColor = System.Drawing.SystemColors.Window
        Me.cmbEvery.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbEvery.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEvery.Enabled = False
        Me.cmbEvery.Items.AddRange(New Object() {"Minute", "Hour"})
        Me.cmbEvery.Location = New System.Drawing.Point(108, 24)
        Me.cmbEvery.Name = "cmbEvery"
        Me.cmbEvery.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbEvery.Size = New System.Drawing.Size(97, 21)
        Me.cmbEvery.TabIndex = 3
        '
        'lblUntil
        '
        Me.lblUntil.AutoSize = True
        Me.lblUntil.BackColor = System.Drawing.SystemColors.Control
        Me.lblUntil.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUntil.Enabled = False
        Me.lblUntil.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblUntil.Location = New System.Drawing.Point(14, 64)
        Me.lblUntil.Name = "lblUntil"
        Me.lblUntil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUntil.Size = New System.Drawing.Size(38, 17)
        Me.lblUntil.TabIndex = 4
        Me.lblUntil.Text = "Until"
        '
        'lblEvery
        '
        Me.lblEvery.BackColor = System.Drawing.SystemColors.Control
        Me.lblEvery.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEvery.Enabled = False
        Me.lblEvery.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEvery.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEvery.Location = New System.Drawing.Point(14, 27)
        Me.lblEvery.Name = "lblEvery"
        Me.lblEvery.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEvery.Size = New System.Drawing.Size(33, 17)
        Me.lblEvery.TabIndex = 1
        Me.lblEvery.Text = "Every"
        '
        'lblHours
        '
        Me.lblHours.BackColor = System.Drawing.SystemColors.Control
        Me.lblHours.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHours.Enabled = False
        Me.lblHours.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblHours.Location = New System.Drawing.Point(164, 64)
        Me.lblHours.Name = "lblHours"
        Me.lblHours.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHours.Size = New System.Drawing.Size(42, 17)
        Me.lblHours.TabIndex = 7
        Me.lblHours.Text = "Hours"
        '
        'lblMinutes
        '
        Me.lblMinutes.AutoSize = True
        Me.lblMinutes.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinutes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinutes.Enabled = False
        Me.lblMinutes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMinutes.Location = New System.Drawing.Point(260, 64)
        Me.lblMinutes.Name = "lblMinutes"
        Me.lblMinutes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinutes.Size = New System.Drawing.Size(52, 17)
        Me.lblMinutes.TabIndex = 9
        Me.lblMinutes.Text = "Minutes"
        '
        'cmdOK
        '
        Me.OkButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OkButton.Location = New System.Drawing.Point(184, 208)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.TabIndex = 12
        Me.OkButton.Text = "OK"
        '
        'cmdCancel
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CancelButton.Location = New System.Drawing.Point(267, 208)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.TabIndex = 13
        Me.CancelButton.Text = "Cancel"
        '
        'ScheduleOption
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        MyBase.CancelButton = Me.CancelButton
        Me.ClientSize = New System.Drawing.Size(350, 240)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.chkEndDate)
        Me.Controls.Add(Me.EndDatePicker)
        Me.Controls.Add(Me.lblStartDate)
        Me.Controls.Add(Me.StartDatePicker)
        Me.Controls.Add(Me.RepeatGroupBox)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ScheduleOption"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Schedule Option "
        Me.RepeatGroupBox.ResumeLayout(False)
        CType(Me.MinuteUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HourUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EveryUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents EndDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Public WithEvents chkEndDate As System.Windows.Forms.CheckBox
    Public WithEvents lblStartDate As System.Windows.Forms.Label
    Friend WithEvents StartDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents DurationLabel As System.Windows.Forms.Label
    Friend WithEvents MinuteUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents HourUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents EveryUpDown As System.Windows.Forms.NumericUpDown
    Public WithEvents chkStopTaskIfStillRunning As System.Windows.Forms.CheckBox
    Public WithEvents chkRepeatTask As System.Windows.Forms.CheckBox
    Public WithEvents cmbEvery As System.Windows.Forms.ComboBox
    Public WithEvents lblUntil As System.Windows.Forms.Label
    Public WithEvents lblEvery As System.Windows.Forms.Label
    Public WithEvents lblHours As System.Windows.Forms.Label
    Public WithEvents lblMinutes As System.Windows.Forms.Label
    Friend WithEvents RepeatGroupBox As System.Windows.Forms.GroupBox

End Class
End Namespace
