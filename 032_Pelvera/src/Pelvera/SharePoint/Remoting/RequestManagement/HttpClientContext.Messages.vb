' Missing from the first commit: the message constants and the log helper that HttpClientContext
' (Microsoft.SharePoint.Client.Core.vb) calls, written from those calls. The constants hold their
' own names as placeholders; Logger hands the message on to the program's error log.
Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Friend Module HttpClientContextMessages
        Friend Const MESSAGE_ARGUMENT_VALUE_MISSING As String = "MESSAGE_ARGUMENT_VALUE_MISSING"
        Friend Const MESSAGE_FBA_CREDENTIALS_NULL As String = "MESSAGE_FBA_CREDENTIALS_NULL"
        Friend Const PORTAL_TITLE As String = "PORTAL_TITLE"
    End Module

    Friend Enum MessageType
        ERROR_MESSAGES
    End Enum

    Friend NotInheritable Class Logger
        Friend Shared Sub WriteToLog(ByVal message As String, ByVal kind As MessageType, ByVal title As String)
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(title, kind.ToString(), message)
        End Sub
    End Class

End Namespace
