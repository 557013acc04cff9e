' Holds the fields of a schedule task: name, type, parameter, user, run type, start time and the
' daily, weekly, monthly and idle intervals. It also exposes operations to set defaults, load and
' save them.
Imports Pelvera.Windows.Application.Schedule
Namespace Schedule
Public Interface IScheduleSettings
    Inherits IScheduleTaskInfo

    Property ScheduleTaskName As String
    Property ScheduleTaskType As Integer
    Property ScheduleParameter As String
    Property EnableSchedule As Boolean
    Property UserName As String
    Property ScheduleRunType As ScheduleTaskRunType
    Property StartTime As String
    Property DaysInterval As Integer
    Property WeeksInterval As Integer
    ''' <summary>
    ''' Selected weekdays are held as a String, while WeekDays uses the ScheduleTaskWeekDays type.
    ''' </summary>
    Property SelectedWeekDays As String
    Property DayOfMonth As Integer
    Property WeekPart As ScheduleTaskWeekPart
    Property WeekDays As ScheduleTaskWeekDays
    Property IdleInterval As Integer

    Sub InitializeDefaultScheduleSettings()
    Sub LoadScheduleSettings()
    Sub SaveScheduleSettings()

End Interface
End Namespace
