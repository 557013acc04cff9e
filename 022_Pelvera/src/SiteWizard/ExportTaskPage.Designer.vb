Namespace SiteWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportTaskPage
    Inherits Pelvera.Windows.Application.UI.FormView

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lblExportTaskName = New System.Windows.Forms.Label
        Me.txtExportTaskName = New System.Windows.Forms.TextBox
        Me.optRunNow = New System.Windows.Forms.RadioButton
        Me.optCreateSchedule = New System.Windows.Forms.RadioButton
        Me.TaskOptionBox = New System.Windows.Forms.GroupBox
        Me.optRunLater = New System.Windows.Forms.RadioButton
        Me.BaloonTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.InteractivePage = New System.Windows.Forms.TabPage
        Me.SchedulePage = New System.Windows.Forms.TabPage
        Me.SchedulePanel = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.ScheduleSettingsBox = New System.Windows.Forms.GroupBox
        Me.ScheduleSettingsPanel = New System.Windows.Forms.Panel
        Me.grpScheduleMonthly = New System.Windows.Forms.GroupBox
        Me.cmdSelectMonths = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbDayOfWeek = New System.Windows.Forms.ComboBox
        Me.cmbWeekPart = New System.Windows.Forms.ComboBox
        Me.optWeekPart = New System.Windows.Forms.RadioButton
        Me.lblOfTheMonths = New System.Windows.Forms.Label
        Me.nudMonthDay = New System.Windows.Forms.NumericUpDown
        Me.optDay = New System.Windows.Forms.RadioButton
        Me.grpScheduleOnce = New System.Windows.Forms.GroupBox
        Me.dtpOnce = New System.Windows.Forms.DateTimePicker
        Me.lblRunOn = New System.Windows.Forms.Label
        Me.cmdAdvanced = New System.Windows.Forms.Button
        Me.dtpStartTime = New System.Windows.Forms.DateTimePicker
        Me.lblStartTime = New System.Windows.Forms.Label
        Me.lblScheduledTask = New System.Windows.Forms.Label
        Me.lblScheduleDescription = New System.Windows.Forms.Label
        Me.cmbScheduledTask = New System.Windows.Forms.ComboBox
        Me.grpScheduleDaily = New System.Windows.Forms.GroupBox
        Me.nudDay = New System.Windows.Forms.NumericUpDown
        Me.lblEveryDay = New System.Windows.Forms.Label
        Me.lblDays = New System.Windows.Forms.Label
        Me.cmdPassword = New System.Windows.Forms.Button
        Me.grpScheduleIdle = New System.Windows.Forms.GroupBox
        Me.lblMinutes = New System.Windows.Forms.Label
        Me.nudIdle = New System.Windows.Forms.NumericUpDown
        Me.lblIdleFor = New System.Windows.Forms.Label
        Me.lblRunAs = New System.Windows.Forms.Label
        Me.grpScheduleWeekly = New System.Windows.Forms.GroupBox
        Me.chkSun = New System.Windows.Forms.CheckBox
        Me.chkSat = New System.Windows.Forms.CheckBox
        Me.chkFri = New System.Windows.Forms.CheckBox
        Me.chkThu = New System.Windows.Forms.CheckBox
        Me.chkWed = New System.Windows.Forms.CheckBox
        Me.chkTue = New System.Windows.Forms.CheckBox
        Me.chkMon = New System.Windows.Forms.CheckBox
        Me.lblWeeksOn = New System.Windows.Forms.Label
        Me.nudWeek = New System.Windows.Forms.NumericUpDown
        Me.lblEvery = New System.Windows.Forms.Label
        Me.txtRunAs = New System.Windows.Forms.TextBox
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TaskOptionBox.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.SchedulePage.SuspendLayout()
        Me.SchedulePanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ScheduleSettingsBox.SuspendLayout()
        Me.ScheduleSettingsPanel.SuspendLayout()
        Me.grpScheduleMonthly.SuspendLayout()
        CType(Me.nudMonthDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScheduleOnce.SuspendLayout()
        Me.grpScheduleDaily.SuspendLayout()
        CType(Me.nudDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScheduleIdle.SuspendLayout()
        CType(Me.nudIdle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScheduleWeekly.SuspendLayout()
        CType(Me.nudWeek, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblExportTaskName
        '
        Me.lblExportTaskName.AutoSize = True
        Me.lblExportTaskName.Location = New System.Drawing.Point(20, 3)
        Me.lblExportTaskName.Name = "lblExportTaskName"
        Me.lblExportTaskName.Size = New System.Drawing.Size(65, 13)
        Me.lblExportTaskName.TabIndex = 0
        Me.lblExportTaskName.Text = "Task Name:"
        Me.lblExportTaskName.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtExportTaskName
        '
        Me.txtExportTaskName.Location = New System.Drawing.Point(120, 0)
        Me.txtExportTaskName.Name = "txtExportTaskName"
        Me.txtExportTaskName.Size = New System.Drawing.Size(307, 20)
        Me.txtExportTaskName.TabIndex = 1
        '
        'optRunNow
        '
        Me.optRunNow.AutoSize = True
        Me.optRunNow.Checked = True
        Me.optRunNow.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optRunNow.Location = New System.Drawing.Point(10, 44)
        Me.optRunNow.Name = "optRunNow"
        Me.optRunNow.Size = New System.Drawing.Size(74, 18)
        Me.optRunNow.TabIndex = 0
        Me.optRunNow.TabStop = True
        Me.optRunNow.Text = "Run now"
        '
        'optCreateSchedule
        '
        Me.optCreateSchedule.AutoSize = True
        Me.optCreateSchedule.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optCreateSchedule.Location = New System.Drawing.Point(10, 68)
        Me.optCreateSchedule.Name = "optCreateSchedule"
        Me.optCreateSchedule.Size = New System.Drawing.Size(76, 18)
        Me.optCreateSchedule.TabIndex = 2
        Me.optCreateSchedule.Text = "Schedule"
        '
        'TaskOptionBox
        '
        Me.TaskOptionBox.Controls.Add(Me.optRunLater)
        Me.TaskOptionBox.Controls.Add(Me.optRunNow)
        Me.TaskOptionBox.Controls.Add(Me.optCreateSchedule)
        Me.TaskOptionBox.Location = New System.Drawing.Point(13, 27)
        Me.TaskOptionBox.Name = "TaskOptionBox"
        Me.TaskOptionBox.Size = New System.Drawing.Size(101, 97)
        Me.TaskOptionBox.TabIndex = 2
        Me.TaskOptionBox.TabStop = False
        Me.TaskOptionBox.Text = "Choose Task"
        '
        'optRunLater
        '
        Me.optRunLater.AutoSize = True
        Me.optRunLater.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optRunLater.Location = New System.Drawing.Point(10, 20)
        Me.optRunLater.Name = "optRunLater"
        Me.optRunLater.Size = New System.Drawing.Size(74, 18)
        Me.optRunLater.TabIndex = 1
        Me.optRunLater.Text = "Run Later"
        '
        'BaloonTip
        '
        Me.BaloonTip.IsBalloon = True
        '
        'TabControl
        '
        Me.TabControl.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.TabControl.Controls.Add(Me.InteractivePage)
        Me.TabControl.Controls.Add(Me.SchedulePage)
        Me.TabControl.ItemSize = New System.Drawing.Size(0, 1)
        Me.TabControl.Location = New System.Drawing.Point(120, 27)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(510, 318)
        Me.TabControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl.TabIndex = 18
        '
        'InteractivePage
        '
        Me.InteractivePage.Location = New System.Drawing.Point(4, 5)
        Me.InteractivePage.Name = "InteractivePage"
        Me.InteractivePage.Padding = New System.Windows.Forms.Padding(3)
        Me.InteractivePage.Size = New System.Drawing.Size(502, 309)
        Me.InteractivePage.TabIndex = 0
        Me.InteractivePage.Text = "InteractivePage"
        Me.InteractivePage.UseVisualStyleBackColor = True
        '
        'SchedulePage
        '
        Me.SchedulePage.Controls.Add(Me.SchedulePanel)
        Me.SchedulePage.Location = New System.Drawing.Point(4, 5)
        Me.SchedulePage.Name = "SchedulePage"
        Me.SchedulePage.Padding = New System.Windows.Forms.Padding(3)
        Me.SchedulePage.Size = New System.Drawing.Size(502, 309)
        Me.SchedulePage.TabIndex = 1
        Me.SchedulePage.Text = "SchedulePage"
        Me.SchedulePage.UseVisualStyleBackColor = True
        '
        'SchedulePanel
        '
        Me.SchedulePanel.Controls.Add(Me.Panel2)
        Me.SchedulePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SchedulePanel.Location = New System.Drawing.Point(3, 3)
        Me.SchedulePanel.Name = "SchedulePanel"
        Me.SchedulePanel.Size = New System.Drawing.Size(496, 303)
        Me.SchedulePanel.TabIndex = 9
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ScheduleSettingsBox)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(496, 303)
        Me.Panel2.TabIndex = 5
        '
        'ScheduleSettingsBox
        '
        Me.ScheduleSettingsBox.Controls.Add(Me.ScheduleSettingsPanel)
        Me.ScheduleSettingsBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScheduleSettingsBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScheduleSettingsBox.Location = New System.Drawing.Point(0, 0)
        Me.ScheduleSettingsBox.Name = "ScheduleSettingsBox"
        Me.ScheduleSettingsBox.Size = New System.Drawing.Size(496, 303)
        Me.ScheduleSettingsBox.TabIndex = 4
        Me.ScheduleSettingsBox.TabStop = False
        Me.ScheduleSettingsBox.Text = "Schedule Setting"
        '
        'ScheduleSettingsPanel
        '
        Me.ScheduleSettingsPanel.Controls.Add(Me.grpScheduleMonthly)
        Me.ScheduleSettingsPanel.Controls.Add(Me.grpScheduleOnce)
        Me.ScheduleSettingsPanel.Controls.Add(Me.cmdAdvanced)
        Me.ScheduleSettingsPanel.Controls.Add(Me.dtpStartTime)
        Me.ScheduleSettingsPanel.Controls.Add(Me.lblStartTime)
        Me.ScheduleSettingsPanel.Controls.Add(Me.lblScheduledTask)
        Me.ScheduleSettingsPanel.Controls.Add(Me.lblScheduleDescription)
        Me.ScheduleSettingsPanel.Controls.Add(Me.cmbScheduledTask)
        Me.ScheduleSettingsPanel.Controls.Add(Me.grpScheduleDaily)
        Me.ScheduleSettingsPanel.Controls.Add(Me.cmdPassword)
        Me.ScheduleSettingsPanel.Controls.Add(Me.grpScheduleIdle)
        Me.ScheduleSettingsPanel.Controls.Add(Me.lblRunAs)
        Me.ScheduleSettingsPanel.Controls.Add(Me.grpScheduleWeekly)
        Me.ScheduleSettingsPanel.Controls.Add(Me.txtRunAs)
        Me.ScheduleSettingsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScheduleSettingsPanel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScheduleSettingsPanel.Location = New System.Drawing.Point(3, 17)
        Me.ScheduleSettingsPanel.Name = "ScheduleSettingsPanel"
        Me.ScheduleSettingsPanel.Size = New System.Drawing.Size(490, 283)
        Me.ScheduleSettingsPanel.TabIndex = 61
        '
        'grpScheduleMonthly
        '
        Me.grpScheduleMonthly.Controls.Add(Me.cmdSelectMonths)
        Me.grpScheduleMonthly.Controls.Add(Me.Label3)
        Me.grpScheduleMonthly.Controls.Add(Me.cmbDayOfWeek)
        Me.grpScheduleMonthly.Controls.Add(Me.cmbWeekPart)
        Me.grpScheduleMonthly.Controls.Add(Me.optWeekPart)
        Me.grpScheduleMonthly.Controls.Add(Me.lblOfTheMonths)
        Me.grpScheduleMonthly.Controls.Add(Me.nudMonthDay)
        Me.grpScheduleMonthly.Controls.Add(Me.optDay)
        Me.grpScheduleMonthly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleMonthly.Location = New System.Drawing.Point(5, 57)
        Me.grpScheduleMonthly.Name = "grpScheduleMonthly"
        Me.grpScheduleMonthly.Size = New System.Drawing.Size(492, 72)
        Me.grpScheduleMonthly.TabIndex = 58
        Me.grpScheduleMonthly.TabStop = False
        Me.grpScheduleMonthly.Text = "Monthly Settings"
        Me.grpScheduleMonthly.Visible = False
        '
        'cmdSelectMonths
        '
        Me.cmdSelectMonths.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSelectMonths.Location = New System.Drawing.Point(380, 44)
        Me.cmdSelectMonths.Name = "cmdSelectMonths"
        Me.cmdSelectMonths.Size = New System.Drawing.Size(100, 23)
        Me.cmdSelectMonths.TabIndex = 7
        Me.cmdSelectMonths.Text = "Select Months"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(292, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "of the month(s)"
        '
        'cmbDayOfWeek
        '
        Me.cmbDayOfWeek.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDayOfWeek.Items.AddRange(New Object() {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday", "Day"})
        Me.cmbDayOfWeek.Location = New System.Drawing.Point(172, 44)
        Me.cmbDayOfWeek.Name = "cmbDayOfWeek"
        Me.cmbDayOfWeek.Size = New System.Drawing.Size(116, 21)
        Me.cmbDayOfWeek.TabIndex = 5
        '
        'cmbWeekPart
        '
        Me.cmbWeekPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWeekPart.Items.AddRange(New Object() {"First", "Second", "Third", "Fourth", "Last"})
        Me.cmbWeekPart.Location = New System.Drawing.Point(64, 44)
        Me.cmbWeekPart.Name = "cmbWeekPart"
        Me.cmbWeekPart.Size = New System.Drawing.Size(104, 21)
        Me.cmbWeekPart.TabIndex = 4
        '
        'optWeekPart
        '
        Me.optWeekPart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optWeekPart.Location = New System.Drawing.Point(20, 44)
        Me.optWeekPart.Name = "optWeekPart"
        Me.optWeekPart.Size = New System.Drawing.Size(48, 24)
        Me.optWeekPart.TabIndex = 3
        Me.optWeekPart.Text = "The"
        '
        'lblOfTheMonths
        '
        Me.lblOfTheMonths.AutoSize = True
        Me.lblOfTheMonths.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblOfTheMonths.Location = New System.Drawing.Point(128, 20)
        Me.lblOfTheMonths.Name = "lblOfTheMonths"
        Me.lblOfTheMonths.Size = New System.Drawing.Size(82, 13)
        Me.lblOfTheMonths.TabIndex = 2
        Me.lblOfTheMonths.Text = "of the month(s)"
        '
        'nudMonthDay
        '
        Me.nudMonthDay.Location = New System.Drawing.Point(64, 20)
        Me.nudMonthDay.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudMonthDay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMonthDay.Name = "nudMonthDay"
        Me.nudMonthDay.Size = New System.Drawing.Size(56, 21)
        Me.nudMonthDay.TabIndex = 1
        Me.nudMonthDay.Tag = "31"
        Me.nudMonthDay.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'optDay
        '
        Me.optDay.Checked = True
        Me.optDay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optDay.Location = New System.Drawing.Point(20, 20)
        Me.optDay.Name = "optDay"
        Me.optDay.Size = New System.Drawing.Size(48, 15)
        Me.optDay.TabIndex = 0
        Me.optDay.TabStop = True
        Me.optDay.Text = "Day"
        '
        'grpScheduleOnce
        '
        Me.grpScheduleOnce.Controls.Add(Me.dtpOnce)
        Me.grpScheduleOnce.Controls.Add(Me.lblRunOn)
        Me.grpScheduleOnce.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleOnce.Location = New System.Drawing.Point(5, 57)
        Me.grpScheduleOnce.Name = "grpScheduleOnce"
        Me.grpScheduleOnce.Size = New System.Drawing.Size(316, 72)
        Me.grpScheduleOnce.TabIndex = 59
        Me.grpScheduleOnce.TabStop = False
        Me.grpScheduleOnce.Text = "Once Settings"
        Me.grpScheduleOnce.Visible = False
        '
        'dtpOnce
        '
        Me.dtpOnce.Location = New System.Drawing.Point(64, 24)
        Me.dtpOnce.Name = "dtpOnce"
        Me.dtpOnce.Size = New System.Drawing.Size(192, 21)
        Me.dtpOnce.TabIndex = 1
        '
        'lblRunOn
        '
        Me.lblRunOn.AutoSize = True
        Me.lblRunOn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRunOn.Location = New System.Drawing.Point(20, 24)
        Me.lblRunOn.Name = "lblRunOn"
        Me.lblRunOn.Size = New System.Drawing.Size(45, 13)
        Me.lblRunOn.TabIndex = 0
        Me.lblRunOn.Text = "Run on"
        '
        'cmdAdvanced
        '
        Me.cmdAdvanced.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAdvanced.Location = New System.Drawing.Point(386, 30)
        Me.cmdAdvanced.Name = "cmdAdvanced"
        Me.cmdAdvanced.Size = New System.Drawing.Size(96, 23)
        Me.cmdAdvanced.TabIndex = 54
        Me.cmdAdvanced.Text = "Advanced"
        '
        'dtpStartTime
        '
        Me.dtpStartTime.CustomFormat = ""
        Me.dtpStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpStartTime.Location = New System.Drawing.Point(275, 30)
        Me.dtpStartTime.Name = "dtpStartTime"
        Me.dtpStartTime.ShowUpDown = True
        Me.dtpStartTime.Size = New System.Drawing.Size(100, 21)
        Me.dtpStartTime.TabIndex = 53
        Me.dtpStartTime.Value = New Date(2006, 8, 8, 11, 32, 0, 0)
        '
        'lblStartTime
        '
        Me.lblStartTime.AutoSize = True
        Me.lblStartTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStartTime.Location = New System.Drawing.Point(214, 30)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.Size = New System.Drawing.Size(58, 13)
        Me.lblStartTime.TabIndex = 52
        Me.lblStartTime.Text = "Start Time:"
        Me.lblStartTime.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblScheduledTask
        '
        Me.lblScheduledTask.AutoSize = True
        Me.lblScheduledTask.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblScheduledTask.Location = New System.Drawing.Point(5, 34)
        Me.lblScheduledTask.Name = "lblScheduledTask"
        Me.lblScheduledTask.Size = New System.Drawing.Size(54, 13)
        Me.lblScheduledTask.TabIndex = 50
        Me.lblScheduledTask.Text = "Task Type"
        Me.lblScheduledTask.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblScheduleDescription
        '
        Me.lblScheduleDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblScheduleDescription.Location = New System.Drawing.Point(5, 133)
        Me.lblScheduleDescription.Name = "lblScheduleDescription"
        Me.lblScheduleDescription.Size = New System.Drawing.Size(488, 33)
        Me.lblScheduleDescription.TabIndex = 55
        Me.lblScheduleDescription.Text = "Once description information"
        '
        'cmbScheduledTask
        '
        Me.cmbScheduledTask.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScheduledTask.Items.AddRange(New Object() {"Daily", "Weekly", "Monthly", "One Time Only", "When Computer Starts", "When User Logs On", "When Computer is Idle"})
        Me.cmbScheduledTask.Location = New System.Drawing.Point(68, 30)
        Me.cmbScheduledTask.Name = "cmbScheduledTask"
        Me.cmbScheduledTask.Size = New System.Drawing.Size(140, 21)
        Me.cmbScheduledTask.TabIndex = 51
        '
        'grpScheduleDaily
        '
        Me.grpScheduleDaily.Controls.Add(Me.nudDay)
        Me.grpScheduleDaily.Controls.Add(Me.lblEveryDay)
        Me.grpScheduleDaily.Controls.Add(Me.lblDays)
        Me.grpScheduleDaily.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleDaily.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpScheduleDaily.Location = New System.Drawing.Point(5, 57)
        Me.grpScheduleDaily.Name = "grpScheduleDaily"
        Me.grpScheduleDaily.Size = New System.Drawing.Size(292, 72)
        Me.grpScheduleDaily.TabIndex = 56
        Me.grpScheduleDaily.TabStop = False
        Me.grpScheduleDaily.Text = "Daily Settings"
        Me.grpScheduleDaily.Visible = False
        '
        'nudDay
        '
        Me.nudDay.Location = New System.Drawing.Point(65, 24)
        Me.nudDay.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudDay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDay.Name = "nudDay"
        Me.nudDay.Size = New System.Drawing.Size(64, 21)
        Me.nudDay.TabIndex = 1
        Me.nudDay.Tag = "9999"
        Me.nudDay.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblEveryDay
        '
        Me.lblEveryDay.AutoSize = True
        Me.lblEveryDay.BackColor = System.Drawing.SystemColors.Control
        Me.lblEveryDay.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEveryDay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEveryDay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEveryDay.Location = New System.Drawing.Point(20, 24)
        Me.lblEveryDay.Name = "lblEveryDay"
        Me.lblEveryDay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEveryDay.Size = New System.Drawing.Size(35, 13)
        Me.lblEveryDay.TabIndex = 0
        Me.lblEveryDay.Text = "Every"
        '
        'lblDays
        '
        Me.lblDays.AutoSize = True
        Me.lblDays.BackColor = System.Drawing.SystemColors.Control
        Me.lblDays.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDays.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDays.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDays.Location = New System.Drawing.Point(137, 24)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDays.Size = New System.Drawing.Size(38, 13)
        Me.lblDays.TabIndex = 2
        Me.lblDays.Text = "day(s)"
        '
        'cmdPassword
        '
        Me.cmdPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPassword.Location = New System.Drawing.Point(386, 3)
        Me.cmdPassword.Name = "cmdPassword"
        Me.cmdPassword.Size = New System.Drawing.Size(96, 23)
        Me.cmdPassword.TabIndex = 49
        Me.cmdPassword.Text = "Password"
        '
        'grpScheduleIdle
        '
        Me.grpScheduleIdle.Controls.Add(Me.lblMinutes)
        Me.grpScheduleIdle.Controls.Add(Me.nudIdle)
        Me.grpScheduleIdle.Controls.Add(Me.lblIdleFor)
        Me.grpScheduleIdle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleIdle.Location = New System.Drawing.Point(5, 57)
        Me.grpScheduleIdle.Name = "grpScheduleIdle"
        Me.grpScheduleIdle.Size = New System.Drawing.Size(352, 72)
        Me.grpScheduleIdle.TabIndex = 60
        Me.grpScheduleIdle.TabStop = False
        Me.grpScheduleIdle.Text = "Idle Task Settings"
        Me.grpScheduleIdle.Visible = False
        '
        'lblMinutes
        '
        Me.lblMinutes.AutoSize = True
        Me.lblMinutes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMinutes.Location = New System.Drawing.Point(276, 24)
        Me.lblMinutes.Name = "lblMinutes"
        Me.lblMinutes.Size = New System.Drawing.Size(52, 13)
        Me.lblMinutes.TabIndex = 2
        Me.lblMinutes.Text = "minute(s)"
        '
        'nudIdle
        '
        Me.nudIdle.Location = New System.Drawing.Point(212, 24)
        Me.nudIdle.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.nudIdle.Name = "nudIdle"
        Me.nudIdle.Size = New System.Drawing.Size(56, 21)
        Me.nudIdle.TabIndex = 1
        Me.nudIdle.Tag = "999"
        '
        'lblIdleFor
        '
        Me.lblIdleFor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblIdleFor.Location = New System.Drawing.Point(20, 24)
        Me.lblIdleFor.Name = "lblIdleFor"
        Me.lblIdleFor.Size = New System.Drawing.Size(208, 23)
        Me.lblIdleFor.TabIndex = 0
        Me.lblIdleFor.Text = "Is Computer idle for"
        '
        'lblRunAs
        '
        Me.lblRunAs.AutoSize = True
        Me.lblRunAs.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRunAs.Location = New System.Drawing.Point(5, 6)
        Me.lblRunAs.Name = "lblRunAs"
        Me.lblRunAs.Size = New System.Drawing.Size(45, 13)
        Me.lblRunAs.TabIndex = 47
        Me.lblRunAs.Text = "Run as "
        Me.lblRunAs.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'grpScheduleWeekly
        '
        Me.grpScheduleWeekly.Controls.Add(Me.chkSun)
        Me.grpScheduleWeekly.Controls.Add(Me.chkSat)
        Me.grpScheduleWeekly.Controls.Add(Me.chkFri)
        Me.grpScheduleWeekly.Controls.Add(Me.chkThu)
        Me.grpScheduleWeekly.Controls.Add(Me.chkWed)
        Me.grpScheduleWeekly.Controls.Add(Me.chkTue)
        Me.grpScheduleWeekly.Controls.Add(Me.chkMon)
        Me.grpScheduleWeekly.Controls.Add(Me.lblWeeksOn)
        Me.grpScheduleWeekly.Controls.Add(Me.nudWeek)
        Me.grpScheduleWeekly.Controls.Add(Me.lblEvery)
        Me.grpScheduleWeekly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleWeekly.Location = New System.Drawing.Point(5, 57)
        Me.grpScheduleWeekly.Name = "grpScheduleWeekly"
        Me.grpScheduleWeekly.Size = New System.Drawing.Size(492, 72)
        Me.grpScheduleWeekly.TabIndex = 57
        Me.grpScheduleWeekly.TabStop = False
        Me.grpScheduleWeekly.Text = "Weekly Settings"
        Me.grpScheduleWeekly.Visible = False
        '
        'chkSun
        '
        Me.chkSun.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSun.Location = New System.Drawing.Point(328, 44)
        Me.chkSun.Name = "chkSun"
        Me.chkSun.Size = New System.Drawing.Size(44, 16)
        Me.chkSun.TabIndex = 9
        Me.chkSun.Text = "Sun"
        '
        'chkSat
        '
        Me.chkSat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSat.Location = New System.Drawing.Point(276, 44)
        Me.chkSat.Name = "chkSat"
        Me.chkSat.Size = New System.Drawing.Size(44, 16)
        Me.chkSat.TabIndex = 8
        Me.chkSat.Text = "Sat"
        '
        'chkFri
        '
        Me.chkFri.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFri.Location = New System.Drawing.Point(220, 44)
        Me.chkFri.Name = "chkFri"
        Me.chkFri.Size = New System.Drawing.Size(44, 16)
        Me.chkFri.TabIndex = 7
        Me.chkFri.Text = "Fri"
        '
        'chkThu
        '
        Me.chkThu.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkThu.Location = New System.Drawing.Point(376, 24)
        Me.chkThu.Name = "chkThu"
        Me.chkThu.Size = New System.Drawing.Size(44, 16)
        Me.chkThu.TabIndex = 6
        Me.chkThu.Text = "Thu"
        '
        'chkWed
        '
        Me.chkWed.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkWed.Location = New System.Drawing.Point(328, 24)
        Me.chkWed.Name = "chkWed"
        Me.chkWed.Size = New System.Drawing.Size(48, 16)
        Me.chkWed.TabIndex = 5
        Me.chkWed.Text = "Wed"
        '
        'chkTue
        '
        Me.chkTue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTue.Location = New System.Drawing.Point(276, 24)
        Me.chkTue.Name = "chkTue"
        Me.chkTue.Size = New System.Drawing.Size(44, 16)
        Me.chkTue.TabIndex = 4
        Me.chkTue.Text = "Tue"
        '
        'chkMon
        '
        Me.chkMon.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMon.Location = New System.Drawing.Point(220, 24)
        Me.chkMon.Name = "chkMon"
        Me.chkMon.Size = New System.Drawing.Size(44, 16)
        Me.chkMon.TabIndex = 3
        Me.chkMon.Text = "Mon"
        '
        'lblWeeksOn
        '
        Me.lblWeeksOn.AutoSize = True
        Me.lblWeeksOn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblWeeksOn.Location = New System.Drawing.Point(145, 24)
        Me.lblWeeksOn.Name = "lblWeeksOn"
        Me.lblWeeksOn.Size = New System.Drawing.Size(60, 13)
        Me.lblWeeksOn.TabIndex = 2
        Me.lblWeeksOn.Text = "week(s) on:"
        '
        'nudWeek
        '
        Me.nudWeek.Location = New System.Drawing.Point(65, 24)
        Me.nudWeek.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudWeek.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWeek.Name = "nudWeek"
        Me.nudWeek.Size = New System.Drawing.Size(76, 21)
        Me.nudWeek.TabIndex = 1
        Me.nudWeek.Tag = "9999"
        Me.nudWeek.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblEvery
        '
        Me.lblEvery.AutoSize = True
        Me.lblEvery.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEvery.Location = New System.Drawing.Point(20, 24)
        Me.lblEvery.Name = "lblEvery"
        Me.lblEvery.Size = New System.Drawing.Size(35, 13)
        Me.lblEvery.TabIndex = 0
        Me.lblEvery.Text = "Every"
        '
        'txtRunAs
        '
        Me.txtRunAs.Location = New System.Drawing.Point(68, 3)
        Me.txtRunAs.Name = "txtRunAs"
        Me.txtRunAs.Size = New System.Drawing.Size(307, 21)
        Me.txtRunAs.TabIndex = 48
        '
        'TasksScheduleUI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.TaskOptionBox)
        Me.Controls.Add(Me.lblExportTaskName)
        Me.Controls.Add(Me.txtExportTaskName)
        Me.Description = "Select report type and export option"
        Me.Name = "TasksScheduleUI"
        Me.Size = New System.Drawing.Size(643, 345)
        Me.Title = "Task Option"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TaskOptionBox.ResumeLayout(False)
        Me.TaskOptionBox.PerformLayout()
        Me.TabControl.ResumeLayout(False)
        Me.SchedulePage.ResumeLayout(False)
        Me.SchedulePanel.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ScheduleSettingsBox.ResumeLayout(False)
        Me.ScheduleSettingsPanel.ResumeLayout(False)
        Me.ScheduleSettingsPanel.PerformLayout()
        Me.grpScheduleMonthly.ResumeLayout(False)
        Me.grpScheduleMonthly.PerformLayout()
        CType(Me.nudMonthDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScheduleOnce.ResumeLayout(False)
        Me.grpScheduleOnce.PerformLayout()
        Me.grpScheduleDaily.ResumeLayout(False)
        Me.grpScheduleDaily.PerformLayout()
        CType(Me.nudDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScheduleIdle.ResumeLayout(False)
        Me.grpScheduleIdle.PerformLayout()
        CType(Me.nudIdle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScheduleWeekly.ResumeLayout(False)
        Me.grpScheduleWeekly.PerformLayout()
        CType(Me.nudWeek, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblExportTaskName As System.Windows.Forms.Label
    Friend WithEvents txtExportTaskName As System.Windows.Forms.TextBox
    Friend WithEvents optRunNow As System.Windows.Forms.RadioButton
    Friend WithEvents optCreateSchedule As System.Windows.Forms.RadioButton
    Friend WithEvents TaskOptionBox As System.Windows.Forms.GroupBox
    Friend WithEvents optRunLater As System.Windows.Forms.RadioButton
    Friend WithEvents BaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents InteractivePage As System.Windows.Forms.TabPage
    Friend WithEvents SchedulePage As System.Windows.Forms.TabPage
    Friend WithEvents SchedulePanel As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ScheduleSettingsBox As System.Windows.Forms.GroupBox
    Friend WithEvents ScheduleSettingsPanel As System.Windows.Forms.Panel
    Friend WithEvents grpScheduleMonthly As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSelectMonths As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbDayOfWeek As System.Windows.Forms.ComboBox
    Friend WithEvents cmbWeekPart As System.Windows.Forms.ComboBox
    Friend WithEvents optWeekPart As System.Windows.Forms.RadioButton
    Friend WithEvents lblOfTheMonths As System.Windows.Forms.Label
    Friend WithEvents nudMonthDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents optDay As System.Windows.Forms.RadioButton
    Friend WithEvents grpScheduleOnce As System.Windows.Forms.GroupBox
    Friend WithEvents dtpOnce As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblRunOn As System.Windows.Forms.Label
    Friend WithEvents cmdAdvanced As System.Windows.Forms.Button
    Friend WithEvents dtpStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblStartTime As System.Windows.Forms.Label
    Friend WithEvents lblScheduledTask As System.Windows.Forms.Label
    Friend WithEvents lblScheduleDescription As System.Windows.Forms.Label
    Friend WithEvents cmbScheduledTask As System.Windows.Forms.ComboBox
    Friend WithEvents grpScheduleDaily As System.Windows.Forms.GroupBox
    Friend WithEvents nudDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblEveryDay As System.Windows.Forms.Label
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents cmdPassword As System.Windows.Forms.Button
    Friend WithEvents grpScheduleIdle As System.Windows.Forms.GroupBox
    Friend WithEvents lblMinutes As System.Windows.Forms.Label
    Friend WithEvents nudIdle As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblIdleFor As System.Windows.Forms.Label
    Friend WithEvents lblRunAs As System.Windows.Forms.Label
    Friend WithEvents grpScheduleWeekly As System.Windows.Forms.GroupBox
    Friend WithEvents chkSun As System.Windows.Forms.CheckBox
    Friend WithEvents chkSat As System.Windows.Forms.CheckBox
    Friend WithEvents chkFri As System.Windows.Forms.CheckBox
    Friend WithEvents chkThu As System.Windows.Forms.CheckBox
    Friend WithEvents chkWed As System.Windows.Forms.CheckBox
    Friend WithEvents chkTue As System.Windows.Forms.CheckBox
    Friend WithEvents chkMon As System.Windows.Forms.CheckBox
    Friend WithEvents lblWeeksOn As System.Windows.Forms.Label
    Friend WithEvents nudWeek As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblEvery As System.Windows.Forms.Label
    Friend WithEvents txtRunAs As System.Windows.Forms.TextBox
End Class
End Namespace
