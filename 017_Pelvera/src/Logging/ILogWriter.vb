' Declares a logging contract keyed by module and function name, taking a message, an exception or
' any number of objects, and returning a Boolean.
Namespace Logging
Public Interface ILogWriter

#Region "Public Methods"


    Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal errorMessage As String) As Boolean
    Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ex As Exception) As Boolean
    Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ParamArray errorMessages() As Object) As Boolean

#End Region

End Interface

End Namespace
