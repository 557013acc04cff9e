' Adds the selected months, held as one string, to the schedule task description.
Namespace Schedule
Public Interface IMonthlySchedule
    Inherits IScheduleTaskInfo

    Property SelectedMonths As String

End Interface
End Namespace
