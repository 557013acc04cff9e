' Declares the main settings of a scheduled task: name, type, parameter, enable flag, user name,
' run type and start time, plus day, week, weekday, day-of-month and idle values.
Namespace Pelvera.Office.Application.Schedule
Public Interface IScheduleTaskSettings : Inherits IScheduleAppliable

    Property ScheduleTaskName() As String
    Property ScheduleTaskType() As Integer
    Property ScheduleParameter() As String
    Property EnableSchedule() As Boolean
    Property UserName() As String
    Property ScheduleRunType() As ScheduleTaskRunType
    Property StartTime() As String
    Property DaysInterval() As Integer
    Property WeeksInterval() As Integer
    Property SelectedWeekDays() As String
    Property DayOfMonth() As Integer
    Property WeekPart() As ScheduleTaskWeekPart
    Property WeekDays() As ScheduleTaskWeekDays
    Property IdleInterval() As Integer

    ''' <summary>
    ''' The interface fixes no order among defaults, load and save, so any required sequence is up
    ''' to the implementation.
    ''' </summary>
    Sub InitializeDefaultScheduleSettings()
    Sub LoadScheduleSettings()
    Sub SaveScheduleSettings()

End Interface
End Namespace
