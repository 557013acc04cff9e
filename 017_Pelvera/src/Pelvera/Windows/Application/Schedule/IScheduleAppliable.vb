' Shared base that gives the schedule settings interfaces a task description string.
Namespace Pelvera.Windows.Application.Schedule
    Public Interface IScheduleAppliable
        Property ScheduleTaskDescription() As String
    End Interface
End Namespace
