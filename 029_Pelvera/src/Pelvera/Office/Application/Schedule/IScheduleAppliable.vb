' Base contract for the other schedule interfaces here, which all inherit its single task
' description.
Namespace Pelvera.Office.Application.Schedule
Public Interface IScheduleAppliable

    Property ScheduleTaskDescription() As String

End Interface
End Namespace
