Namespace Pelvera.XPlica
    '*****************************************************************************
    Public Interface IScheduleTaskSettings
        Inherits IScheduleAppliable

        '*****************************************************************************
        Sub LoadScheduleSettings()

        '*****************************************************************************
        Sub SaveScheduleSettings()

        '*****************************************************************************
        Sub InitializeDefaultScheduleSettings()

        '*****************************************************************************
        Property ScheduleTaskName() As String

        '*****************************************************************************
        Property ScheduleTaskType() As TaskType

        '*****************************************************************************
        Property EnableSchedule() As Boolean

        '*****************************************************************************
        Property UserName() As String

        '*****************************************************************************
        Property ScheduleRunType() As ScheduleTaskRunType

        '*****************************************************************************
        Property StartTime() As String

        '*****************************************************************************
        Property DaysInterval() As Integer

        '*****************************************************************************
        Property WeeksInterval() As Integer

        '*****************************************************************************
        Property SelectedWeekDays() As String

        '*****************************************************************************
        Property DayOfMonth() As Integer

        '*****************************************************************************
        Property WeekPart() As ScheduleTaskWeekPart

        '*****************************************************************************
        Property WeekDays() As ScheduleTaskWeekDays

        '*****************************************************************************
        Property IdleInterval() As Integer

    End Interface
End Namespace
