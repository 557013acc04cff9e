Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ScheduleSettingsPage
    Inherits Global.Wizard.WizardPageBase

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
        Me.components = New System.ComponentModel.Container()
        Me.TaskSettingsToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TaskOptionBox = New System.Windows.Forms.GroupBox()
        Me.optRunLater = New System.Windows.Forms.RadioButton()
        Me.optRunNow = New System.Windows.Forms.RadioButton()
        Me.optCreateSchedule = New System.Windows.Forms.RadioButton()
        Me.ConnectToSharePointBox = New System.Windows.Forms.GroupBox()
        Me.ProfilePictureBox = New System.Windows.Forms.PictureBox()
        Me.WebSsoLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.UseCurrentUserContextOption = New System.Windows.Forms.RadioButton()
        Me.ProfileList = New System.Windows.Forms.ComboBox()
        Me.ManageProfileButton = New System.Windows.Forms.Button()
        Me.UseStoredProfileOption = New System.Windows.Forms.RadioButton()
        Me.lblExportTaskName = New System.Windows.Forms.Label()
        Me.txtExportTaskName = New System.Windows.Forms.TextBox()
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
        Me.ScheduleSettingsBox = New System.Windows.Forms.GroupBox()
        Me.lblGroupList = New System.Windows.Forms.Label()
        Me.GroupList = New System.Windows.Forms.ComboBox()
        Me.EditGroupListButton = New System.Windows.Forms.Button()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TaskOptionBox.SuspendLayout()
        Me.ConnectToSharePointBox.SuspendLayout()
        CType(Me.ProfilePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.ScheduleSettingsBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'TaskSettingsToolTip
        '
        Me.TaskSettingsToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.TaskSettingsToolTip.ToolTipTitle = "Export"
        '
        'TaskOptionBox
        '
        Me.TaskOptionBox.Controls.Add(Me.optRunLater)
        Me.TaskOptionBox.Controls.Add(Me.optRunNow)
        Me.TaskOptionBox.Controls.Add(Me.optCreateSchedule)
        Me.TaskOptionBox.Location = New System.Drawing.Point(17, 93)
        Me.TaskOptionBox.Name = "TaskOptionBox"
        Me.TaskOptionBox.Size = New System.Drawing.Size(101, 97)
        Me.TaskOptionBox.TabIndex = 7
        Me.TaskOptionBox.TabStop = False
        Me.TaskOptionBox.Text = "Run Export"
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
        Me.optRunNow.Text = "Run Now"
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
        'ConnectToSharePointBox
        '
        Me.ConnectToSharePointBox.Controls.Add(Me.ProfilePictureBox)
        Me.ConnectToSharePointBox.Controls.Add(Me.WebSsoLinkLabel)
        Me.ConnectToSharePointBox.Controls.Add(Me.UseCurrentUserContextOption)
        Me.ConnectToSharePointBox.Controls.Add(Me.ProfileList)
        Me.ConnectToSharePointBox.Controls.Add(Me.ManageProfileButton)
        Me.ConnectToSharePointBox.Controls.Add(Me.UseStoredProfileOption)
        Me.ConnectToSharePointBox.Location = New System.Drawing.Point(124, 93)
        Me.ConnectToSharePointBox.Name = "ConnectToSharePointBox"
        Me.ConnectToSharePointBox.Size = New System.Drawing.Size(509, 76)
        Me.ConnectToSharePointBox.TabIndex = 8
        Me.ConnectToSharePointBox.TabStop = False
        Me.ConnectToSharePointBox.Text = "Export Profile"
        '
        'ProfilePictureBox
        '
        Me.ProfilePictureBox.Location = New System.Drawing.Point(285, 23)
        Me.ProfilePictureBox.Name = "ProfilePictureBox"
        Me.ProfilePictureBox.Size = New System.Drawing.Size(16, 16)
        Me.ProfilePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ProfilePictureBox.TabIndex = 6
        Me.ProfilePictureBox.TabStop = False
        Me.ProfilePictureBox.Visible = False
        '
        'WebSsoLinkLabel
        '
        Me.WebSsoLinkLabel.AutoSize = True
        Me.WebSsoLinkLabel.LinkArea = New System.Windows.Forms.LinkArea(0, 41)
        Me.WebSsoLinkLabel.Location = New System.Drawing.Point(229, 51)
        Me.WebSsoLinkLabel.Name = "WebSsoLinkLabel"
        Me.WebSsoLinkLabel.Size = New System.Drawing.Size(224, 13)
        Me.WebSsoLinkLabel.TabIndex = 5
        Me.WebSsoLinkLabel.TabStop = True
        Me.WebSsoLinkLabel.Text = "This site is protected with Web SSO. Edit WebSSO profile."
        '
        'UseCurrentUserContextOption
        '
        Me.UseCurrentUserContextOption.AutoSize = True
        Me.UseCurrentUserContextOption.Checked = True
        Me.UseCurrentUserContextOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UseCurrentUserContextOption.Location = New System.Drawing.Point(9, 49)
        Me.UseCurrentUserContextOption.Name = "UseCurrentUserContextOption"
        Me.UseCurrentUserContextOption.Size = New System.Drawing.Size(24, 5)
        Me.UseCurrentUserContextOption.TabIndex = 4
        Me.UseCurrentUserContextOption.TabStop = True
        '
        'ProfileList
        '
        Me.ProfileList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ProfileList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ProfileList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProfileList.Enabled = False
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Items.AddRange(New Object() {"Test1", "Test2"})
        Me.ProfileList.Location = New System.Drawing.Point(80, 21)
        Me.ProfileList.Name = "ProfileList"
        Me.ProfileList.Size = New System.Drawing.Size(203, 21)
        Me.ProfileList.TabIndex = 2
        '
        'ManageProfileButton
        '
        Me.ManageProfileButton.Enabled = False
        Me.ManageProfileButton.Location = New System.Drawing.Point(302, 20)
        Me.ManageProfileButton.Name = "ManageProfileButton"
        Me.ManageProfileButton.Size = New System.Drawing.Size(111, 23)
        Me.ManageProfileButton.TabIndex = 3
        Me.ManageProfileButton.Text = "Manage Profiles"
        Me.ManageProfileButton.UseVisualStyleBackColor = True
        '
        'UseStoredProfileOption
        '
        Me.UseStoredProfileOption.AutoSize = True
        Me.UseStoredProfileOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UseStoredProfileOption.Location = New System.Drawing.Point(9, 21)
        Me.UseStoredProfileOption.Name = "UseStoredProfileOption"
        Me.UseStoredProfileOption.Size = New System.Drawing.Size(77, 18)
        Me.UseStoredProfileOption.TabIndex = 1
        Me.UseStoredProfileOption.Text = "User Name"
        '
        'lblExportTaskName
        '
        Me.lblExportTaskName.AutoSize = True
        Me.lblExportTaskName.Location = New System.Drawing.Point(24, 7)
        Me.lblExportTaskName.Name = "lblExportTaskName"
        Me.lblExportTaskName.Size = New System.Drawing.Size(38, 13)
        Me.lblExportTaskName.TabIndex = 5
        Me.lblExportTaskName.Text = "Name:"
        Me.lblExportTaskName.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtExportTaskName
        '
        Me.txtExportTaskName.Location = New System.Drawing.Point(124, 4)
        Me.txtExportTaskName.Name = "txtExportTaskName"
        Me.txtExportTaskName.Size = New System.Drawing.Size(350, 20)
        Me.txtExportTaskName.TabIndex = 6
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
        Me.ScheduleSettingsPanel.Location = New System.Drawing.Point(6, 20)
        Me.ScheduleSettingsPanel.Name = "ScheduleSettingsPanel"
        Me.ScheduleSettingsPanel.Size = New System.Drawing.Size(498, 176)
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
        Me.lblRunAs.Text = "Run As"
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
        Me.grpScheduleMonthly.Location = New System.Drawing.Point(3, 56)
        Me.grpScheduleMonthly.Name = "grpScheduleMonthly"
        Me.grpScheduleMonthly.Size = New System.Drawing.Size(492, 80)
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
        Me.cmdSelectMonths.Text = "Select Months..."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(292, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "of the month"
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
        Me.cmbWeekPart.Items.AddRange(New Object() {"First", "second", "Third", "fourth", "Last"})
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
        Me.optWeekPart.Text = "The"
        '
        'lblOfTheMonths
        '
        Me.lblOfTheMonths.AutoSize = True
        Me.lblOfTheMonths.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblOfTheMonths.Location = New System.Drawing.Point(128, 24)
        Me.lblOfTheMonths.Name = "lblOfTheMonths"
        Me.lblOfTheMonths.Size = New System.Drawing.Size(77, 13)
        Me.lblOfTheMonths.TabIndex = 2
        Me.lblOfTheMonths.Text = "of the month"
        '
        'nudMonthDay
        '
        Me.nudMonthDay.Location = New System.Drawing.Point(64, 24)
        Me.nudMonthDay.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudMonthDay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMonthDay.Name = "nudMonthDay"
        Me.nudMonthDay.Size = New System.Drawing.Size(56, 20)
        Me.nudMonthDay.TabIndex = 1
        Me.nudMonthDay.Tag = "BLOCK"
        Me.nudMonthDay.Value = New Decimal(New Integer() {1, 0, 0, 0})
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
        Me.optDay.Text = "Day"
        '
        'lblScheduledTask
        '
        Me.lblScheduledTask.AutoSize = True
        Me.lblScheduledTask.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblScheduledTask.Location = New System.Drawing.Point(3, 29)
        Me.lblScheduledTask.Name = "lblScheduledTask"
        Me.lblScheduledTask.Size = New System.Drawing.Size(55, 13)
        Me.lblScheduledTask.TabIndex = 70
        Me.lblScheduledTask.Text = "Repeat as"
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
        Me.lblStartTime.Text = "Start Time"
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
        Me.grpScheduleDaily.Size = New System.Drawing.Size(292, 80)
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
        Me.nudDay.Tag = "BLOCK"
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
        Me.cmdAdvanced.Text = "Advanced..."
        '
        'cmbScheduledTask
        '
        Me.cmbScheduledTask.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScheduledTask.Items.AddRange(New Object() {"Daily", "Weekly", "Monthly", "One time only", "At System start up", "At Logon", "When idle"})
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
        Me.grpScheduleIdle.Size = New System.Drawing.Size(352, 80)
        Me.grpScheduleIdle.TabIndex = 80
        Me.grpScheduleIdle.TabStop = False
        Me.grpScheduleIdle.Text = "When Idle"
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
        Me.lblMinutes.Text = "Minutes."
        '
        'nudIdle
        '
        Me.nudIdle.Location = New System.Drawing.Point(212, 24)
        Me.nudIdle.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.nudIdle.Name = "nudIdle"
        Me.nudIdle.Size = New System.Drawing.Size(56, 20)
        Me.nudIdle.TabIndex = 1
        Me.nudIdle.Tag = "BLOCK"
        '
        'lblIdleFor
        '
        Me.lblIdleFor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblIdleFor.Location = New System.Drawing.Point(20, 24)
        Me.lblIdleFor.Name = "lblIdleFor"
        Me.lblIdleFor.Size = New System.Drawing.Size(208, 23)
        Me.lblIdleFor.TabIndex = 0
        Me.lblIdleFor.Text = "When idle for at least this length of time:"
        '
        'cmdPassword
        '
        Me.cmdPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPassword.Location = New System.Drawing.Point(379, 2)
        Me.cmdPassword.Name = "cmdPassword"
        Me.cmdPassword.Size = New System.Drawing.Size(111, 23)
        Me.cmdPassword.TabIndex = 69
        Me.cmdPassword.Text = "Set Password..."
        '
        'lblScheduleDescription
        '
        Me.lblScheduleDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblScheduleDescription.Location = New System.Drawing.Point(3, 140)
        Me.lblScheduleDescription.Name = "lblScheduleDescription"
        Me.lblScheduleDescription.Size = New System.Drawing.Size(492, 33)
        Me.lblScheduleDescription.TabIndex = 75
        Me.lblScheduleDescription.Text = "Description"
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
        Me.grpScheduleWeekly.Size = New System.Drawing.Size(492, 80)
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
        Me.lblWeeksOn.Size = New System.Drawing.Size(59, 13)
        Me.lblWeeksOn.TabIndex = 2
        Me.lblWeeksOn.Text = "week(s) on"
        '
        'nudWeek
        '
        Me.nudWeek.Location = New System.Drawing.Point(65, 24)
        Me.nudWeek.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudWeek.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWeek.Name = "nudWeek"
        Me.nudWeek.Size = New System.Drawing.Size(76, 20)
        Me.nudWeek.TabIndex = 1
        Me.nudWeek.Tag = "BLOCK"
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
        Me.grpScheduleOnce.Size = New System.Drawing.Size(316, 80)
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
        'ScheduleSettingsBox
        '
        Me.ScheduleSettingsBox.Controls.Add(Me.ScheduleSettingsPanel)
        Me.ScheduleSettingsBox.Enabled = False
        Me.ScheduleSettingsBox.Location = New System.Drawing.Point(124, 187)
        Me.ScheduleSettingsBox.Name = "ScheduleSettingsBox"
        Me.ScheduleSettingsBox.Size = New System.Drawing.Size(509, 200)
        Me.ScheduleSettingsBox.TabIndex = 9
        Me.ScheduleSettingsBox.TabStop = False
        Me.ScheduleSettingsBox.Text = "Schedule Settings - (Select the tasks option from Profile tab)"
        '
        'lblGroupList
        '
        Me.lblGroupList.AutoSize = True
        Me.lblGroupList.Location = New System.Drawing.Point(24, 34)
        Me.lblGroupList.Name = "lblGroupList"
        Me.lblGroupList.Size = New System.Drawing.Size(52, 13)
        Me.lblGroupList.TabIndex = 10
        Me.lblGroupList.Text = "Category:"
        Me.lblGroupList.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GroupList
        '
        Me.GroupList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.GroupList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GroupList.FormattingEnabled = True
        Me.GroupList.Location = New System.Drawing.Point(124, 31)
        Me.GroupList.Name = "GroupList"
        Me.GroupList.Size = New System.Drawing.Size(350, 21)
        Me.GroupList.Sorted = True
        Me.GroupList.TabIndex = 11
        '
        'EditGroupListButton
        '
        Me.EditGroupListButton.Location = New System.Drawing.Point(374, 31)
        Me.EditGroupListButton.Name = "EditGroupListButton"
        Me.EditGroupListButton.Size = New System.Drawing.Size(100, 23)
        Me.EditGroupListButton.TabIndex = 12
        Me.EditGroupListButton.Text = "Manage List..."
        Me.EditGroupListButton.UseVisualStyleBackColor = True
        Me.EditGroupListButton.Visible = False
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(24, 61)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(63, 13)
        Me.lblDescription.TabIndex = 13
        Me.lblDescription.Text = "Description:"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(124, 58)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(350, 20)
        Me.txtDescription.TabIndex = 14
        '
        'ScheduleSettingsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.EditGroupListButton)
        Me.Controls.Add(Me.GroupList)
        Me.Controls.Add(Me.lblGroupList)
        Me.Controls.Add(Me.ScheduleSettingsBox)
        Me.Controls.Add(Me.TaskOptionBox)
        Me.Controls.Add(Me.ConnectToSharePointBox)
        Me.Controls.Add(Me.lblExportTaskName)
        Me.Controls.Add(Me.txtExportTaskName)
        Me.PageDescription = "Specify the task name, category, profile and schedule options."
        Me.Name = "Export"
        Me.Size = New System.Drawing.Size(650, 395)
        Me.PageTitle = "Task Settings"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TaskOptionBox.ResumeLayout(False)
        Me.TaskOptionBox.PerformLayout()
        Me.ConnectToSharePointBox.ResumeLayout(False)
        Me.ConnectToSharePointBox.PerformLayout()
        CType(Me.ProfilePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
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
        Me.ScheduleSettingsBox.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TaskSettingsToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents TaskOptionBox As System.Windows.Forms.GroupBox
    Friend WithEvents optRunLater As System.Windows.Forms.RadioButton
    Friend WithEvents optRunNow As System.Windows.Forms.RadioButton
    Friend WithEvents optCreateSchedule As System.Windows.Forms.RadioButton
    Friend WithEvents ConnectToSharePointBox As System.Windows.Forms.GroupBox
    Friend WithEvents UseCurrentUserContextOption As System.Windows.Forms.RadioButton
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents ManageProfileButton As System.Windows.Forms.Button
    Friend WithEvents UseStoredProfileOption As System.Windows.Forms.RadioButton
    Friend WithEvents lblExportTaskName As System.Windows.Forms.Label
    Friend WithEvents txtExportTaskName As System.Windows.Forms.TextBox
    Friend WithEvents WebSsoLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ProfilePictureBox As System.Windows.Forms.PictureBox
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
    Friend WithEvents ScheduleSettingsBox As System.Windows.Forms.GroupBox
    Friend WithEvents lblGroupList As System.Windows.Forms.Label
    Friend WithEvents GroupList As System.Windows.Forms.ComboBox
    Friend WithEvents EditGroupListButton As System.Windows.Forms.Button
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
End Class
End Namespace
