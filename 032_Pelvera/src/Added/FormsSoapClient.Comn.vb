' The constants of the Forms web service proxy (FormsSoapProxies.FormsSoapClient, the copy's Comn), which no file of the
' first commit declares: the forms-authentication header and its two values as this part's other proxies send them
' (VersionManagement/Versions.vb: "X-FORMS_BASED_AUTH_ACCEPTED", "t" when the header flag is set, else "f"), the host
' of a local web service, and the log entry's names (each its own name).
Friend NotInheritable Class Comn

    Private Sub New()
    End Sub

    Public Const SoapHeader As String = "X-FORMS_BASED_AUTH_ACCEPTED"
    Public Const XMLValue As String = "t"
    Public Const JSONValue As String = "f"
    Public Const LocalHost As String = "localhost"
    Public Const ExceptionLogMessageType As String = NameOf(ExceptionLogMessageType)
    Public Const ExceptionLogMessage As String = NameOf(ExceptionLogMessage)

    Public NotInheritable Class FormService_Forms_SoapOperationIdList
        Private Sub New()
        End Sub
        Public Const GetFormCollection As String = NameOf(GetFormCollection)
    End Class

End Class

' The completed-event delegates of the Forms proxy's two calls under the copy's names (FormsSoapClient's
' FormCollectionCompleted and FormCompleted), over the event args of FormsManagement/Reference.vb.
Public Delegate Sub CountResultEventHandler(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Remoting.FormsManagement.GetFormCollectionCompletedEventArgs)

Public Delegate Sub TotalResultEventHandler(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Remoting.FormsManagement.GetFormCompletedEventArgs)
