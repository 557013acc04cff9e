' Adds dates, repetition and stop behaviour to a schedule, with the dates kept as strings.
Namespace Pelvera.Windows.Application.Schedule
    Public Interface IScheduleAdvancedOptions
        Inherits IScheduleAppliable
        Property StartDate() As String
        Property HasEndDate() As Boolean
        Property EndDate() As String
        Property IsRepeated() As Boolean
        Property RepeatedCount() As Integer
        Property RepeatedDuration() As Integer
        ''' <summary>
        ''' Chooses whether to kill the task when its repeat duration ends.
        ''' </summary>
        Property StopTaskIfStillRunning() As ScheduleTaskStopType
    End Interface
End Namespace
