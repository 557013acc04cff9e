Namespace Pelvera.Windows.Application.Logging
    ''' <summary>
    ''' Indicates the errors raised when the physical log file cannot be
    ''' created or opened.
    ''' </summary>
    Public Class FileOpenFailedException
        Inherits ErrorLogException
        ''' <summary>
        ''' Initializes a new instance of the <see cref="FileOpenFailedException"/> class.
        ''' </summary>
        ''' <param name="message">The error message that explains the reason for the exception.</param>
        Public Sub New(ByVal message As String)
            ' The ErrorLogPath setter wraps any failure to create the directory or open the file
            ' into this type.
            MyBase.New(message)
        End Sub
    End Class
End Namespace
