' The logging service under the name that this part's collect requests and pages write to (Logging.LogService.Instance),
' declared nowhere: its instance is the application's active error log writer (part 017's ErrorLog).
Namespace Logging

    Public NotInheritable Class LogService

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Instance() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Get
                Return Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter
            End Get
        End Property

    End Class

End Namespace
