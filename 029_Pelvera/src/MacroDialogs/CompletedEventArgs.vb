' Carries the result of a finished run: a key string fixed at construction and a success flag that
' handlers may still overwrite after the event is raised.
Namespace MacroDialogs
Public Class CompletedEventArgs
    Inherits EventArgs

    Friend _successful As Boolean
    Friend _key As String

    Friend Sub New(ByVal status As String, ByVal success As Boolean)
        _key = status
        _successful = success
    End Sub

    Public ReadOnly Property Key() As String
        Get
            Return Me._key
        End Get
    End Property

    Public Property Successful() As Boolean
        Get
            Return Me._successful
        End Get
        Set(ByVal bSuccess As Boolean)
            _successful = bSuccess
        End Set
    End Property

End Class
End Namespace
