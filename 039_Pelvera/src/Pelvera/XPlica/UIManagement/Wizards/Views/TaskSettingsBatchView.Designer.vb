Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskSettingsBatchView
    Inherits Pelvera.Windows.Application.UI.FormView

    'Form overrides dispose to clean up the component list.
    <DebuggerNonUserCode()> _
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
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.txtExportTaskName = New System.Windows.Forms.TextBox()
        Me.optRunNow = New System.Windows.Forms.RadioButton()
        Me.optCreateSchedule = New System.Windows.Forms.RadioButton()
        Me.optRunLater = New System.Windows.Forms.RadioButton()
        Me.lblExportTaskName = New System.Windows.Forms.Label()
        Me.TaskOptionsBox = New System.Windows.Forms.GroupBox()
        Me.TaskSettingsToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ConnectPanel = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ScheduleSettingsBox = New System.Windows.Forms.GroupBox()
        Me.ScheduleSettingsPanel = New System.Windows.Forms.Panel()
        Me.lblRunAs = New System.Windows.Forms.Label()
        Me.grpScheduleMonthly = New System.Windows.Forms.GroupBox()
        Me.cmdSelectMonths = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbDayOfWeek = New System.Windows.Forms.ComboBox()
        Me.cmbWeekPart = New System.Windows.Forms.ComboBox()
        Me.optWeekPart = New System.Windows.Forms.RadioButton()
        Me.lblOfTheMonths = New System.Windows.Forms.Label()
        Me.nudMonthDay = New System.Windows.Forms.NumericUpDown()
        Me.optDay = New System.Windows.Forms.RadioButton()
        Me.lblScheduledTask = New System.Windows.Forms.Label()
        Me.lblStartTime = New System.Windows.Forms.Label()
        Me.grpScheduleDaily = New System.Windows.Forms.GroupBox()
        Me.nudDay = New System.Windows.Forms.NumericUpDown()
        Me.lblEveryDay = New System.Windows.Forms.Label()
        Me.lblDays = New System.Windows.Forms.Label()
        Me.dtpStartTime = New System.Windows.Forms.DateTimePicker()
        Me.cmdAdvanced = New System.Windows.Forms.Button()
        Me.cmbScheduledTask = New System.Windows.Forms.ComboBox()
        Me.grpScheduleIdle = New System.Windows.Forms.GroupBox()
        Me.lblMinutes = New System.Windows.Forms.Label()
        Me.nudIdle = New System.Windows.Forms.NumericUpDown()
        Me.lblIdleFor = New System.Windows.Forms.Label()
        Me.cmdPassword = New System.Windows.Forms.Button()
        Me.lblScheduleDescription = New System.Windows.Forms.Label()
        Me.grpScheduleWeekly = New System.Windows.Forms.GroupBox()
        Me.chkSun = New System.Windows.Forms.CheckBox()
        Me.chkSat = New System.Windows.Forms.CheckBox()
        Me.chkFri = New System.Windows.Forms.CheckBox()
        Me.chkThu = New System.Windows.Forms.CheckBox()
        Me.chkWed = New System.Windows.Forms.CheckBox()
        Me.chkTue = New System.Windows.Forms.CheckBox()
        Me.chkMon = New System.Windows.Forms.CheckBox()
        Me.lblWeeksOn = New System.Windows.Forms.Label()
        Me.nudWeek = New System.Windows.Forms.NumericUpDown()
        Me.lblEvery = New System.Windows.Forms.Label()
        Me.grpScheduleOnce = New System.Windows.Forms.GroupBox()
        Me.dtpOnce = New System.Windows.Forms.DateTimePicker()
        Me.lblRunOn = New System.Windows.Forms.Label()
        Me.txtRunAs = New System.Windows.Forms.TextBox()
        Me.UseStoredProfileOption = New System.Windows.Forms.RadioButton()
        Me.UseCurrentUserContextOption = New System.Windows.Forms.RadioButton()
        Me.DestinationUserCredentialPanel = New System.Windows.Forms.Panel()
        Me.DestCredPanel = New System.Windows.Forms.Panel()
        Me.DestinationProfileBrowseButton = New System.Windows.Forms.Button()
        Me.DestinationPasswordLabel = New System.Windows.Forms.Label()
        Me.DestinationProfileList = New System.Windows.Forms.ComboBox()
        Me.DestinationUserNameLabel = New System.Windows.Forms.Label()
        Me.DestinationPasswordTextBox = New System.Windows.Forms.TextBox()
        Me.TargetAuthenticationCombo = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DestinationCredentialLabel = New System.Windows.Forms.Label()
        Me.SourceUserCredentialPanel = New System.Windows.Forms.Panel()
        Me.sourcecredpanel = New System.Windows.Forms.Panel()
        Me.SourceProfileBrowseButton = New System.Windows.Forms.Button()
        Me.SourcePasswordTextBox = New System.Windows.Forms.TextBox()
        Me.SourcePasswordLabel = New System.Windows.Forms.Label()
        Me.SourceProfileList = New System.Windows.Forms.ComboBox()
        Me.SourceUserNameLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SourceAuthenticationCombo = New System.Windows.Forms.ComboBox()
        Me.SourceConnectionLabel = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.cbColor = New System.Windows.Forms.ComboBox()
        Me.btnCatogory = New System.Windows.Forms.Button()
        Me.lblCategories = New System.Windows.Forms.Label()
        Me.lblDescription = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TaskOptionsBox.SuspendLayout()
        Me.ConnectPanel.SuspendLayout()
        Me.ScheduleSettingsBox.SuspendLayout()
        Me.ScheduleSettingsPanel.SuspendLayout()
        Me.grpScheduleMonthly.SuspendLayout()
        CType(Me.nudMonthDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScheduleDaily.SuspendLayout()
        CType(Me.nudDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScheduleIdle.SuspendLayout()
        CType(Me.nudIdle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScheduleWeekly.SuspendLayout()
        CType(Me.nudWeek, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScheduleOnce.SuspendLayout()
        Me.DestinationUserCredentialPanel.SuspendLayout()
        Me.DestCredPanel.SuspendLayout()
        Me.SourceUserCredentialPanel.SuspendLayout()
        Me.sourcecredpanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtExportTaskName
        '
        Me.txtExportTaskName.Location = New System.Drawing.Point(111, 3)
        Me.txtExportTaskName.Name = "txtExportTaskName"
        Me.txtExportTaskName.Size = New System.Drawing.Size(316, 20)
        Me.txtExportTaskName.TabIndex = 62
        '
        'optRunNow
        '
        Me.optRunNow.AutoSize = True
        Me.optRunNow.Checked = True
        Me.optRunNow.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optRunNow.Location = New System.Drawing.Point(14, 50)
        Me.optRunNow.Name = "optRunNow"
        Me.optRunNow.Size = New System.Drawing.Size(74, 18)
        Me.optRunNow.TabIndex = 64
        Me.optRunNow.TabStop = True
        Me.optRunNow.Text = "Run Now"
        '
        'optCreateSchedule
        '
        Me.optCreateSchedule.AutoSize = True
        Me.optCreateSchedule.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optCreateSchedule.Location = New System.Drawing.Point(14, 74)
        Me.optCreateSchedule.Name = "optCreateSchedule"
        Me.optCreateSchedule.Size = New System.Drawing.Size(76, 18)
        Me.optCreateSchedule.TabIndex = 66
        Me.optCreateSchedule.Text = "Schedule"
        '
        'optRunLater
        '
        Me.optRunLater.AutoSize = True
        Me.optRunLater.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optRunLater.Location = New System.Drawing.Point(14, 26)
        Me.optRunLater.Name = "optRunLater"
        Me.optRunLater.Size = New System.Drawing.Size(74, 18)
        Me.optRunLater.TabIndex = 65
        Me.optRunLater.Text = "Run Later"
        '
        'lblExportTaskName
        '
        Me.lblExportTaskName.AutoSize = True
        Me.lblExportTaskName.Location = New System.Drawing.Point(14, 6)
        Me.lblExportTaskName.Name = "lblExportTaskName"
        Me.lblExportTaskName.Size = New System.Drawing.Size(65, 13)
        Me.lblExportTaskName.TabIndex = 61
        Me.lblExportTaskName.Text = "Task Name"
        Me.lblExportTaskName.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TaskOptionsBox
        '
        Me.TaskOptionsBox.Controls.Add(Me.optRunNow)
        Me.TaskOptionsBox.Controls.Add(Me.optCreateSchedule)
        Me.TaskOptionsBox.Controls.Add(Me.optRunLater)
        Me.TaskOptionsBox.Location = New System.Drawing.Point(7, 83)
        Me.TaskOptionsBox.Name = "TaskOptionsBox"
        Me.TaskOptionsBox.Size = New System.Drawing.Size(91, 107)
        Me.TaskOptionsBox.TabIndex = 85
        Me.TaskOptionsBox.TabStop = False
        Me.TaskOptionsBox.Text = "Task Options"
        '
        'TaskSettingsToolTip
        '
        Me.TaskSettingsToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.TaskSettingsToolTip.ToolTipTitle = "Export Task Settings"
        '
        'ConnectPanel
        '
        Me.ConnectPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConnectPanel.Controls.Add(Me.GroupBox2)
        Me.ConnectPanel.Controls.Add(Me.GroupBox1)
        Me.ConnectPanel.Controls.Add(Me.ScheduleSettingsBox)
        Me.ConnectPanel.Controls.Add(Me.UseStoredProfileOption)
        Me.ConnectPanel.Controls.Add(Me.UseCurrentUserContextOption)
        Me.ConnectPanel.Controls.Add(Me.DestinationUserCredentialPanel)
        Me.ConnectPanel.Controls.Add(Me.SourceUserCredentialPanel)
        Me.ConnectPanel.Location = New System.Drawing.Point(104, 79)
        Me.ConnectPanel.Name = "ConnectPanel"
        Me.ConnectPanel.Size = New System.Drawing.Size(583, 277)
        Me.ConnectPanel.TabIndex = 88
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(0, 169)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(590, 2)
        Me.GroupBox2.TabIndex = 96
        Me.GroupBox2.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(301, 30)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(2, 100)
        Me.GroupBox1.TabIndex = 95
        Me.GroupBox1.TabStop = False
        '
        'ScheduleSettingsBox
        '
        Me.ScheduleSettingsBox.Controls.Add(Me.ScheduleSettingsPanel)
        Me.ScheduleSettingsBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScheduleSettingsBox.Location = New System.Drawing.Point(3, 175)
        Me.ScheduleSettingsBox.Name = "ScheduleSettingsBox"
        Me.ScheduleSettingsBox.Size = New System.Drawing.Size(579, 200)
        Me.ScheduleSettingsBox.TabIndex = 92
        Me.ScheduleSettingsBox.TabStop = False
        Me.ScheduleSettingsBox.Text = "Schedule Settings"
        Me.ScheduleSettingsBox.Visible = False
        '
        'ScheduleSettingsPanel
        '
        Me.ScheduleSettingsPanel.Controls.Add(Me.lblRunAs)
        Me.ScheduleSettingsPanel.Controls.Add(Me.grpScheduleMonthly)
        Me.ScheduleSettingsPanel.Controls.Add(Me.lblScheduledTask)
        Me.ScheduleSettingsPanel.Controls.Add(Me.lblStartTime)
        Me.ScheduleSettingsPanel.Controls.Add(Me.grpScheduleDaily)
        Me.ScheduleSettingsPanel.Controls.Add(Me.dtpStartTime)
        Me.ScheduleSettingsPanel.Controls.Add(Me.cmdAdvanced)
        Me.ScheduleSettingsPanel.Controls.Add(Me.cmbScheduledTask)
        Me.ScheduleSettingsPanel.Controls.Add(Me.grpScheduleIdle)
        Me.ScheduleSettingsPanel.Controls.Add(Me.cmdPassword)
        Me.ScheduleSettingsPanel.Controls.Add(Me.lblScheduleDescription)
        Me.ScheduleSettingsPanel.Controls.Add(Me.grpScheduleWeekly)
        Me.ScheduleSettingsPanel.Controls.Add(Me.grpScheduleOnce)
        Me.ScheduleSettingsPanel.Controls.Add(Me.txtRunAs)
        Me.ScheduleSettingsPanel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScheduleSettingsPanel.Location = New System.Drawing.Point(6, 22)
        Me.ScheduleSettingsPanel.Name = "ScheduleSettingsPanel"
        Me.ScheduleSettingsPanel.Size = New System.Drawing.Size(548, 176)
        Me.ScheduleSettingsPanel.TabIndex = 89
        '
        'lblRunAs
        '
        Me.lblRunAs.AutoSize = True
        Me.lblRunAs.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRunAs.Location = New System.Drawing.Point(3, 2)
        Me.lblRunAs.Name = "lblRunAs"
        Me.lblRunAs.Size = New System.Drawing.Size(45, 13)
        Me.lblRunAs.TabIndex = 67
        Me.lblRunAs.Text = "Run as:"
        Me.lblRunAs.TextAlign = System.Drawing.ContentAlignment.BottomLeft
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
        Me.grpScheduleMonthly.Location = New System.Drawing.Point(3, 55)
        Me.grpScheduleMonthly.Name = "grpScheduleMonthly"
        Me.grpScheduleMonthly.Size = New System.Drawing.Size(492, 74)
        Me.grpScheduleMonthly.TabIndex = 78
        Me.grpScheduleMonthly.TabStop = False
        Me.grpScheduleMonthly.Text = "Monthly"
        Me.grpScheduleMonthly.Visible = False
        '
        'cmdSelectMonths
        '
        Me.cmdSelectMonths.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSelectMonths.Location = New System.Drawing.Point(376, 48)
        Me.cmdSelectMonths.Name = "cmdSelectMonths"
        Me.cmdSelectMonths.Size = New System.Drawing.Size(111, 23)
        Me.cmdSelectMonths.TabIndex = 7
        Me.cmdSelectMonths.Text = "&Months"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(292, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "of these months"
        '
        'cmbDayOfWeek
        '
        Me.cmbDayOfWeek.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDayOfWeek.Items.AddRange(New Object() {"Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday", "Sunday"})
        Me.cmbDayOfWeek.Location = New System.Drawing.Point(172, 48)
        Me.cmbDayOfWeek.Name = "cmbDayOfWeek"
        Me.cmbDayOfWeek.Size = New System.Drawing.Size(116, 21)
        Me.cmbDayOfWeek.TabIndex = 5
        '
        'cmbWeekPart
        '
        Me.cmbWeekPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWeekPart.Items.AddRange(New Object() {"First", "Second", "Third", "Fourth", "Last"})
        Me.cmbWeekPart.Location = New System.Drawing.Point(64, 48)
        Me.cmbWeekPart.Name = "cmbWeekPart"
        Me.cmbWeekPart.Size = New System.Drawing.Size(104, 21)
        Me.cmbWeekPart.TabIndex = 4
        '
        'optWeekPart
        '
        Me.optWeekPart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optWeekPart.Location = New System.Drawing.Point(20, 48)
        Me.optWeekPart.Name = "optWeekPart"
        Me.optWeekPart.Size = New System.Drawing.Size(48, 24)
        Me.optWeekPart.TabIndex = 3
        Me.optWeekPart.Text = "&The"
        '
        'lblOfTheMonths
        '
        Me.lblOfTheMonths.AutoSize = True
        Me.lblOfTheMonths.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblOfTheMonths.Location = New System.Drawing.Point(128, 24)
        Me.lblOfTheMonths.Name = "lblOfTheMonths"
        Me.lblOfTheMonths.Size = New System.Drawing.Size(77, 13)
        Me.lblOfTheMonths.TabIndex = 2
        Me.lblOfTheMonths.Text = "of these months"
        '
        'nudMonthDay
        '
        Me.nudMonthDay.Location = New System.Drawing.Point(64, 24)
        Me.nudMonthDay.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudMonthDay.Name = "nudMonthDay"
        Me.nudMonthDay.Size = New System.Drawing.Size(56, 20)
        Me.nudMonthDay.TabIndex = 1
        Me.nudMonthDay.Tag = "1|31|Day of the month cannot be empty."
        '
        'optDay
        '
        Me.optDay.Checked = True
        Me.optDay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optDay.Location = New System.Drawing.Point(20, 24)
        Me.optDay.Name = "optDay"
        Me.optDay.Size = New System.Drawing.Size(48, 15)
        Me.optDay.TabIndex = 0
        Me.optDay.TabStop = True
        Me.optDay.Text = "Da&y"
        '
        'lblScheduledTask
        '
        Me.lblScheduledTask.AutoSize = True
        Me.lblScheduledTask.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblScheduledTask.Location = New System.Drawing.Point(3, 29)
        Me.lblScheduledTask.Name = "lblScheduledTask"
        Me.lblScheduledTask.Size = New System.Drawing.Size(55, 13)
        Me.lblScheduledTask.TabIndex = 70
        Me.lblScheduledTask.Text = "Occurs:"
        Me.lblScheduledTask.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblStartTime
        '
        Me.lblStartTime.AutoSize = True
        Me.lblStartTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStartTime.Location = New System.Drawing.Point(212, 29)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.Size = New System.Drawing.Size(54, 13)
        Me.lblStartTime.TabIndex = 72
        Me.lblStartTime.Text = "Start time:"
        Me.lblStartTime.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'grpScheduleDaily
        '
        Me.grpScheduleDaily.Controls.Add(Me.nudDay)
        Me.grpScheduleDaily.Controls.Add(Me.lblEveryDay)
        Me.grpScheduleDaily.Controls.Add(Me.lblDays)
        Me.grpScheduleDaily.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleDaily.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpScheduleDaily.Location = New System.Drawing.Point(3, 56)
        Me.grpScheduleDaily.Name = "grpScheduleDaily"
        Me.grpScheduleDaily.Size = New System.Drawing.Size(292, 74)
        Me.grpScheduleDaily.TabIndex = 76
        Me.grpScheduleDaily.TabStop = False
        Me.grpScheduleDaily.Text = "Daily"
        Me.grpScheduleDaily.Visible = False
        '
        'nudDay
        '
        Me.nudDay.Location = New System.Drawing.Point(65, 24)
        Me.nudDay.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudDay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDay.Name = "nudDay"
        Me.nudDay.Size = New System.Drawing.Size(64, 20)
        Me.nudDay.TabIndex = 1
        Me.nudDay.Tag = "1|9999|Day cannot be empty."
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
        Me.lblEveryDay.Size = New System.Drawing.Size(34, 13)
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
        Me.lblDays.Size = New System.Drawing.Size(35, 13)
        Me.lblDays.TabIndex = 2
        Me.lblDays.Text = "days"
        '
        'dtpStartTime
        '
        Me.dtpStartTime.CustomFormat = ""
        Me.dtpStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpStartTime.Location = New System.Drawing.Point(273, 29)
        Me.dtpStartTime.Name = "dtpStartTime"
        Me.dtpStartTime.ShowUpDown = True
        Me.dtpStartTime.Size = New System.Drawing.Size(100, 20)
        Me.dtpStartTime.TabIndex = 73
        Me.dtpStartTime.Value = New Date(2006, 8, 8, 11, 32, 0, 0)
        '
        'cmdAdvanced
        '
        Me.cmdAdvanced.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAdvanced.Location = New System.Drawing.Point(379, 29)
        Me.cmdAdvanced.Name = "cmdAdvanced"
        Me.cmdAdvanced.Size = New System.Drawing.Size(111, 23)
        Me.cmdAdvanced.TabIndex = 74
        Me.cmdAdvanced.Text = "&Advanced"
        '
        'cmbScheduledTask
        '
        Me.cmbScheduledTask.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScheduledTask.Items.AddRange(New Object() {"Daily", "Weekly", "Monthly", "One time only", "At system startup", "At logon", "When idle"})
        Me.cmbScheduledTask.Location = New System.Drawing.Point(66, 29)
        Me.cmbScheduledTask.Name = "cmbScheduledTask"
        Me.cmbScheduledTask.Size = New System.Drawing.Size(140, 21)
        Me.cmbScheduledTask.TabIndex = 71
        '
        'grpScheduleIdle
        '
        Me.grpScheduleIdle.Controls.Add(Me.lblMinutes)
        Me.grpScheduleIdle.Controls.Add(Me.nudIdle)
        Me.grpScheduleIdle.Controls.Add(Me.lblIdleFor)
        Me.grpScheduleIdle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleIdle.Location = New System.Drawing.Point(3, 56)
        Me.grpScheduleIdle.Name = "grpScheduleIdle"
        Me.grpScheduleIdle.Size = New System.Drawing.Size(352, 74)
        Me.grpScheduleIdle.TabIndex = 80
        Me.grpScheduleIdle.TabStop = False
        Me.grpScheduleIdle.Text = "When idle"
        Me.grpScheduleIdle.Visible = False
        '
        'lblMinutes
        '
        Me.lblMinutes.AutoSize = True
        Me.lblMinutes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMinutes.Location = New System.Drawing.Point(276, 24)
        Me.lblMinutes.Name = "lblMinutes"
        Me.lblMinutes.Size = New System.Drawing.Size(49, 13)
        Me.lblMinutes.TabIndex = 2
        Me.lblMinutes.Text = "minute(s)"
        '
        'nudIdle
        '
        Me.nudIdle.Location = New System.Drawing.Point(212, 24)
        Me.nudIdle.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.nudIdle.Name = "nudIdle"
        Me.nudIdle.Size = New System.Drawing.Size(56, 20)
        Me.nudIdle.TabIndex = 1
        Me.nudIdle.Tag = "1|999|Schedule idle time cannot be empty."
        '
        'lblIdleFor
        '
        Me.lblIdleFor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblIdleFor.Location = New System.Drawing.Point(20, 24)
        Me.lblIdleFor.Name = "lblIdleFor"
        Me.lblIdleFor.Size = New System.Drawing.Size(208, 23)
        Me.lblIdleFor.TabIndex = 0
        Me.lblIdleFor.Text = "If the computer has been idle for"
        '
        'cmdPassword
        '
        Me.cmdPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPassword.Location = New System.Drawing.Point(379, 2)
        Me.cmdPassword.Name = "cmdPassword"
        Me.cmdPassword.Size = New System.Drawing.Size(111, 23)
        Me.cmdPassword.TabIndex = 69
        Me.cmdPassword.Text = "&Password"
        '
        'lblScheduleDescription
        '
        Me.lblScheduleDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblScheduleDescription.Location = New System.Drawing.Point(3, 131)
        Me.lblScheduleDescription.Name = "lblScheduleDescription"
        Me.lblScheduleDescription.Size = New System.Drawing.Size(535, 33)
        Me.lblScheduleDescription.TabIndex = 75
        Me.lblScheduleDescription.Text = "The task will run once at October 31, 2006 at 11:13:00 AM."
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
        Me.grpScheduleWeekly.Location = New System.Drawing.Point(3, 56)
        Me.grpScheduleWeekly.Name = "grpScheduleWeekly"
        Me.grpScheduleWeekly.Size = New System.Drawing.Size(492, 74)
        Me.grpScheduleWeekly.TabIndex = 77
        Me.grpScheduleWeekly.TabStop = False
        Me.grpScheduleWeekly.Text = "Weekly"
        Me.grpScheduleWeekly.Visible = False
        '
        'chkSun
        '
        Me.chkSun.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSun.Location = New System.Drawing.Point(328, 44)
        Me.chkSun.Name = "chkSun"
        Me.chkSun.Size = New System.Drawing.Size(44, 16)
        Me.chkSun.TabIndex = 9
        Me.chkSun.Text = "&Sun"
        '
        'chkSat
        '
        Me.chkSat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSat.Location = New System.Drawing.Point(276, 44)
        Me.chkSat.Name = "chkSat"
        Me.chkSat.Size = New System.Drawing.Size(44, 16)
        Me.chkSat.TabIndex = 8
        Me.chkSat.Text = "&Sat"
        '
        'chkFri
        '
        Me.chkFri.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFri.Location = New System.Drawing.Point(220, 44)
        Me.chkFri.Name = "chkFri"
        Me.chkFri.Size = New System.Drawing.Size(44, 16)
        Me.chkFri.TabIndex = 7
        Me.chkFri.Text = "&Fri"
        '
        'chkThu
        '
        Me.chkThu.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkThu.Location = New System.Drawing.Point(376, 24)
        Me.chkThu.Name = "chkThu"
        Me.chkThu.Size = New System.Drawing.Size(44, 16)
        Me.chkThu.TabIndex = 6
        Me.chkThu.Text = "&Thu"
        '
        'chkWed
        '
        Me.chkWed.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkWed.Location = New System.Drawing.Point(328, 24)
        Me.chkWed.Name = "chkWed"
        Me.chkWed.Size = New System.Drawing.Size(48, 16)
        Me.chkWed.TabIndex = 5
        Me.chkWed.Text = "&Wed"
        '
        'chkTue
        '
        Me.chkTue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTue.Location = New System.Drawing.Point(276, 24)
        Me.chkTue.Name = "chkTue"
        Me.chkTue.Size = New System.Drawing.Size(44, 16)
        Me.chkTue.TabIndex = 4
        Me.chkTue.Text = "&Tue"
        '
        'chkMon
        '
        Me.chkMon.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMon.Location = New System.Drawing.Point(220, 24)
        Me.chkMon.Name = "chkMon"
        Me.chkMon.Size = New System.Drawing.Size(44, 16)
        Me.chkMon.TabIndex = 3
        Me.chkMon.Text = "M&on"
        '
        'lblWeeksOn
        '
        Me.lblWeeksOn.AutoSize = True
        Me.lblWeeksOn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblWeeksOn.Location = New System.Drawing.Point(145, 24)
        Me.lblWeeksOn.Name = "lblWeeksOn"
        Me.lblWeeksOn.Size = New System.Drawing.Size(59, 13)
        Me.lblWeeksOn.TabIndex = 2
        Me.lblWeeksOn.Text = "week(s) on:"
        '
        'nudWeek
        '
        Me.nudWeek.Location = New System.Drawing.Point(65, 24)
        Me.nudWeek.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudWeek.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWeek.Name = "nudWeek"
        Me.nudWeek.Size = New System.Drawing.Size(76, 20)
        Me.nudWeek.TabIndex = 1
        Me.nudWeek.Tag = "1|9999|Day cannot be empty."
        Me.nudWeek.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblEvery
        '
        Me.lblEvery.AutoSize = True
        Me.lblEvery.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEvery.Location = New System.Drawing.Point(20, 24)
        Me.lblEvery.Name = "lblEvery"
        Me.lblEvery.Size = New System.Drawing.Size(34, 13)
        Me.lblEvery.TabIndex = 0
        Me.lblEvery.Text = "Every"
        '
        'grpScheduleOnce
        '
        Me.grpScheduleOnce.Controls.Add(Me.dtpOnce)
        Me.grpScheduleOnce.Controls.Add(Me.lblRunOn)
        Me.grpScheduleOnce.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleOnce.Location = New System.Drawing.Point(3, 56)
        Me.grpScheduleOnce.Name = "grpScheduleOnce"
        Me.grpScheduleOnce.Size = New System.Drawing.Size(316, 74)
        Me.grpScheduleOnce.TabIndex = 79
        Me.grpScheduleOnce.TabStop = False
        Me.grpScheduleOnce.Text = "One time only"
        Me.grpScheduleOnce.Visible = False
        '
        'dtpOnce
        '
        Me.dtpOnce.Location = New System.Drawing.Point(64, 24)
        Me.dtpOnce.Name = "dtpOnce"
        Me.dtpOnce.Size = New System.Drawing.Size(192, 20)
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
        Me.lblRunOn.Text = "Run on:"
        '
        'txtRunAs
        '
        Me.txtRunAs.Location = New System.Drawing.Point(66, 2)
        Me.txtRunAs.Name = "txtRunAs"
        Me.txtRunAs.ReadOnly = True
        Me.txtRunAs.Size = New System.Drawing.Size(307, 20)
        Me.txtRunAs.TabIndex = 68
        '
        'UseStoredProfileOption
        '
        Me.UseStoredProfileOption.AutoSize = True
        Me.UseStoredProfileOption.Checked = True
        Me.UseStoredProfileOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UseStoredProfileOption.Location = New System.Drawing.Point(9, 9)
        Me.UseStoredProfileOption.Name = "UseStoredProfileOption"
        Me.UseStoredProfileOption.Size = New System.Drawing.Size(105, 18)
        Me.UseStoredProfileOption.TabIndex = 94
        Me.UseStoredProfileOption.TabStop = True
        Me.UseStoredProfileOption.Text = "Use a Profile..."
        '
        'UseCurrentUserContextOption
        '
        Me.UseCurrentUserContextOption.AutoSize = True
        Me.UseCurrentUserContextOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UseCurrentUserContextOption.Location = New System.Drawing.Point(9, 145)
        Me.UseCurrentUserContextOption.Name = "UseCurrentUserContextOption"
        Me.UseCurrentUserContextOption.Size = New System.Drawing.Size(266, 18)
        Me.UseCurrentUserContextOption.TabIndex = 93
        Me.UseCurrentUserContextOption.Text = "Use the Credentials of the Currently Logged On User"
        '
        'DestinationUserCredentialPanel
        '
        Me.DestinationUserCredentialPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DestinationUserCredentialPanel.Controls.Add(Me.DestCredPanel)
        Me.DestinationUserCredentialPanel.Controls.Add(Me.TargetAuthenticationCombo)
        Me.DestinationUserCredentialPanel.Controls.Add(Me.Label1)
        Me.DestinationUserCredentialPanel.Controls.Add(Me.DestinationCredentialLabel)
        Me.DestinationUserCredentialPanel.Location = New System.Drawing.Point(304, 31)
        Me.DestinationUserCredentialPanel.Name = "DestinationUserCredentialPanel"
        Me.DestinationUserCredentialPanel.Size = New System.Drawing.Size(279, 98)
        Me.DestinationUserCredentialPanel.TabIndex = 91
        '
        'DestCredPanel
        '
        Me.DestCredPanel.Controls.Add(Me.DestinationProfileBrowseButton)
        Me.DestCredPanel.Controls.Add(Me.DestinationPasswordLabel)
        Me.DestCredPanel.Controls.Add(Me.DestinationProfileList)
        Me.DestCredPanel.Controls.Add(Me.DestinationUserNameLabel)
        Me.DestCredPanel.Controls.Add(Me.DestinationPasswordTextBox)
        Me.DestCredPanel.Location = New System.Drawing.Point(0, 42)
        Me.DestCredPanel.Name = "DestCredPanel"
        Me.DestCredPanel.Size = New System.Drawing.Size(276, 52)
        Me.DestCredPanel.TabIndex = 30
        '
        'DestinationProfileBrowseButton
        '
        Me.DestinationProfileBrowseButton.ImageKey = "(none)"
        Me.DestinationProfileBrowseButton.Location = New System.Drawing.Point(246, 2)
        Me.DestinationProfileBrowseButton.Name = "DestinationProfileBrowseButton"
        Me.DestinationProfileBrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.DestinationProfileBrowseButton.TabIndex = 6
        Me.DestinationProfileBrowseButton.Text = "..."
        Me.DestinationProfileBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.DestinationProfileBrowseButton.UseVisualStyleBackColor = True
        '
        'DestinationPasswordLabel
        '
        Me.DestinationPasswordLabel.AutoSize = True
        Me.DestinationPasswordLabel.Location = New System.Drawing.Point(4, 31)
        Me.DestinationPasswordLabel.Name = "DestinationPasswordLabel"
        Me.DestinationPasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.DestinationPasswordLabel.TabIndex = 21
        Me.DestinationPasswordLabel.Text = "&Password"
        '
        'DestinationProfileList
        '
        Me.DestinationProfileList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.DestinationProfileList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.DestinationProfileList.FormattingEnabled = True
        Me.DestinationProfileList.Location = New System.Drawing.Point(83, 3)
        Me.DestinationProfileList.Name = "DestinationProfileList"
        Me.DestinationProfileList.Size = New System.Drawing.Size(158, 21)
        Me.DestinationProfileList.TabIndex = 5
        '
        'DestinationUserNameLabel
        '
        Me.DestinationUserNameLabel.AutoSize = True
        Me.DestinationUserNameLabel.Location = New System.Drawing.Point(4, 7)
        Me.DestinationUserNameLabel.Name = "DestinationUserNameLabel"
        Me.DestinationUserNameLabel.Size = New System.Drawing.Size(63, 13)
        Me.DestinationUserNameLabel.TabIndex = 21
        Me.DestinationUserNameLabel.Text = "&User Name"
        '
        'DestinationPasswordTextBox
        '
        Me.DestinationPasswordTextBox.Location = New System.Drawing.Point(82, 28)
        Me.DestinationPasswordTextBox.Name = "DestinationPasswordTextBox"
        Me.DestinationPasswordTextBox.Size = New System.Drawing.Size(158, 20)
        Me.DestinationPasswordTextBox.TabIndex = 7
        Me.DestinationPasswordTextBox.UseSystemPasswordChar = True
        '
        'TargetAuthenticationCombo
        '
        Me.TargetAuthenticationCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TargetAuthenticationCombo.FormattingEnabled = True
        Me.TargetAuthenticationCombo.Items.AddRange(New Object() {"Samples Library", "System", "Host File", "Federated Authentication"})
        Me.TargetAuthenticationCombo.Location = New System.Drawing.Point(82, 18)
        Me.TargetAuthenticationCombo.Name = "TargetAuthenticationCombo"
        Me.TargetAuthenticationCombo.Size = New System.Drawing.Size(158, 21)
        Me.TargetAuthenticationCombo.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Authentication"
        '
        'DestinationCredentialLabel
        '
        Me.DestinationCredentialLabel.AutoSize = True
        Me.DestinationCredentialLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DestinationCredentialLabel.Location = New System.Drawing.Point(3, 1)
        Me.DestinationCredentialLabel.Name = "DestinationCredentialLabel"
        Me.DestinationCredentialLabel.Size = New System.Drawing.Size(72, 13)
        Me.DestinationCredentialLabel.TabIndex = 29
        Me.DestinationCredentialLabel.Text = "Destination"
        '
        'SourceUserCredentialPanel
        '
        Me.SourceUserCredentialPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceUserCredentialPanel.Controls.Add(Me.sourcecredpanel)
        Me.SourceUserCredentialPanel.Controls.Add(Me.Label2)
        Me.SourceUserCredentialPanel.Controls.Add(Me.SourceAuthenticationCombo)
        Me.SourceUserCredentialPanel.Controls.Add(Me.SourceConnectionLabel)
        Me.SourceUserCredentialPanel.Location = New System.Drawing.Point(17, 31)
        Me.SourceUserCredentialPanel.Name = "SourceUserCredentialPanel"
        Me.SourceUserCredentialPanel.Size = New System.Drawing.Size(283, 98)
        Me.SourceUserCredentialPanel.TabIndex = 90
        '
        'sourcecredpanel
        '
        Me.sourcecredpanel.Controls.Add(Me.SourceProfileBrowseButton)
        Me.sourcecredpanel.Controls.Add(Me.SourcePasswordTextBox)
        Me.sourcecredpanel.Controls.Add(Me.SourcePasswordLabel)
        Me.sourcecredpanel.Controls.Add(Me.SourceProfileList)
        Me.sourcecredpanel.Controls.Add(Me.SourceUserNameLabel)
        Me.sourcecredpanel.Location = New System.Drawing.Point(-10, 43)
        Me.sourcecredpanel.Name = "sourcecredpanel"
        Me.sourcecredpanel.Size = New System.Drawing.Size(289, 51)
        Me.sourcecredpanel.TabIndex = 29
        '
        'SourceProfileBrowseButton
        '
        Me.SourceProfileBrowseButton.ImageKey = "(none)"
        Me.SourceProfileBrowseButton.Location = New System.Drawing.Point(260, 1)
        Me.SourceProfileBrowseButton.Name = "SourceProfileBrowseButton"
        Me.SourceProfileBrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.SourceProfileBrowseButton.TabIndex = 2
        Me.SourceProfileBrowseButton.Text = "..."
        Me.SourceProfileBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.SourceProfileBrowseButton.UseVisualStyleBackColor = True
        '
        'SourcePasswordTextBox
        '
        Me.SourcePasswordTextBox.Location = New System.Drawing.Point(99, 27)
        Me.SourcePasswordTextBox.Name = "SourcePasswordTextBox"
        Me.SourcePasswordTextBox.Size = New System.Drawing.Size(158, 20)
        Me.SourcePasswordTextBox.TabIndex = 3
        Me.SourcePasswordTextBox.UseSystemPasswordChar = True
        '
        'SourcePasswordLabel
        '
        Me.SourcePasswordLabel.AutoSize = True
        Me.SourcePasswordLabel.Location = New System.Drawing.Point(19, 30)
        Me.SourcePasswordLabel.Name = "SourcePasswordLabel"
        Me.SourcePasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.SourcePasswordLabel.TabIndex = 10
        Me.SourcePasswordLabel.Text = "&Password"
        '
        'SourceProfileList
        '
        Me.SourceProfileList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SourceProfileList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SourceProfileList.FormattingEnabled = True
        Me.SourceProfileList.Location = New System.Drawing.Point(99, 2)
        Me.SourceProfileList.Name = "SourceProfileList"
        Me.SourceProfileList.Size = New System.Drawing.Size(158, 21)
        Me.SourceProfileList.TabIndex = 1
        '
        'SourceUserNameLabel
        '
        Me.SourceUserNameLabel.AutoSize = True
        Me.SourceUserNameLabel.Location = New System.Drawing.Point(19, 6)
        Me.SourceUserNameLabel.Name = "SourceUserNameLabel"
        Me.SourceUserNameLabel.Size = New System.Drawing.Size(63, 13)
        Me.SourceUserNameLabel.TabIndex = 19
        Me.SourceUserNameLabel.Text = "&User Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Authentication"
        '
        'SourceAuthenticationCombo
        '
        Me.SourceAuthenticationCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SourceAuthenticationCombo.FormattingEnabled = True
        Me.SourceAuthenticationCombo.Items.AddRange(New Object() {"Samples Library", "System", "Host File", "Federated Authentication"})
        Me.SourceAuthenticationCombo.Location = New System.Drawing.Point(90, 20)
        Me.SourceAuthenticationCombo.Name = "SourceAuthenticationCombo"
        Me.SourceAuthenticationCombo.Size = New System.Drawing.Size(158, 21)
        Me.SourceAuthenticationCombo.TabIndex = 0
        '
        'SourceConnectionLabel
        '
        Me.SourceConnectionLabel.AutoSize = True
        Me.SourceConnectionLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceConnectionLabel.Location = New System.Drawing.Point(9, 3)
        Me.SourceConnectionLabel.Name = "SourceConnectionLabel"
        Me.SourceConnectionLabel.Size = New System.Drawing.Size(46, 13)
        Me.SourceConnectionLabel.TabIndex = 28
        Me.SourceConnectionLabel.Text = "Source"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(111, 57)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(316, 20)
        Me.txtDescription.TabIndex = 89
        '
        'cbColor
        '
        Me.cbColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbColor.FormattingEnabled = True
        Me.cbColor.Location = New System.Drawing.Point(111, 29)
        Me.cbColor.Name = "cbColor"
        Me.cbColor.Size = New System.Drawing.Size(316, 21)
        Me.cbColor.TabIndex = 90
        '
        'btnCatogory
        '
        Me.btnCatogory.Location = New System.Drawing.Point(437, 27)
        Me.btnCatogory.Name = "btnCatogory"
        Me.btnCatogory.Size = New System.Drawing.Size(28, 23)
        Me.btnCatogory.TabIndex = 91
        Me.btnCatogory.Text = "..."
        Me.btnCatogory.UseVisualStyleBackColor = True
        '
        'lblCategories
        '
        Me.lblCategories.AutoSize = True
        Me.lblCategories.Location = New System.Drawing.Point(14, 32)
        Me.lblCategories.Name = "lblCategories"
        Me.lblCategories.Size = New System.Drawing.Size(49, 13)
        Me.lblCategories.TabIndex = 92
        Me.lblCategories.Text = "Category"
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(14, 59)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(63, 13)
        Me.lblDescription.TabIndex = 93
        Me.lblDescription.Text = "Description"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TaskSettingsBatchView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.lblCategories)
        Me.Controls.Add(Me.btnCatogory)
        Me.Controls.Add(Me.cbColor)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.lblExportTaskName)
        Me.Controls.Add(Me.txtExportTaskName)
        Me.Controls.Add(Me.TaskOptionsBox)
        Me.Controls.Add(Me.ConnectPanel)
        Me.Description = "Manage task settings and authentication."
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "TaskSettingsBatchView"
        Me.Size = New System.Drawing.Size(690, 360)
        Me.Title = "Task Settings"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TaskOptionsBox.ResumeLayout(False)
        Me.TaskOptionsBox.PerformLayout()
        Me.ConnectPanel.ResumeLayout(False)
        Me.ConnectPanel.PerformLayout()
        Me.ScheduleSettingsBox.ResumeLayout(False)
        Me.ScheduleSettingsPanel.ResumeLayout(False)
        Me.ScheduleSettingsPanel.PerformLayout()
        Me.grpScheduleMonthly.ResumeLayout(False)
        Me.grpScheduleMonthly.PerformLayout()
        CType(Me.nudMonthDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScheduleDaily.ResumeLayout(False)
        Me.grpScheduleDaily.PerformLayout()
        CType(Me.nudDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScheduleIdle.ResumeLayout(False)
        Me.grpScheduleIdle.PerformLayout()
        CType(Me.nudIdle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScheduleWeekly.ResumeLayout(False)
        Me.grpScheduleWeekly.PerformLayout()
        CType(Me.nudWeek, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScheduleOnce.ResumeLayout(False)
        Me.grpScheduleOnce.PerformLayout()
        Me.DestinationUserCredentialPanel.ResumeLayout(False)
        Me.DestinationUserCredentialPanel.PerformLayout()
        Me.DestCredPanel.ResumeLayout(False)
        Me.DestCredPanel.PerformLayout()
        Me.SourceUserCredentialPanel.ResumeLayout(False)
        Me.SourceUserCredentialPanel.PerformLayout()
        Me.sourcecredpanel.ResumeLayout(False)
        Me.sourcecredpanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtExportTaskName As System.Windows.Forms.TextBox
    Friend WithEvents optRunNow As System.Windows.Forms.RadioButton
    Friend WithEvents optCreateSchedule As System.Windows.Forms.RadioButton
    Friend WithEvents optRunLater As System.Windows.Forms.RadioButton
    Friend WithEvents lblExportTaskName As System.Windows.Forms.Label
    Friend WithEvents TaskOptionsBox As System.Windows.Forms.GroupBox
    Friend WithEvents BallonToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents TaskSettingsToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ConnectPanel As System.Windows.Forms.Panel
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents cbColor As System.Windows.Forms.ComboBox
    Friend WithEvents btnCatogory As System.Windows.Forms.Button
    Friend WithEvents lblCategories As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents SourceUserCredentialPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceAuthenticationCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SourceUserNameLabel As System.Windows.Forms.Label
    Friend WithEvents SourceProfileBrowseButton As System.Windows.Forms.Button
    Friend WithEvents SourceProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents SourcePasswordLabel As System.Windows.Forms.Label
    Friend WithEvents SourcePasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ScheduleSettingsBox As System.Windows.Forms.GroupBox
    Friend WithEvents ScheduleSettingsPanel As System.Windows.Forms.Panel
    Friend WithEvents lblRunAs As System.Windows.Forms.Label
    Friend WithEvents grpScheduleMonthly As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSelectMonths As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbDayOfWeek As System.Windows.Forms.ComboBox
    Friend WithEvents cmbWeekPart As System.Windows.Forms.ComboBox
    Friend WithEvents optWeekPart As System.Windows.Forms.RadioButton
    Friend WithEvents lblOfTheMonths As System.Windows.Forms.Label
    Friend WithEvents nudMonthDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents optDay As System.Windows.Forms.RadioButton
    Friend WithEvents lblScheduledTask As System.Windows.Forms.Label
    Friend WithEvents lblStartTime As System.Windows.Forms.Label
    Friend WithEvents grpScheduleDaily As System.Windows.Forms.GroupBox
    Friend WithEvents nudDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblEveryDay As System.Windows.Forms.Label
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents dtpStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmdAdvanced As System.Windows.Forms.Button
    Friend WithEvents cmbScheduledTask As System.Windows.Forms.ComboBox
    Friend WithEvents grpScheduleIdle As System.Windows.Forms.GroupBox
    Friend WithEvents lblMinutes As System.Windows.Forms.Label
    Friend WithEvents nudIdle As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblIdleFor As System.Windows.Forms.Label
    Friend WithEvents cmdPassword As System.Windows.Forms.Button
    Friend WithEvents lblScheduleDescription As System.Windows.Forms.Label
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
    Friend WithEvents grpScheduleOnce As System.Windows.Forms.GroupBox
    Friend WithEvents dtpOnce As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblRunOn As System.Windows.Forms.Label
    Friend WithEvents txtRunAs As System.Windows.Forms.TextBox
    Friend WithEvents DestinationUserCredentialPanel As System.Windows.Forms.Panel
    Friend WithEvents TargetAuthenticationCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DestinationUserNameLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationProfileBrowseButton As System.Windows.Forms.Button
    Friend WithEvents DestinationProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents DestinationPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SourceConnectionLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationCredentialLabel As System.Windows.Forms.Label
    Friend WithEvents UseCurrentUserContextOption As System.Windows.Forms.RadioButton
    Friend WithEvents UseStoredProfileOption As System.Windows.Forms.RadioButton
    Friend WithEvents DestCredPanel As System.Windows.Forms.Panel
    Friend WithEvents sourcecredpanel As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
End Class
End Namespace
