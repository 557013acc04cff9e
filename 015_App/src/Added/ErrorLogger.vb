Imports Pelvera.Windows.Application.Logging

Namespace Logging

    ''' <summary>
    ''' The application's error log writer under the name that the list exporter's forms call
    ''' (GetInstance, Instance, GetErrorLogWriter, GetLogWriter, GetLogger, log, logger); each hands on to
    ''' Logging.LogManager. TRACE_ERROR is the label that the forms log their caught errors under.
    ''' </summary>
    Friend NotInheritable Class ErrorLogger

        Public Const TRACE_ERROR As String = NameOf(TRACE_ERROR)

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property logger As IErrorLogWriter
            Get
                Return LogManager.GetLogger()
            End Get
        End Property

        Public Shared Function log() As IErrorLogWriter
            Return LogManager.GetLogger()
        End Function

        Public Shared Function GetInstance() As IErrorLogWriter
            Return LogManager.GetLogger()
        End Function

        Public Shared Function Instance() As IErrorLogWriter
            Return LogManager.GetLogger()
        End Function

        Public Shared Function GetErrorLogWriter() As IErrorLogWriter
            Return LogManager.GetLogger()
        End Function

        Public Shared Function GetLogWriter() As IErrorLogWriter
            Return LogManager.GetLogWriter()
        End Function

        Public Shared Function GetLogger() As IErrorLogWriter
            Return LogManager.GetLogger()
        End Function

    End Class

End Namespace
