Namespace Pelvera.SharePoint.Remoting
''' <summary>
''' Represents an error returned by a batch operation
''' </summary>
Public Structure BatchError
    Public ErrorCode As String
    Public ErrorDescription As String

    ''' <summary>
    ''' Stores the server's error code and description exactly as given, with no checks.
    ''' </summary>
    Public Sub New(ByVal code As String, ByVal description As String)
        ErrorCode = code
        ErrorDescription = description
    End Sub
End Structure

End Namespace
