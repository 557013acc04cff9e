Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskSettingsView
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
        Me.components = New System.ComponentModel.Container()
        Me.txtExportTaskName = New System.Windows.Forms.TextBox()
        Me.optRunNow = New System.Windows.Forms.RadioButton()
        Me.optCreateSchedule = New System.Windows.Forms.RadioButton()
        Me.optRunLater = New System.Windows.Forms.RadioButton()
        Me.lblExportTaskName = New System.Windows.Forms.Label()
        Me.TaskOptionsBox = New System.Windows.Forms.GroupBox()
        Me.TaskSettingsToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ConnectToOffice365Box = New System.Windows.Forms.GroupBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.UsePersistentWebSsoOption = New System.Windows.Forms.RadioButton()
        Me.WebSsoLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.ConnectPanel = New System.Windows.Forms.Panel()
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
        Me.ConnectToSharePointBothBox = New System.Windows.Forms.GroupBox()
        Me.UserProfileForSharePointBothPanel = New System.Windows.Forms.Panel()
        Me.SourceLabel = New System.Windows.Forms.Label()
        Me.DestinationProfilePictureBox = New System.Windows.Forms.PictureBox()
        Me.DestinationLabel = New System.Windows.Forms.Label()
        Me.SourceProfilePictureBox = New System.Windows.Forms.PictureBox()
        Me.SourceProfileList = New System.Windows.Forms.ComboBox()
        Me.DestinationProfileManageButton = New System.Windows.Forms.Button()
        Me.DestinationProfileList = New System.Windows.Forms.ComboBox()
        Me.SourceProfileManageButton = New System.Windows.Forms.Button()
        Me.UseStoredProfilesOption = New System.Windows.Forms.RadioButton()
        Me.PromptMeForUserContextOption = New System.Windows.Forms.RadioButton()
        Me.ConnectToSharePointBox = New System.Windows.Forms.GroupBox()
        Me.ProfilePictureBox = New System.Windows.Forms.PictureBox()
        Me.UseCurrentUserContextOption = New System.Windows.Forms.RadioButton()
        Me.ProfileList = New System.Windows.Forms.ComboBox()
        Me.ManageProfileButton = New System.Windows.Forms.Button()
        Me.UseStoredProfileOption = New System.Windows.Forms.RadioButton()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.cbColor = New System.Windows.Forms.ComboBox()
        Me.btnCatogory = New System.Windows.Forms.Button()
        Me.lblCategories = New System.Windows.Forms.Label()
        Me.lblDescription = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TaskOptionsBox.SuspendLayout()
        Me.ConnectToOffice365Box.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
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
        Me.ConnectToSharePointBothBox.SuspendLayout()
        Me.UserProfileForSharePointBothPanel.SuspendLayout()
        CType(Me.DestinationProfilePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SourceProfilePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ConnectToSharePointBox.SuspendLayout()
        CType(Me.ProfilePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.lblExportTaskName.Text = "Task Name:"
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
        Me.TaskOptionsBox.Text = "Last Run:"
        '
        'TaskSettingsToolTip
        '
        Me.TaskSettingsToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.TaskSettingsToolTip.ToolTipTitle = "Date and Time Format"
        '
        'ConnectToOffice365Box
        '
        Me.ConnectToOffice365Box.Controls.Add(Me.FlowLayoutPanel1)
        Me.ConnectToOffice365Box.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConnectToOffice365Box.Location = New System.Drawing.Point(0, 0)
        Me.ConnectToOffice365Box.Name = "ConnectToOffice365Box"
        Me.ConnectToOffice365Box.Size = New System.Drawing.Size(583, 47)
        Me.ConnectToOffice365Box.TabIndex = 87
        Me.ConnectToOffice365Box.TabStop = False
        Me.ConnectToOffice365Box.Text = "Connect to Office365"
        Me.ConnectToOffice365Box.Visible = False
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.UsePersistentWebSsoOption)
        Me.FlowLayoutPanel1.Controls.Add(Me.WebSsoLinkLabel)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(3, 16)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Padding = New System.Windows.Forms.Padding(5, 2, 0, 0)
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(577, 28)
        Me.FlowLayoutPanel1.TabIndex = 7
        '
        'UsePersistentWebSsoOption
        '
        Me.UsePersistentWebSsoOption.AutoSize = True
        Me.UsePersistentWebSsoOption.Checked = True
        Me.UsePersistentWebSsoOption.Location = New System.Drawing.Point(8, 5)
        Me.UsePersistentWebSsoOption.Name = "UsePersistentWebSsoOption"
        Me.UsePersistentWebSsoOption.Size = New System.Drawing.Size(304, 17)
        Me.UsePersistentWebSsoOption.TabIndex = 0
        Me.UsePersistentWebSsoOption.TabStop = True
        Me.UsePersistentWebSsoOption.Text = "Prompt me when necessary and store information for future logins"
        Me.UsePersistentWebSsoOption.UseVisualStyleBackColor = True
        '
        'WebSsoLinkLabel
        '
        Me.WebSsoLinkLabel.AutoSize = True
        Me.WebSsoLinkLabel.LinkArea = New System.Windows.Forms.LinkArea(24, 17)
        Me.WebSsoLinkLabel.Location = New System.Drawing.Point(318, 2)
        Me.WebSsoLinkLabel.Name = "WebSsoLinkLabel"
        Me.WebSsoLinkLabel.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.WebSsoLinkLabel.Size = New System.Drawing.Size(235, 21)
        Me.WebSsoLinkLabel.TabIndex = 6
        Me.WebSsoLinkLabel.TabStop = True
        Me.WebSsoLinkLabel.Text = "Manage stored information on the SSO Dashboard"
        Me.WebSsoLinkLabel.UseCompatibleTextRendering = True
        '
        'ConnectPanel
        '
        Me.ConnectPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ConnectPanel.Controls.Add(Me.ScheduleSettingsBox)
        Me.ConnectPanel.Controls.Add(Me.ConnectToSharePointBothBox)
        Me.ConnectPanel.Controls.Add(Me.ConnectToSharePointBox)
        Me.ConnectPanel.Controls.Add(Me.ConnectToOffice365Box)
        Me.ConnectPanel.Location = New System.Drawing.Point(104, 83)
        Me.ConnectPanel.Name = "ConnectPanel"
        Me.ConnectPanel.Size = New System.Drawing.Size(583, 277)
        Me.ConnectPanel.TabIndex = 88
        '
        'ScheduleSettingsBox
        '
        Me.ScheduleSettingsBox.Controls.Add(Me.ScheduleSettingsPanel)
        Me.ScheduleSettingsBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ScheduleSettingsBox.Enabled = False
        Me.ScheduleSettingsBox.Location = New System.Drawing.Point(0, 239)
        Me.ScheduleSettingsBox.Name = "ScheduleSettingsBox"
        Me.ScheduleSettingsBox.Size = New System.Drawing.Size(583, 200)
        Me.ScheduleSettingsBox.TabIndex = 89
        Me.ScheduleSettingsBox.TabStop = False
        Me.ScheduleSettingsBox.Text = "Schedule Settings"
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
        Me.lblRunAs.Text = "Run As:"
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
        Me.Label3.Text = "of the months"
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
        Me.lblOfTheMonths.Text = "of the months"
        '
        'nudMonthDay
        '
        Me.nudMonthDay.Location = New System.Drawing.Point(64, 24)
        Me.nudMonthDay.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudMonthDay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMonthDay.Name = "nudMonthDay"
        Me.nudMonthDay.Size = New System.Drawing.Size(56, 20)
        Me.nudMonthDay.TabIndex = 1
        Me.nudMonthDay.Tag = "Startup_Options.htm|Startup_Options_nud"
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
        Me.lblScheduledTask.Text = "Run Task:"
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
        Me.lblStartTime.Text = "Start Time:"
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
        Me.nudDay.Tag = "Startup_Options.htm|Startup_Options_nud"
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
        Me.dtpStartTime.CustomFormat = "HH:mm"
        Me.dtpStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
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
        Me.cmdAdvanced.Text = "Advanced ..."
        Me.cmdAdvanced.Visible = False
        '
        'cmbScheduledTask
        '
        Me.cmbScheduledTask.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScheduledTask.Items.AddRange(New Object() {"Daily", "Weekly", "Monthly", "One Time", "At Startup", "When I Log On", "When The Computer Is Idle"})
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
        Me.grpScheduleIdle.Text = "Idle"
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
        Me.nudIdle.Tag = "Startup_Options.htm|Startup_Options_nud"
        '
        'lblIdleFor
        '
        Me.lblIdleFor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblIdleFor.Location = New System.Drawing.Point(20, 24)
        Me.lblIdleFor.Name = "lblIdleFor"
        Me.lblIdleFor.Size = New System.Drawing.Size(208, 23)
        Me.lblIdleFor.TabIndex = 0
        Me.lblIdleFor.Text = "Start the task only if the computer is idle for"
        '
        'cmdPassword
        '
        Me.cmdPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPassword.Location = New System.Drawing.Point(379, 2)
        Me.cmdPassword.Name = "cmdPassword"
        Me.cmdPassword.Size = New System.Drawing.Size(111, 23)
        Me.cmdPassword.TabIndex = 69
        Me.cmdPassword.Text = "Set Password...  "
        '
        'lblScheduleDescription
        '
        Me.lblScheduleDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblScheduleDescription.Location = New System.Drawing.Point(3, 140)
        Me.lblScheduleDescription.Name = "lblScheduleDescription"
        Me.lblScheduleDescription.Size = New System.Drawing.Size(492, 33)
        Me.lblScheduleDescription.TabIndex = 75
        Me.lblScheduleDescription.Text = "Task Descriptions"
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
        Me.nudWeek.Tag = "Startup_Options.htm|Startup_Options_nud"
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
        Me.grpScheduleOnce.Text = "One Time"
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
        Me.lblRunOn.Text = "Run On:"
        '
        'txtRunAs
        '
        Me.txtRunAs.Location = New System.Drawing.Point(66, 2)
        Me.txtRunAs.Name = "txtRunAs"
        Me.txtRunAs.ReadOnly = True
        Me.txtRunAs.Size = New System.Drawing.Size(307, 20)
        Me.txtRunAs.TabIndex = 68
        '
        'ConnectToSharePointBothBox
        '
        Me.ConnectToSharePointBothBox.Controls.Add(Me.UserProfileForSharePointBothPanel)
        Me.ConnectToSharePointBothBox.Controls.Add(Me.UseStoredProfilesOption)
        Me.ConnectToSharePointBothBox.Controls.Add(Me.PromptMeForUserContextOption)
        Me.ConnectToSharePointBothBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConnectToSharePointBothBox.Location = New System.Drawing.Point(0, 123)
        Me.ConnectToSharePointBothBox.Name = "ConnectToSharePointBothBox"
        Me.ConnectToSharePointBothBox.Size = New System.Drawing.Size(583, 116)
        Me.ConnectToSharePointBothBox.TabIndex = 91
        Me.ConnectToSharePointBothBox.TabStop = False
        Me.ConnectToSharePointBothBox.Text = "Connect to SharePoint"
        Me.ConnectToSharePointBothBox.Visible = False
        '
        'UserProfileForSharePointBothPanel
        '
        Me.UserProfileForSharePointBothPanel.Controls.Add(Me.SourceLabel)
        Me.UserProfileForSharePointBothPanel.Controls.Add(Me.DestinationProfilePictureBox)
        Me.UserProfileForSharePointBothPanel.Controls.Add(Me.DestinationLabel)
        Me.UserProfileForSharePointBothPanel.Controls.Add(Me.SourceProfilePictureBox)
        Me.UserProfileForSharePointBothPanel.Controls.Add(Me.SourceProfileList)
        Me.UserProfileForSharePointBothPanel.Controls.Add(Me.DestinationProfileManageButton)
        Me.UserProfileForSharePointBothPanel.Controls.Add(Me.DestinationProfileList)
        Me.UserProfileForSharePointBothPanel.Controls.Add(Me.SourceProfileManageButton)
        Me.UserProfileForSharePointBothPanel.Enabled = False
        Me.UserProfileForSharePointBothPanel.Location = New System.Drawing.Point(66, 40)
        Me.UserProfileForSharePointBothPanel.Name = "UserProfileForSharePointBothPanel"
        Me.UserProfileForSharePointBothPanel.Size = New System.Drawing.Size(363, 51)
        Me.UserProfileForSharePointBothPanel.TabIndex = 15
        '
        'SourceLabel
        '
        Me.SourceLabel.AutoSize = True
        Me.SourceLabel.Location = New System.Drawing.Point(3, 6)
        Me.SourceLabel.Name = "SourceLabel"
        Me.SourceLabel.Size = New System.Drawing.Size(44, 13)
        Me.SourceLabel.TabIndex = 7
        Me.SourceLabel.Text = "Source"
        '
        'DestinationProfilePictureBox
        '
        Me.DestinationProfilePictureBox.Location = New System.Drawing.Point(327, 30)
        Me.DestinationProfilePictureBox.Name = "DestinationProfilePictureBox"
        Me.DestinationProfilePictureBox.Size = New System.Drawing.Size(16, 16)
        Me.DestinationProfilePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.DestinationProfilePictureBox.TabIndex = 14
        Me.DestinationProfilePictureBox.TabStop = False
        Me.DestinationProfilePictureBox.Visible = False
        '
        'DestinationLabel
        '
        Me.DestinationLabel.AutoSize = True
        Me.DestinationLabel.Location = New System.Drawing.Point(3, 30)
        Me.DestinationLabel.Name = "DestinationLabel"
        Me.DestinationLabel.Size = New System.Drawing.Size(63, 13)
        Me.DestinationLabel.TabIndex = 8
        Me.DestinationLabel.Text = "Destination"
        '
        'SourceProfilePictureBox
        '
        Me.SourceProfilePictureBox.Location = New System.Drawing.Point(327, 6)
        Me.SourceProfilePictureBox.Name = "SourceProfilePictureBox"
        Me.SourceProfilePictureBox.Size = New System.Drawing.Size(16, 16)
        Me.SourceProfilePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.SourceProfilePictureBox.TabIndex = 13
        Me.SourceProfilePictureBox.TabStop = False
        Me.SourceProfilePictureBox.Visible = False
        '
        'SourceProfileList
        '
        Me.SourceProfileList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SourceProfileList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SourceProfileList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SourceProfileList.FormattingEnabled = True
        Me.SourceProfileList.Items.AddRange(New Object() {"Prompt me for password", "--Update Profiles--"})
        Me.SourceProfileList.Location = New System.Drawing.Point(78, 3)
        Me.SourceProfileList.Name = "SourceProfileList"
        Me.SourceProfileList.Size = New System.Drawing.Size(203, 21)
        Me.SourceProfileList.TabIndex = 9
        '
        'DestinationProfileManageButton
        '
        Me.DestinationProfileManageButton.Location = New System.Drawing.Point(287, 26)
        Me.DestinationProfileManageButton.Name = "DestinationProfileManageButton"
        Me.DestinationProfileManageButton.Size = New System.Drawing.Size(34, 23)
        Me.DestinationProfileManageButton.TabIndex = 12
        Me.DestinationProfileManageButton.Text = "..."
        Me.DestinationProfileManageButton.UseVisualStyleBackColor = True
        '
        'DestinationProfileList
        '
        Me.DestinationProfileList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.DestinationProfileList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.DestinationProfileList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DestinationProfileList.FormattingEnabled = True
        Me.DestinationProfileList.Items.AddRange(New Object() {"Prompt me for password", "--Update Profiles--"})
        Me.DestinationProfileList.Location = New System.Drawing.Point(78, 27)
        Me.DestinationProfileList.Name = "DestinationProfileList"
        Me.DestinationProfileList.Size = New System.Drawing.Size(203, 21)
        Me.DestinationProfileList.TabIndex = 10
        '
        'SourceProfileManageButton
        '
        Me.SourceProfileManageButton.Location = New System.Drawing.Point(287, 2)
        Me.SourceProfileManageButton.Name = "SourceProfileManageButton"
        Me.SourceProfileManageButton.Size = New System.Drawing.Size(34, 23)
        Me.SourceProfileManageButton.TabIndex = 11
        Me.SourceProfileManageButton.Text = "..."
        Me.SourceProfileManageButton.UseVisualStyleBackColor = True
        '
        'UseStoredProfilesOption
        '
        Me.UseStoredProfilesOption.AutoSize = True
        Me.UseStoredProfilesOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UseStoredProfilesOption.Location = New System.Drawing.Point(7, 21)
        Me.UseStoredProfilesOption.Name = "UseStoredProfilesOption"
        Me.UseStoredProfilesOption.Size = New System.Drawing.Size(93, 18)
        Me.UseStoredProfilesOption.TabIndex = 6
        Me.UseStoredProfilesOption.Text = "Use Profiles"
        '
        'PromptMeForUserContextOption
        '
        Me.PromptMeForUserContextOption.AutoSize = True
        Me.PromptMeForUserContextOption.Checked = True
        Me.PromptMeForUserContextOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PromptMeForUserContextOption.Location = New System.Drawing.Point(7, 90)
        Me.PromptMeForUserContextOption.Name = "PromptMeForUserContextOption"
        Me.PromptMeForUserContextOption.Size = New System.Drawing.Size(232, 18)
        Me.PromptMeForUserContextOption.TabIndex = 5
        Me.PromptMeForUserContextOption.TabStop = True
        Me.PromptMeForUserContextOption.Text = "Use the account logged on to the computer"
        '
        'ConnectToSharePointBox
        '
        Me.ConnectToSharePointBox.Controls.Add(Me.ProfilePictureBox)
        Me.ConnectToSharePointBox.Controls.Add(Me.UseCurrentUserContextOption)
        Me.ConnectToSharePointBox.Controls.Add(Me.ProfileList)
        Me.ConnectToSharePointBox.Controls.Add(Me.ManageProfileButton)
        Me.ConnectToSharePointBox.Controls.Add(Me.UseStoredProfileOption)
        Me.ConnectToSharePointBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConnectToSharePointBox.Location = New System.Drawing.Point(0, 47)
        Me.ConnectToSharePointBox.Name = "ConnectToSharePointBox"
        Me.ConnectToSharePointBox.Size = New System.Drawing.Size(583, 76)
        Me.ConnectToSharePointBox.TabIndex = 90
        Me.ConnectToSharePointBox.TabStop = False
        Me.ConnectToSharePointBox.Text = "Connect to SharePoint"
        Me.ConnectToSharePointBox.Visible = False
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
        'UseCurrentUserContextOption
        '
        Me.UseCurrentUserContextOption.AutoSize = True
        Me.UseCurrentUserContextOption.Checked = True
        Me.UseCurrentUserContextOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UseCurrentUserContextOption.Location = New System.Drawing.Point(9, 49)
        Me.UseCurrentUserContextOption.Name = "UseCurrentUserContextOption"
        Me.UseCurrentUserContextOption.Size = New System.Drawing.Size(232, 18)
        Me.UseCurrentUserContextOption.TabIndex = 4
        Me.UseCurrentUserContextOption.TabStop = True
        Me.UseCurrentUserContextOption.Text = "Use the account logged on to the computer"
        '
        'ProfileList
        '
        Me.ProfileList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ProfileList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ProfileList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProfileList.Enabled = False
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Items.AddRange(New Object() {"Prompt me for password", "--Update Profiles--"})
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
        Me.ManageProfileButton.Text = "Manage Profiles ..."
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
        Me.UseStoredProfileOption.Text = "Use Profile"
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
        Me.lblDescription.Text = "Description:"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TaskSettingsView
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
        Me.Description = "Enter information about the Export task."
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "TaskSettingsView"
        Me.Size = New System.Drawing.Size(690, 360)
        Me.Title = "Create a new task"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TaskOptionsBox.ResumeLayout(False)
        Me.TaskOptionsBox.PerformLayout()
        Me.ConnectToOffice365Box.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ConnectPanel.ResumeLayout(False)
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
        Me.ConnectToSharePointBothBox.ResumeLayout(False)
        Me.ConnectToSharePointBothBox.PerformLayout()
        Me.UserProfileForSharePointBothPanel.ResumeLayout(False)
        Me.UserProfileForSharePointBothPanel.PerformLayout()
        CType(Me.DestinationProfilePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SourceProfilePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ConnectToSharePointBox.ResumeLayout(False)
        Me.ConnectToSharePointBox.PerformLayout()
        CType(Me.ProfilePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents ConnectToOffice365Box As System.Windows.Forms.GroupBox
    Friend WithEvents ConnectPanel As System.Windows.Forms.Panel
    Friend WithEvents UsePersistentWebSsoOption As System.Windows.Forms.RadioButton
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
    Friend WithEvents ConnectToSharePointBox As System.Windows.Forms.GroupBox
    Friend WithEvents ProfilePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents UseCurrentUserContextOption As System.Windows.Forms.RadioButton
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents ManageProfileButton As System.Windows.Forms.Button
    Friend WithEvents UseStoredProfileOption As System.Windows.Forms.RadioButton
    Friend WithEvents ConnectToSharePointBothBox As System.Windows.Forms.GroupBox
    Friend WithEvents UseStoredProfilesOption As System.Windows.Forms.RadioButton
    Friend WithEvents PromptMeForUserContextOption As System.Windows.Forms.RadioButton
    Friend WithEvents DestinationProfileManageButton As System.Windows.Forms.Button
    Friend WithEvents SourceProfileManageButton As System.Windows.Forms.Button
    Friend WithEvents DestinationProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents SourceProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents DestinationLabel As System.Windows.Forms.Label
    Friend WithEvents SourceLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationProfilePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents SourceProfilePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents WebSsoLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents UserProfileForSharePointBothPanel As System.Windows.Forms.Panel
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents cbColor As System.Windows.Forms.ComboBox
    Friend WithEvents btnCatogory As System.Windows.Forms.Button
    Friend WithEvents lblCategories As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
End Class
End Namespace
