' Declares what an error log writer exposes: log location, product details, header lines, optional
' signaling under a gateway name, and the calls that write entries.
Namespace Pelvera.Windows.Application.Logging
    ''' <summary>
    ''' 	Used by ErrorLogWriter and ErrorLayer to manage settings
    ''' </summary>
    Public Interface IErrorLogWriter
        Property ErrorLogPath() As String
        ''' <summary>
        ''' ErrorLogFile is read-only; only ErrorLogPath can be set.
        ''' </summary>
        ReadOnly Property ErrorLogFile() As String
        Property ProductName() As String
        Property ProductLongName() As String
        Property ProductVersion() As String
        Property LogHeaders() As ArrayList
        Property EnableSignaling() As Boolean
        Property GatewaySignalName() As String
        Property ProductLanguageCode() As Integer
        Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal errorMessage As String) As Boolean
        Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ex As System.Exception) As Boolean
        ''' <summary>
        ''' A lone String or Exception argument binds to its own overload rather than this
        ''' ParamArray one, since Visual Basic prefers the unexpanded form.
        ''' </summary>
        Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ParamArray errorMessages As Object()) As Boolean
    End Interface
End Namespace
