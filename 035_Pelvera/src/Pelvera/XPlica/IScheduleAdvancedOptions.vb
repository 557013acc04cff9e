' Adds start and optional end dates (held as strings) to a schedule, along with repetition count
' and duration and whether a still running task is stopped.
Namespace Pelvera.XPlica
    Public Interface IScheduleAdvancedOptions
        Inherits IScheduleAppliable

        Property StartDate() As String
        Property HasEndDate() As Boolean
        Property EndDate() As String
        Property IsRepeated() As Boolean
        Property RepeatedCount() As Integer
        Property RepeatedDuration() As Integer
        Property StopTaskIfStillRunning() As ScheduleTaskStopType
    End Interface
End Namespace
