' Declares advanced schedule options: a start date, a HasEndDate flag with an end date, repetition
' count and duration, and a stop policy for a task still running.
Namespace Pelvera.Office.Application.Schedule
Public Interface IScheduleAdvancedOptions : Inherits IScheduleAppliable

    Property StartDate() As String
    Property HasEndDate() As Boolean
    Property EndDate() As String
    Property IsRepeated() As Boolean
    Property RepeatedCount() As Integer
    Property RepeatedDuration() As Integer
    Property StopTaskIfStillRunning() As ScheduleTaskStopType

End Interface
End Namespace
