Namespace Pelvera.Windows.Application.Logging
    ''' <summary>
    ''' Indicates the errors raised during 
    ''' when <see cref="TextErrorLogWriter"/>
    ''' failed to write 'log entry' to a file.
    ''' </summary>
    Public Class LogEntryWritingFailedException
        Inherits ErrorLogException
        ''' <summary>
        ''' Initializes a new instance of the <see cref="LogEntryWritingFailedException"/> class.
        ''' </summary>
        ''' <param name="message">The error message that explains the reason for the exception.</param>
        Public Sub New(ByVal message As String)
            ' Every WriteToLog overload wraps any failure into this type, including failures while
            ' opening the file, and keeps only the message.
            MyBase.New(message)
        End Sub
    End Class
End Namespace
