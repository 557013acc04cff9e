Imports System.IO

''' <summary>
''' Log of the agent's actions (service started, stopped), kept beside the error log as XPlicaServerAgentActionLog.txt.
''' </summary>
Module ActionLogger

    Private ReadOnly writeLock As New Object

    Public Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal message As String) As Boolean
        Try
            SyncLock writeLock
                Dim logFile As String = Path.Combine(StartUp.errorLogWriter.ErrorLogPath, "XPlicaServerAgentActionLog.txt")
                File.AppendAllText(logFile, String.Format("{0:MM/dd/yyyy HH:mm:ss}{1}{2,-40}{1}{3,-40}{1}{4}{5}", DateTime.Now, vbTab, moduleName, functionName, message, Environment.NewLine))
            End SyncLock
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
