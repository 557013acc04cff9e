' Shared base of the schedule interfaces, providing a task description property.
Namespace Pelvera.XPlica
    Public Interface IScheduleAppliable

        Property ScheduleTaskDescription() As String

    End Interface
End Namespace
