' Declares a schedule task view's settings, with start time and selected week days held as
' strings, and methods to set defaults, load and save them.
Namespace App.Scheduling.UI

    ''' <summary>
    '''  Represents the view class
    ''' </summary>
    Public Interface IScheduleTaskSettings
        Inherits IScheduleTaskBase

        Property ScheduleTaskName() As String

        Property ScheduleTaskType() As Integer

        Property ScheduleParameter() As String

        Property EnableSchedule() As Boolean

        Property UserName() As String

        ''' <summary>
        ''' Eight run types exist, numbered 0 (RunDaily) to 7 (RunOnIdle).
        ''' </summary>
        Property ScheduleRunType() As Pelvera.Office.Application.Schedule.ScheduleTaskRunType

        Property StartTime() As String

        Property DaysInterval() As Integer

        Property WeeksInterval() As Integer

        Property SelectedWeekDays() As String

        Property DayOfMonth() As Integer

        Property WeekPart() As Pelvera.Office.Application.Schedule.ScheduleTaskWeekPart

        ''' <summary>
        ''' ScheduleTaskWeekDays skips the value 4: Thursday is 3 and Friday is 5.
        ''' </summary>
        Property WeekDays() As Pelvera.Office.Application.Schedule.ScheduleTaskWeekDays

        Property IdleInterval() As Integer
        Sub InitializeDefaultScheduleSettings()
        Sub LoadScheduleSettings()
        Sub SaveScheduleSettings()

    End Interface

End Namespace
