Namespace Pelvera.Windows.Application.Schedule
Partial Class ScheduleAdvancedOptionsDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents dtpEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents chkEndDate As System.Windows.Forms.CheckBox
    Public WithEvents lblStartDate As System.Windows.Forms.Label
    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDuration As System.Windows.Forms.Label
    Friend WithEvents nudMinute As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudHour As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudEvery As System.Windows.Forms.NumericUpDown
    Public WithEvents chkStopTaskIfStillRunning As System.Windows.Forms.CheckBox
    Public WithEvents chkRepeatTask As System.Windows.Forms.CheckBox
    Public WithEvents cmbEvery As System.Windows.Forms.ComboBox
    Public WithEvents lblUntil As System.Windows.Forms.Label
    Public WithEvents lblEvery As System.Windows.Forms.Label
    Public WithEvents lblHours As System.Windows.Forms.Label
    Public WithEvents lblMinutes As System.Windows.Forms.Label
    Friend WithEvents grpRepeatTask As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ScheduleAdvancedOptionsDialog))
        Me.chkEndDate = New System.Windows.Forms.CheckBox()
        Me.dtpEndDate = New System.Windows.Forms.DateTimePicker()
        Me.lblStartDate = New System.Windows.Forms.Label()
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker()
        Me.grpRepeatTask = New System.Windows.Forms.GroupBox()
        Me.lblDuration = New System.Windows.Forms.Label()
        Me.nudMinute = New System.Windows.Forms.NumericUpDown()
        Me.nudHour = New System.Windows.Forms.NumericUpDown()
        Me.nudEvery = New System.Windows.Forms.NumericUpDown()
        Me.chkStopTaskIfStillRunning = New System.Windows.Forms.CheckBox()
        Me.chkRepeatTask = New System.Windows.Forms.CheckBox()
        Me.cmbEvery = New System.Windows.Forms.ComboBox()
        Me.lblUntil = New System.Windows.Forms.Label()
        Me.lblEvery = New System.Windows.Forms.Label()
        Me.lblHours = New System.Windows.Forms.Label()
        Me.lblMinutes = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.grpRepeatTask.SuspendLayout()
        CType(Me.nudMinute, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudHour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudEvery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkEndDate
        '
        Me.chkEndDate.BackColor = System.Drawing.SystemColors.Control
        Me.chkEndDate.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.chkEndDate, Global.My.Resources.ScheduleAdvancedOptionsDialog.chkEndDate)
        Me.chkEndDate.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.chkEndDate
        Me.chkEndDate.UseVisualStyleBackColor = False
        '
        'dtpEndDate
        '
        resources.ApplyResources(Me.dtpEndDate, Global.My.Resources.ScheduleAdvancedOptionsDialog.dtpEndDate)
        Me.dtpEndDate.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.dtpEndDate
        '
        'lblStartDate
        '
        Me.lblStartDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblStartDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblStartDate, Global.My.Resources.ScheduleAdvancedOptionsDialog.lblStartDate)
        Me.lblStartDate.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.lblStartDate
        '
        'dtpStartDate
        '
        resources.ApplyResources(Me.dtpStartDate, Global.My.Resources.ScheduleAdvancedOptionsDialog.dtpStartDate)
        Me.dtpStartDate.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.dtpStartDate
        '
        'grpRepeatTask
        '
        Me.grpRepeatTask.Controls.Add(Me.lblDuration)
        Me.grpRepeatTask.Controls.Add(Me.nudMinute)
        Me.grpRepeatTask.Controls.Add(Me.nudHour)
        Me.grpRepeatTask.Controls.Add(Me.nudEvery)
        Me.grpRepeatTask.Controls.Add(Me.chkStopTaskIfStillRunning)
        Me.grpRepeatTask.Controls.Add(Me.chkRepeatTask)
        Me.grpRepeatTask.Controls.Add(Me.cmbEvery)
        Me.grpRepeatTask.Controls.Add(Me.lblUntil)
        Me.grpRepeatTask.Controls.Add(Me.lblEvery)
        Me.grpRepeatTask.Controls.Add(Me.lblHours)
        Me.grpRepeatTask.Controls.Add(Me.lblMinutes)
        Me.grpRepeatTask.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpRepeatTask, Global.My.Resources.ScheduleAdvancedOptionsDialog.grpRepeatTask)
        Me.grpRepeatTask.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.grpRepeatTask
        Me.grpRepeatTask.TabStop = False
        '
        'lblDuration
        '
        resources.ApplyResources(Me.lblDuration, Global.My.Resources.ScheduleAdvancedOptionsDialog.lblDuration)
        Me.lblDuration.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDuration.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.lblDuration
        '
        'nudMinute
        '
        resources.ApplyResources(Me.nudMinute, Global.My.Resources.ScheduleAdvancedOptionsDialog.nudMinute)
        Me.nudMinute.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.nudMinute.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.nudMinute
        Me.nudMinute.Tag = Global.My.Resources.ScheduleAdvancedOptionsDialog.InputValidate
        Me.nudMinute.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nudHour
        '
        resources.ApplyResources(Me.nudHour, Global.My.Resources.ScheduleAdvancedOptionsDialog.nudHour)
        Me.nudHour.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudHour.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.nudHour
        Me.nudHour.Tag = Global.My.Resources.ScheduleAdvancedOptionsDialog.InputAllNumericValidate
        Me.nudHour.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nudEvery
        '
        resources.ApplyResources(Me.nudEvery, Global.My.Resources.ScheduleAdvancedOptionsDialog.nudEvery)
        Me.nudEvery.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudEvery.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.nudEvery
        Me.nudEvery.Tag = Global.My.Resources.ScheduleAdvancedOptionsDialog.InputAllNumericValidate
        Me.nudEvery.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkStopTaskIfStillRunning
        '
        Me.chkStopTaskIfStillRunning.BackColor = System.Drawing.SystemColors.Control
        Me.chkStopTaskIfStillRunning.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.chkStopTaskIfStillRunning, Global.My.Resources.ScheduleAdvancedOptionsDialog.chkStopTaskIfStillRunning)
        Me.chkStopTaskIfStillRunning.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.chkStopTaskIfStillRunning
        Me.chkStopTaskIfStillRunning.UseVisualStyleBackColor = False
        '
        'chkRepeatTask
        '
        Me.chkRepeatTask.BackColor = System.Drawing.SystemColors.Control
        Me.chkRepeatTask.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.chkRepeatTask, Global.My.Resources.ScheduleAdvancedOptionsDialog.chkRepeatTask)
        Me.chkRepeatTask.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.chkRepeatTask
        Me.chkRepeatTask.UseVisualStyleBackColor = False
        '
        'cmbEvery
        '
        Me.cmbEvery.BackColor = System.Drawing.SystemColors.Window
        Me.cmbEvery.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbEvery.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbEvery, Global.My.Resources.ScheduleAdvancedOptionsDialog.cmbEvery)
        Me.cmbEvery.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.cmbEvery
        '
        'lblUntil
        '
        resources.ApplyResources(Me.lblUntil, Global.My.Resources.ScheduleAdvancedOptionsDialog.lblUntil)
        Me.lblUntil.BackColor = System.Drawing.SystemColors.Control
        Me.lblUntil.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUntil.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblUntil.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.lblUntil
        '
        'lblEvery
        '
        Me.lblEvery.BackColor = System.Drawing.SystemColors.Control
        Me.lblEvery.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.lblEvery, Global.My.Resources.ScheduleAdvancedOptionsDialog.lblEvery)
        Me.lblEvery.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEvery.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEvery.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.lblEvery
        '
        'lblHours
        '
        Me.lblHours.BackColor = System.Drawing.SystemColors.Control
        Me.lblHours.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.lblHours, Global.My.Resources.ScheduleAdvancedOptionsDialog.lblHours)
        Me.lblHours.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblHours.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.lblHours
        '
        'lblMinutes
        '
        resources.ApplyResources(Me.lblMinutes, Global.My.Resources.ScheduleAdvancedOptionsDialog.lblMinutes)
        Me.lblMinutes.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinutes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinutes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMinutes.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.lblMinutes
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, Global.My.Resources.ScheduleAdvancedOptionsDialog.cmdOK)
        Me.cmdOK.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.cmdOK
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, Global.My.Resources.ScheduleAdvancedOptionsDialog.cmdCancel)
        Me.cmdCancel.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.cmdCancel
        '
        'ScheduleAdvancedOptionsDialog
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, Global.My.Resources.ScheduleAdvancedOptionsDialog.ScheduleAdvancedOptionsDialog)
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkEndDate)
        Me.Controls.Add(Me.dtpEndDate)
        Me.Controls.Add(Me.lblStartDate)
        Me.Controls.Add(Me.dtpStartDate)
        Me.Controls.Add(Me.grpRepeatTask)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.My.Resources.ScheduleAdvancedOptionsDialog.Name
        Me.ShowInTaskbar = False
        Me.grpRepeatTask.ResumeLayout(False)
        Me.grpRepeatTask.PerformLayout()
        CType(Me.nudMinute, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudHour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudEvery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
