Namespace Pelvera.Windows.Application.Schedule
''' <summary>
''' Texts of a scheduled job for the task managers' detail views, read from the late-bound job
''' object as the other shared helpers do. Errors reach the caller, which logs them.
''' </summary>
Partial Public Class ScheduleTaskSettings

    ''' <summary>
    ''' "True" when the job's flag list lacks DisabledFlag (the rule of IsTaskEnabled), else "False".
    ''' A Nothing job gives an empty string.
    ''' </summary>
    Public Shared Function GetEnabledText(ByVal objJob As Object) As String
        If objJob Is Nothing Then Return String.Empty
        Dim flagList As Object = Nothing
        Dim spacePosition As Object = Nothing
        objJob.GetStatus(flagList, spacePosition)
        Return CStr(InStr(CStr(flagList), My.msgs.DisabledFlag) = 0)
    End Function

    ''' <summary>
    ''' Start boundary and start time of the job's first trigger, the one SaveScheduleSettings
    ''' writes.
    ''' </summary>
    Public Shared Function GetStartTimeText(ByVal objJob As Object) As String
        If objJob Is Nothing Then Return String.Empty
        Dim trigger As Object = objJob.GetTrigger(1)
        Return (CStr(trigger.StartBoundary) & My.msgs.DateTimeSeparator & CStr(trigger.StartTime)).Trim()
    End Function

    ''' <summary>
    ''' End boundary of the job's first trigger; empty when the job has no end date.
    ''' </summary>
    Public Shared Function GetEndTimeText(ByVal objJob As Object) As String
        If objJob Is Nothing Then Return String.Empty
        Dim trigger As Object = objJob.GetTrigger(1)
        Return CStr(trigger.EndBoundary).Trim()
    End Function

    ''' <summary>
    ''' Site address of a scheduled list task.
    ''' </summary>
    Public Shared Function GetWebUrl(ByVal scheduledTask As Object) As String
        If scheduledTask Is Nothing Then Return String.Empty
        Return CStr(scheduledTask.WebUrl).Trim()
    End Function

    ''' <summary>
    ''' List name of a scheduled list task.
    ''' </summary>
    Public Shared Function GetListName(ByVal scheduledTask As Object) As String
        If scheduledTask Is Nothing Then Return String.Empty
        Return CStr(scheduledTask.ListName).Trim()
    End Function

    ''' <summary>
    ''' View name of a scheduled list task.
    ''' </summary>
    Public Shared Function GetViewName(ByVal scheduledTask As Object) As String
        If scheduledTask Is Nothing Then Return String.Empty
        Return CStr(scheduledTask.ViewName).Trim()
    End Function

End Class
End Namespace
