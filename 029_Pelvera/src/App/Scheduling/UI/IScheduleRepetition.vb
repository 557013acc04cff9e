' Declares the repetition settings of a schedule view; both dates travel as strings, not dates.
Namespace App.Scheduling.UI

    ''' <summary>
    ''' Represents the view class 
    ''' </summary>
    Public Interface IScheduleRepetition
        Inherits IScheduleTaskBase

        Property StartDate() As String

        Property HasEndDate() As Boolean

        Property EndDate() As String

        Property IsRepeated() As Boolean

        Property RepeatedCount() As Integer

        Property RepeatedDuration() As Integer

        ''' <summary>
        ''' Two stop values exist: DontKillJobAtDurationEnd is 0, KillJobAtDurationEnd is 1.
        ''' </summary>
        Property StopTaskIfStillRunning() As Pelvera.Office.Application.Schedule.ScheduleTaskStopType

    End Interface

End Namespace
