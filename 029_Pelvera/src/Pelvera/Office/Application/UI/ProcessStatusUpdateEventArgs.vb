Namespace Pelvera.Office.Application.UI
''' <summary>
''' Status text and completion percentage carried by IProcessStatusUpdatable.ProcessStatusUpdate.
''' </summary>
Public Class ProcessStatusUpdateEventArgs
    Inherits System.EventArgs

    Private _statusText As String
    Private _percentageCompleted As Integer

    Public Sub New(ByVal statusText As String, ByVal percentageCompleted As Integer)
        _statusText = statusText
        _percentageCompleted = percentageCompleted
    End Sub

    Public ReadOnly Property StatusText() As String
        Get
            Return _statusText
        End Get
    End Property

    Public ReadOnly Property PercentageCompleted() As Integer
        Get
            Return _percentageCompleted
        End Get
    End Property

End Class
End Namespace
