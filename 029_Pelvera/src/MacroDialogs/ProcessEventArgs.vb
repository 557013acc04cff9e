' Passes the work request to a ProcessRequested handler: an optional key string and an arbitrary
' user object, both read-only once built.
Namespace MacroDialogs
Public Class ProcessEventArgs
    Inherits EventArgs

    Private statusText As String
    Private userData As Object

    ''' <summary>
    ''' With one argument, Key stays Nothing and the argument becomes Value.
    ''' </summary>
    Public Sub New(ByVal status As Object)
        statusText = Nothing
        userData = status
    End Sub

    Public Sub New(ByVal status As String, ByVal userData As Object)
        statusText = status
        Me.userData = userData
    End Sub

    Public ReadOnly Property Key() As String
        Get
            Return Me.statusText
        End Get
    End Property

    Public ReadOnly Property Value() As Object
        Get
            Return Me.userData
        End Get
    End Property
End Class

End Namespace
