' Declares a contract for recording error entries tagged with a module and function name, with a
' settable log path, product details, header lines and a signaling switch with a gateway signal
' name.
Namespace Pelvera.Office.Application.Logging
Public Interface IErrorLogWriter

    Property ErrorLogPath() As String
    ReadOnly Property ErrorLogFile() As String
    Property ProductName() As String
    Property ProductLongName() As String
    Property ProductVersion() As String
    Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal errorMessage As String) As Boolean
    Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ex As Exception) As Boolean
    ''' <summary>
    ''' Any number of message objects can be passed here; like the other two overloads, it returns a
    ''' Boolean result.
    ''' </summary>
    Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ParamArray errorMessages As Object()) As Boolean
    Property LogHeaders() As ArrayList
    Property EnableSignaling() As Boolean
    Property GatewaySignalName() As String

End Interface
End Namespace
