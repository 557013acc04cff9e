' Shared base of the other schedule interfaces, holding only a description.
Namespace Schedule
Public Interface IScheduleTaskInfo
    Property ScheduleTaskDescription As String


End Interface
End Namespace
