Namespace Pelvera.Windows.Application.Logging
    ''' <summary>
    ''' Indicates the errors raised when 
    ''' the <see cref="TextErrorLogWriter"/>
    ''' implementation class cannot 
    ''' retrieve the headers information
    ''' from an existing log file.
    ''' </summary>
    Public Class HeaderCheckingFailedException
        Inherits ErrorLogException
        ''' <summary>
        ''' Initializes a new instance of the <see cref="HeaderCheckingFailedException"/> class.
        ''' </summary>
        ''' <param name="message">The error message that explains the reason for the exception.</param>
        Public Sub New(ByVal message As String)
            ' Raised when reading the first line of an existing log fails. The ErrorLogPath setter
            ' rethrows it unchanged instead of wrapping it.
            MyBase.New(message)
        End Sub
    End Class
End Namespace
