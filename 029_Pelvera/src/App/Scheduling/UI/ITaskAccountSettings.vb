' Declares a task view's account settings: a password, an account-error flag and a
' password-changed flag.
Namespace App.Scheduling.UI

    ''' <summary>
    '''   Represents the view class.
    ''' </summary>
    Public Interface ITaskAccountSettings
        Inherits IScheduleTaskBase

        Property Password() As String

        Property IsErrorAccount() As Boolean

        Property HasPasswordChanged() As Boolean

    End Interface

End Namespace
