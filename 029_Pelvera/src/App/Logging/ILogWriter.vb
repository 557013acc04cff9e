Namespace App.Logging

    ''' <summary>
    ''' Represents the top level component, that is used to write a Log information. This information can be written in Text format.
    ''' </summary>
    Public Interface ILogWriter

        ''' <summary>
        ''' Writes a message to the log.
        ''' </summary>
        ''' <param name="moduleName">Name of the module.</param>
        ''' <param name="functionName">Name of the function.</param>
        ''' <param name="errorMessage">Message to be written.</param>
        ''' <returns>
        ''' 	<c>true</c> if the message was successfully written, otherwise <c>false</c>.
        ''' </returns>
        Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal errorMessage As String) As Boolean

        ''' <summary>
        ''' Writes a message to the log.
        ''' </summary>
        ''' <param name="moduleName">Name of the module.</param>
        ''' <param name="functionName">Name of the function.</param>
        ''' <param name="ex">Exception to be written.</param>
        ''' <returns>
        ''' <c>true</c> if the message was successfully written, otherwise <c>false</c>.
        ''' </returns>
        Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ex As Exception) As Boolean

        ''' <summary>
        ''' Writes a message to the log.
        ''' </summary>
        ''' <param name="moduleName">Name of the module.</param>
        ''' <param name="functionName">Name of the function.</param>
        ''' <param name="errorMessages">Array of objects to be written.</param>
        ''' <returns>
        ''' 	<c>true</c> if the messages was successfully written, otherwise <c>false</c>.
        ''' </returns>
        Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ParamArray errorMessages() As Object) As Boolean

        ReadOnly Property ProductName() As String


    End Interface

End Namespace
