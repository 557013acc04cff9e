' Adds a scheduled task's password, plus flags for an account error and a password change.
Namespace Pelvera.Windows.Application.Schedule
    Public Interface ISchedulePasswordSettings
        Inherits IScheduleAppliable
        Property Password() As String
        Property IsErrorAccount() As Boolean
        Property HasPasswordChanged() As Boolean
    End Interface
End Namespace
