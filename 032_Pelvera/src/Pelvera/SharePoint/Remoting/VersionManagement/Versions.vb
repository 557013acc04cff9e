' Acts as a SOAP client for the SharePoint Versions service, which can list a file's versions,
' restore one, delete one or delete all of them. Each operation is offered three ways: a blocking
' call through Invoke, a Begin/End pair over BeginInvoke/EndInvoke, and Async overloads. The Async
' overloads create a completion callback on first use; it wraps the InvokeCompletedEventArgs in
' the operation's own event args and raises that operation's event. Every request passes through
' GetWebRequest, which adds a forms-auth header whose value is set through
' IHttpWebRequestConfiguration. The shadowed Url and UseDefaultCredentials properties track
' whether credentials were chosen by the caller, so a localhost URL on a port of 1024 or above
' gets default credentials only until the URL moves elsewhere.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.VersionManagement
    
    ''' <summary>
    ''' The binding attribute ties the class to the VersionsSoap binding in the SharePoint SOAP
    ''' namespace. The inherited SoapHttpClientProtocol does all serialization and transport, and
    ''' each method below supplies only an operation name and its arguments.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="VersionsSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class Versions
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration
        
        ''' <summary>
        ''' Defaults to False, so every request sends the header value "f" until the interface
        ''' property is set to True.
        ''' </summary>
        Private includeFormsAuthAcceptedHeaderField As Boolean
        
        ''' <summary>
        ''' This and the three callback fields below start as Nothing. Each is filled by its Async
        ''' overload on first use and then reused for every later call of that operation.
        ''' </summary>
        Private GetVersionsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RestoreVersionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteVersionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteAllVersionsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This flag is False only when the constructor itself switched on default credentials for
        ''' a local URL. The Url setter reads it to decide whether it may undo that choice.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Event GetVersionsCompleted As GetVersionsCompletedEventHandler
        
        '''<remarks/>
        Public Event RestoreVersionCompleted As RestoreVersionCompletedEventHandler
        
        '''<remarks/>
        Public Event DeleteVersionCompleted As DeleteVersionCompletedEventHandler
        
        '''<remarks/>
        Public Event DeleteAllVersionsCompleted As DeleteAllVersionsCompletedEventHandler
        
        ''' <summary>
        ''' The base class calls this for every outgoing request, whether blocking, Begin/End or
        ''' Async. The header is therefore present on all operations without each method adding it.
        ''' </summary>
        Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            Dim request As System.Net.WebRequest = Nothing
            Try
                request = MyBase.GetWebRequest(uri)
                
                If Me.includeFormsAuthAcceptedHeaderField Then
                    request.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "t")
                Else
                    request.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f")
                End If
                
            Catch e As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("VersionsRequest.SoapExtension", "GetWebRequest", ("Failed to add header:" + e.Message))
                ' If the base call failed there is no request to return, so the exception is
                ' rethrown. If only adding the header failed, the error is logged and the request
                ' is sent without the header.
                If request Is Nothing Then Throw
            End Try
            Return request
        End Function
        
        ''' <summary>
        ''' There is no getter. The value is read each time GetWebRequest runs, so a change affects
        ''' the next request sent, including one for an Async call already queued but not yet
        ''' started.
        ''' </summary>
        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration.IncludeFormsAuthAcceptedHeader
            Set
                Me.includeFormsAuthAcceptedHeaderField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' This assignment goes through the shadowed Url setter. Its local-to-remote check sees
            ' the base URL before any URL has been assigned, so it does not fire here.
            Me.Url = My.MySettings.Default.Pelvera_Office_SharePoint_Remoting_VersionManagement_Versions
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are switched off only when all three conditions hold: the
                ' old URL is local, the constructor rather than the caller chose the credentials,
                ' and the new URL is not local. The base property is set directly, so the explicit
                ' flag stays False and a later move back to a local URL does not turn default
                ' credentials on again.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows is not an override. An assignment made through a reference typed as the base
        ''' class reaches MyBase.UseDefaultCredentials directly and does not set the explicit flag.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' After any assignment here, even of the same value, the Url setter never changes
                ' credentials again.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetVersions", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVersions(ByVal fileName As String) As System.Xml.XmlNode
            ' The call is wrapped and literal, so the SOAP response holds a single result element.
            ' That element arrives as element 0 and is cast to an XmlNode; any other out values
            ' would follow it in the array.
            Dim results() As Object = Me.Invoke("GetVersions", New Object() {fileName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetVersions(ByVal fileName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The returned IAsyncResult must be passed to EndGetVersions. That is where the reply
            ' is unpacked and where any SOAP or transport error surfaces as an exception.
            Return Me.BeginInvoke("GetVersions", New Object() {fileName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetVersions(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetVersionsAsync(ByVal fileName As String)
            Me.GetVersionsAsync(fileName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetVersionsAsync(ByVal fileName As String, ByVal userState As Object)
            ' The callback is created only once and reused afterwards, so repeated Async calls
            ' share one delegate instance.
            If (Me.GetVersionsOperationCompleted Is Nothing) Then
                Me.GetVersionsOperationCompleted = AddressOf Me.OnGetVersionsOperationCompleted
            End If
            Me.InvokeAsync("GetVersions", New Object() {fileName}, Me.GetVersionsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVersionsOperationCompleted(ByVal arg As Object)
            ' GetVersionsCompletedEvent is the hidden field behind the event. With no subscriber
            ' attached, the result, including any error, is dropped without notice.
            If (Not (Me.GetVersionsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVersionsCompleted(Me, New GetVersionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/RestoreVersion", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RestoreVersion(ByVal fileName As String, ByVal fileVersion As String) As System.Xml.XmlNode
            ' The argument array must list fileName and then fileVersion, matching the method's
            ' parameter order. The serializer maps array positions to the declared parameters.
            Dim results() As Object = Me.Invoke("RestoreVersion", New Object() {fileName, fileVersion})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginRestoreVersion(ByVal fileName As String, ByVal fileVersion As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("RestoreVersion", New Object() {fileName, fileVersion}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndRestoreVersion(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RestoreVersionAsync(ByVal fileName As String, ByVal fileVersion As String)
            Me.RestoreVersionAsync(fileName, fileVersion, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RestoreVersionAsync(ByVal fileName As String, ByVal fileVersion As String, ByVal userState As Object)
            If (Me.RestoreVersionOperationCompleted Is Nothing) Then
                Me.RestoreVersionOperationCompleted = AddressOf Me.OnRestoreVersionOperationCompleted
            End If
            ' The userState passed here comes back in the completion event args and is the key
            ' CancelAsync uses to find this call.
            Me.InvokeAsync("RestoreVersion", New Object() {fileName, fileVersion}, Me.RestoreVersionOperationCompleted, userState)
        End Sub
        
        Private Sub OnRestoreVersionOperationCompleted(ByVal arg As Object)
            If (Not (Me.RestoreVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RestoreVersionCompleted(Me, New RestoreVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteVersion", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteVersion(ByVal fileName As String, ByVal fileVersion As String) As System.Xml.XmlNode
            ' This follows the same pattern as RestoreVersion: the two strings go positionally and
            ' element 0 of the reply is returned as an XmlNode.
            Dim results() As Object = Me.Invoke("DeleteVersion", New Object() {fileName, fileVersion})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginDeleteVersion(ByVal fileName As String, ByVal fileVersion As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteVersion", New Object() {fileName, fileVersion}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndDeleteVersion(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DeleteVersionAsync(ByVal fileName As String, ByVal fileVersion As String)
            Me.DeleteVersionAsync(fileName, fileVersion, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteVersionAsync(ByVal fileName As String, ByVal fileVersion As String, ByVal userState As Object)
            If (Me.DeleteVersionOperationCompleted Is Nothing) Then
                Me.DeleteVersionOperationCompleted = AddressOf Me.OnDeleteVersionOperationCompleted
            End If
            Me.InvokeAsync("DeleteVersion", New Object() {fileName, fileVersion}, Me.DeleteVersionOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteVersionOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteVersionCompleted(Me, New DeleteVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteAllVersions", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteAllVersions(ByVal fileName As String) As System.Xml.XmlNode
            ' This takes only a file name. The reply's element 0 is returned the same way as for
            ' the other operations.
            Dim results() As Object = Me.Invoke("DeleteAllVersions", New Object() {fileName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginDeleteAllVersions(ByVal fileName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteAllVersions", New Object() {fileName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndDeleteAllVersions(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DeleteAllVersionsAsync(ByVal fileName As String)
            Me.DeleteAllVersionsAsync(fileName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteAllVersionsAsync(ByVal fileName As String, ByVal userState As Object)
            If (Me.DeleteAllVersionsOperationCompleted Is Nothing) Then
                Me.DeleteAllVersionsOperationCompleted = AddressOf Me.OnDeleteAllVersionsOperationCompleted
            End If
            Me.InvokeAsync("DeleteAllVersions", New Object() {fileName}, Me.DeleteAllVersionsOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteAllVersionsOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteAllVersionsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancellation and errors are not raised as exceptions here. They travel in the
                ' Cancelled and Error values of the event args.
                RaiseEvent DeleteAllVersionsCompleted(Me, New DeleteAllVersionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' This cancels the pending Async call whose userState matches. That call's completion
            ' event then reports Cancelled instead of a result.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Nothing returns False before any parsing. Any other string is parsed as an absolute URI,
        ''' and a malformed or relative string makes the Uri constructor throw.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
