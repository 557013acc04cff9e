' Describes when a schedule starts and ends and how it repeats, keeping dates as strings; its stop
' setting uses ScheduleTaskStopType.
Imports Pelvera.Windows.Application.Schedule
Namespace Schedule
Public Interface IScheduleRepetition
    Inherits IScheduleTaskInfo

    Property StartDate As String

    Property HasEndDate As Boolean

    Property EndDate As String

    Property IsRepeated As Boolean

    Property RepeatedCount As Integer

    Property RepeatedDuration As Integer

    Property StopTaskIfStillRunning As ScheduleTaskStopType

End Interface
End Namespace
