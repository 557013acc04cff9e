Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
Partial Class TaskSettingsPage
    Inherits Pelvera.Windows.Application.UI.FormView

    Friend WithEvents lblExportTaskName As Label
    Friend WithEvents txtExportTaskName As TextBox
    Friend WithEvents optCreateSchedule As RadioButton
    Friend WithEvents optRunNow As RadioButton
    Friend WithEvents optRunLater As RadioButton
    Friend WithEvents TaskOptionBox As GroupBox
    Friend WithEvents BaloonTip As ToolTip
    Friend WithEvents SchedulePanel As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents ScheduleSettingsBox As GroupBox
    Friend WithEvents ScheduleSettingsPanel As Panel
    Friend WithEvents grpScheduleMonthly As GroupBox
    Friend WithEvents cmdSelectMonths As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents cmbDayOfWeek As ComboBox
    Friend WithEvents cmbWeekPart As ComboBox
    Friend WithEvents optWeekPart As RadioButton
    Friend WithEvents lblOfTheMonths As Label
    Friend WithEvents nudMonthDay As NumericUpDown
    Friend WithEvents optDay As RadioButton
    Friend WithEvents grpScheduleOnce As GroupBox
    Friend WithEvents dtpOnce As DateTimePicker
    Friend WithEvents lblRunOn As Label
    Friend WithEvents cmdAdvanced As Button
    Friend WithEvents dtpStartTime As DateTimePicker
    Friend WithEvents lblStartTime As Label
    Friend WithEvents lblScheduledTask As Label
    Friend WithEvents lblScheduleDescription As Label
    Friend WithEvents cmbScheduledTask As ComboBox
    Friend WithEvents grpScheduleDaily As GroupBox
    Friend WithEvents nudDay As NumericUpDown
    Friend WithEvents lblEveryDay As Label
    Friend WithEvents lblDays As Label
    Friend WithEvents cmdPassword As Button
    Friend WithEvents grpScheduleIdle As GroupBox
    Friend WithEvents lblMinutes As Label
    Friend WithEvents nudIdle As NumericUpDown
    Friend WithEvents lblIdleFor As Label
    Friend WithEvents lblRunAs As Label
    Friend WithEvents grpScheduleWeekly As GroupBox
    Friend WithEvents chkSun As CheckBox
    Friend WithEvents chkSat As CheckBox
    Friend WithEvents chkFri As CheckBox
    Friend WithEvents chkThu As CheckBox
    Friend WithEvents chkWed As CheckBox
    Friend WithEvents chkTue As CheckBox
    Friend WithEvents chkMon As CheckBox
    Friend WithEvents lblWeeksOn As Label
    Friend WithEvents nudWeek As NumericUpDown
    Friend WithEvents lblEvery As Label
    Friend WithEvents txtRunAs As TextBox
    Friend WithEvents SharePointPanel As Panel
    Friend WithEvents ConnectAsPanel As Panel
    Friend WithEvents AuthenticationLabel As Label
End Class
End Namespace
