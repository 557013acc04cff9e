' Defines a small exception hierarchy for logging failures. ErrorLogException derives from
' ApplicationException, and its three subclasses cover file-open, entry-writing and
' header-checking failures, so catching ErrorLogException handles all of them.
Namespace Pelvera.Office.Application.Logging
    Public Class ErrorLogException
        Inherits ApplicationException
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class FileOpenFailedException
        Inherits ErrorLogException
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class LogEntryWritingFailedException
        Inherits ErrorLogException
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class HeaderCheckingFailedException
        Inherits ErrorLogException
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
