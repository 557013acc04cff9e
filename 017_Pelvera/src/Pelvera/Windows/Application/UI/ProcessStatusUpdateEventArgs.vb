' Carries a status message and an integer completion percentage as read-only event data, set once
' by either constructor and exposed through the two properties.
Namespace Pelvera.Windows.Application.UI
Public Class ProcessStatusUpdateEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' Returns the text exactly as the constructor received it, including Nothing.
    ''' </summary>
    Public ReadOnly Property StatusText() As String
        Get
            Return _statusText
        End Get
    End Property

    ''' <summary>
    ''' The constructors store any integer as given and do not clamp it to 0–100.
    ''' </summary>
    Public ReadOnly Property PercentageCompleted() As Integer
        Get
            Return _percentageCompleted
        End Get
    End Property

    Private _statusText As String
    Private _percentageCompleted As Integer

    ''' <summary>
    ''' The percentage defaults to 0. The event source always uses the two-argument overload.
    ''' </summary>
    Public Sub New(ByVal statusText As String)
        _statusText = statusText
        _percentageCompleted = 0
    End Sub

    Public Sub New(ByVal statusText As String, ByVal percentageCompleted As Integer)
        _statusText = statusText
        _percentageCompleted = percentageCompleted
    End Sub

End Class
End Namespace
