' Gathers one scheduled task's name, account, enablement and timing, and the subs that fill these
' properties with defaults, load them and save them.
Namespace Pelvera.Windows.Application.Schedule
    Public Interface IScheduleTaskSettings
        Inherits IScheduleAppliable
        Property ScheduleTaskName() As String
        ''' <summary>
        ''' ScheduleTaskType is a plain Integer, separate from the ScheduleRunType enum that holds
        ''' the run frequency.
        ''' </summary>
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
        Sub InitializeDefaultScheduleSettings()
        Sub LoadScheduleSettings()
        Sub SaveScheduleSettings()
    End Interface
End Namespace
