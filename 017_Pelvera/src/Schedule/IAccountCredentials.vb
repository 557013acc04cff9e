' Adds a password and account status flags to the schedule task description.
Namespace Schedule
Public Interface IAccountCredentials
    Inherits IScheduleTaskInfo

    Property Password As String
    Property IsErrorAccount As Boolean
    Property HasPasswordChanged As Boolean

End Interface
End Namespace
