' Defines an ApplicationException-based error for SharePoint failures, plus a subclass for request
' failures that takes only a message.
Namespace SiteManagement
Public Class SharePointException
    Inherits ApplicationException
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class
Public Class SharePointRequestException
    Inherits SharePointException
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
End Namespace
