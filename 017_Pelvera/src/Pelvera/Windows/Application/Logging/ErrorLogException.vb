Namespace Pelvera.Windows.Application.Logging
    ''' <summary>
    ''' Base class for all exceptions raised during ErorLog operation.
    ''' Indicates the errors raised during writing to log operation. 
    ''' The underlying <see cref="IErrorLogWriter"/> implementation
    ''' raise exceptions of this class or classes that inherits from
    ''' the ErrorLogException class.
    ''' </summary>    
    Public Class ErrorLogException
        Inherits ApplicationException

        ''' <summary>
        ''' Initializes a new instance of the <see cref="ErrorLogException"/> class.
        ''' </summary>
        ''' <param name="message">The error message that explains the reason for the exception.</param>        
        Public Sub New(ByVal message As String)
            ' Only the message is carried. Writers that wrap another exception pass just its
            ' Message, so the inner exception is not kept.
            MyBase.New(message)
        End Sub
    End Class
End Namespace
