Imports Pelvera.Windows.Application.Logging

Namespace Logging
    ''' <summary>
    ''' The application's shared error log writer under the name its callers use:
    ''' ErrorLog.ActiveErrorLogWriter.
    ''' </summary>
    Public NotInheritable Class AppLogger

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Instance() As IErrorLogWriter
            Get
                Return ErrorLog.ActiveErrorLogWriter
            End Get
        End Property
    End Class
End Namespace
