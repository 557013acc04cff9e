' Adds a password and two account-state flags to the shared task description.
Namespace Pelvera.Office.Application.Schedule
Public Interface ISchedulePasswordSettings : Inherits IScheduleAppliable

    Property Password() As String
    Property IsErrorAccount() As Boolean
    Property HasPasswordChanged() As Boolean

End Interface
End Namespace
