' Account password settings for a schedule, with flags for an account error and a password change.
Namespace Pelvera.XPlica
    Public Interface ISchedulePasswordSettings
        Inherits IScheduleAppliable

        Property Password() As String
        Property IsErrorAccount() As Boolean
        Property HasPasswordChanged() As Boolean

    End Interface
End Namespace
