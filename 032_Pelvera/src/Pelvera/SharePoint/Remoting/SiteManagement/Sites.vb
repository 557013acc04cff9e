' A SOAP client proxy for a remote site-management web service with four operations: listing site
' templates, fetching an updated form digest, exporting a web and importing a web. Each operation
' can be called three ways: as a blocking call through Invoke, as a Begin/End pair over
' BeginInvoke/EndInvoke, or through event-based Async overloads that report back through a
' SendOrPostCallback to a matching Completed event. Every outgoing request passes through
' GetWebRequest, which adds an X-FORMS_BASED_AUTH_ACCEPTED header whose value comes from a flag
' set through IHttpWebRequestConfiguration. The constructor, Url and UseDefaultCredentials share
' one flag. It records whether default credentials were switched on automatically for a localhost
' endpoint, so that moving Url away from localhost switches them off again unless the caller chose
' them.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.SiteManagement
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SitesSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class Sites
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration
        
        ''' <summary>
        ''' Backing store for the write-only IncludeFormsAuthAcceptedHeader property. It defaults to
        ''' False, so until a caller sets it every request carries the value "f".
        ''' </summary>
        Private includeFormsAuthAcceptedHeaderValue As Boolean
        
        'This is our ovveride method to access the methods of SoapHttpClientProtocol class
        Protected Overrides Function GetWebRequest(ByVal uri As  _
            System.Uri) As System.Net.WebRequest
            ' Declared outside the Try so the Catch can tell whether the base call produced a
            ' request before the failure.
            Dim webRequest As System.Net.WebRequest = Nothing
            Try
                'Call the GetWebRequest method of SoapHttpClientProtocol
                webRequest = MyBase.GetWebRequest(uri)
                ' Runs for every request this proxy builds, including the Begin/End and Async
                ' forms, so the header value always reflects the flag at the moment the request is
                ' created.
                If includeFormsAuthAcceptedHeaderValue Then
                    webRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "t")
                Else
                    webRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f")
                End If
            Catch exp As Exception
                ' The failure is only logged here. If the request object already exists, it is
                ' returned without the header and the SOAP call goes ahead.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SitesRequest.SoapExtension", "GetWebRequest", "Failed to add header:" & exp.Message)
                ' A failure inside MyBase.GetWebRequest leaves nothing to return, so the original
                ' exception is rethrown with its stack intact.
                If webRequest Is Nothing Then Throw
            End Try
            Return webRequest
        End Function
        
        ''' <summary>
        ''' Write-only, so callers cannot read the current setting back. A new value takes effect on
        ''' the next request, because GetWebRequest reads the field each time.
        ''' </summary>
        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration.IncludeFormsAuthAcceptedHeader
            Set
                includeFormsAuthAcceptedHeaderValue = value
            End Set
        End Property
        
        ''' <summary>
        ''' False only after the constructor has turned default credentials on automatically for a
        ''' localhost Url. It becomes True when the first Url is not local or when a caller assigns
        ''' UseDefaultCredentials through this class.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' The assignment runs through the shadowed Url setter below. At this point
            ' useDefaultCredentialsSetExplicitly still holds its default of False.
            Me.Url = My.MySettings.Default.Pelvera_Office_SharePoint_Remoting_SiteManagement_Sites
            ' Example: a settings Url with host localhost and port 8080 counts as local, so
            ' default credentials are enabled. The same host on port 80 does not count as local.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed UseDefaultCredentials setter, which marks the
                ' choice as explicit. The next line must come after it to reset the flag to False,
                ' or a later Url change would never turn the credentials off.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the credential setting is left as the base class has it
                ' and treated as a deliberate choice, so later Url changes never touch it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Because this property is Shadows, only code that holds the object as Sites reaches this
        ''' setter. Assigning Url through a SoapHttpClientProtocol reference bypasses the credential
        ''' check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold. The old Url is local, credentials were enabled
                ' automatically, and the new Url is not local. Example: the constructor enabled
                ' credentials for localhost:8080 and Url is then set to a remote host, so
                ' UseDefaultCredentials becomes False. Writing MyBase directly leaves the explicit
                ' flag at False.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' Assigned only after the check, because the check needs the old Url still in
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Assigning through this property marks the choice as explicit, so the Url setter will no
        ''' longer reset it. Assigning through a base-class reference skips that marking.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event GetSiteTemplatesCompleted As GetSiteTemplatesCompletedEventHandler
        
        '''<remarks/>
        Public Event GetUpdatedFormDigestCompleted As GetUpdatedFormDigestCompletedEventHandler
        
        '''<remarks/>
        Public Event ExportWebCompleted As ExportWebCompletedEventHandler
        
        '''<remarks/>
        Public Event ImportWebCompleted As ImportWebCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetSiteTemplates", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSiteTemplates(ByVal LCID As UInteger, ByRef TemplateList As Template()) As UInteger
            ' With wrapped literal SOAP, results(0) holds the return value and results(1) holds
            ' the ByRef TemplateList, in the order they appear in the response.
            Dim results As Object() = Me.Invoke("GetSiteTemplates", New Object() {LCID})
            ' TemplateList is filled from the response. Any value the caller passed in is not sent
            ' and is overwritten.
            TemplateList = CType(results(1),Template())
            Return CType(results(0),UInteger)
        End Function
        
        '''<remarks/>
        Public Function BeginGetSiteTemplates(ByVal LCID As UInteger, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Sends the same single-argument array as the blocking call. The result and
            ' TemplateList are only available by passing the returned IAsyncResult to
            ' EndGetSiteTemplates.
            Return Me.BeginInvoke("GetSiteTemplates", New Object() {LCID}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetSiteTemplates(ByVal asyncResult As System.IAsyncResult, ByRef TemplateList As Template()) As UInteger
            ' EndInvoke yields the same array layout as Invoke, so the indexes match
            ' GetSiteTemplates.
            Dim results As Object() = Me.EndInvoke(asyncResult)
            TemplateList = CType(results(1),Template())
            Return CType(results(0),UInteger)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSiteTemplatesAsync(ByVal LCID As UInteger)
            ' Starts the call with a Nothing userState, so the completion event cannot be told
            ' apart from other calls started the same way.
            Me.GetSiteTemplatesAsync(LCID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Created on the first GetSiteTemplatesAsync call and reused for every later one.
        ''' </summary>
        Private GetSiteTemplatesOperationCompleted As System.Threading.SendOrPostCallback
        
        '''<remarks/>
        Public Overloads Sub GetSiteTemplatesAsync(ByVal LCID As UInteger, ByVal userState As Object)
            ' Lazy creation means a client that never uses the event-based form never builds the
            ' delegate.
            If (Me.GetSiteTemplatesOperationCompleted Is Nothing) Then
                Me.GetSiteTemplatesOperationCompleted = AddressOf Me.OnGetSiteTemplatesOperationCompleted
            End If
            ' The base class runs the callback with an InvokeCompletedEventArgs once the call
            ' finishes, whether it succeeded, failed or was cancelled.
            Me.InvokeAsync("GetSiteTemplates", New Object() {LCID}, Me.GetSiteTemplatesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSiteTemplatesOperationCompleted(ByVal arg As Object)
            ' GetSiteTemplatesCompletedEvent is the event's backing delegate. It is Nothing while
            ' no handler is attached, and the completion is then dropped without building event
            ' args.
            If (Not (Me.GetSiteTemplatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed through unchanged, so a
                ' handler must check Error and Cancelled itself.
                RaiseEvent GetSiteTemplatesCompleted(Me, New GetSiteTemplatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Private GetUpdatedFormDigestOperationCompleted As System.Threading.SendOrPostCallback
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetUpdatedFormDigest", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUpdatedFormDigest() As String
            ' New Object(-1) {} is an empty argument array, because the operation takes no
            ' parameters.
            Dim results As Object() = Me.Invoke("GetUpdatedFormDigest", New Object(-1) {})
            ' The single response value is the digest string in results(0).
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetUpdatedFormDigest(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Uses the same empty argument array as the blocking form. The string is collected
            ' through EndGetUpdatedFormDigest.
            Return Me.BeginInvoke("GetUpdatedFormDigest", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetUpdatedFormDigest(ByVal asyncResult As System.IAsyncResult) As String
            Dim results As Object() = Me.EndInvoke(asyncResult)
            ' Same layout as the blocking call, so the digest is at index 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetUpdatedFormDigestAsync()
            ' Delegates with a Nothing userState.
            Me.GetUpdatedFormDigestAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetUpdatedFormDigestAsync(ByVal userState As Object)
            ' The delegate is created once and shared by all later GetUpdatedFormDigestAsync
            ' calls.
            If (Me.GetUpdatedFormDigestOperationCompleted Is Nothing) Then
                Me.GetUpdatedFormDigestOperationCompleted = AddressOf Me.OnGetUpdatedFormDigestOperationCompleted
            End If
            ' Completion arrives in OnGetUpdatedFormDigestOperationCompleted with an
            ' InvokeCompletedEventArgs.
            Me.InvokeAsync("GetUpdatedFormDigest", New Object(-1) {}, Me.GetUpdatedFormDigestOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUpdatedFormDigestOperationCompleted(ByVal arg As Object)
            ' Skips raising the event when no handler is attached.
            If (Not (Me.GetUpdatedFormDigestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUpdatedFormDigestCompleted(Me, New GetUpdatedFormDigestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Created lazily by ExportWebAsync and reused afterwards.
        ''' </summary>
        Private ExportWebOperationCompleted As System.Threading.SendOrPostCallback
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/ExportWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExportWeb( _
                    ByVal jobName As String,  _
                    ByVal webUrl As String,  _
                    ByVal dataPath As String,  _
                    ByVal includeSubwebs As Boolean,  _
                    ByVal includeUserSecurity As Boolean,  _
                    ByVal overWrite As Boolean,  _
                    ByVal cabSize As Integer) As Integer
            ' Invoke matches this array to the method's parameter list by position, so the seven
            ' values must keep this order: jobName through cabSize.
            Dim results As Object() = Me.Invoke("ExportWeb", New Object() {jobName, webUrl, dataPath, includeSubwebs, includeUserSecurity, overWrite, cabSize})
            ' The response carries only an Integer in results(0). No ByRef values come back.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginExportWeb( _
                    ByVal jobName As String,  _
                    ByVal webUrl As String,  _
                    ByVal dataPath As String,  _
                    ByVal includeSubwebs As Boolean,  _
                    ByVal includeUserSecurity As Boolean,  _
                    ByVal overWrite As Boolean,  _
                    ByVal cabSize As Integer,  _
                    ByVal callback As System.AsyncCallback,  _
                    ByVal asyncState As Object) As System.IAsyncResult
            ' Same seven-value array in the same order as the blocking call. The Integer result
            ' comes from EndExportWeb.
            Return Me.BeginInvoke("ExportWeb", New Object() {jobName, webUrl, dataPath, includeSubwebs, includeUserSecurity, overWrite, cabSize}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndExportWeb(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results As Object() = Me.EndInvoke(asyncResult)
            ' Index 0 holds the Integer result, as in ExportWeb.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ExportWebAsync( _
                    ByVal jobName As String,  _
                    ByVal webUrl As String,  _
                    ByVal dataPath As String,  _
                    ByVal includeSubwebs As Boolean,  _
                    ByVal includeUserSecurity As Boolean,  _
                    ByVal overWrite As Boolean,  _
                    ByVal cabSize As Integer)
            ' Forwards all seven arguments with a Nothing userState.
            Me.ExportWebAsync(jobName, webUrl, dataPath, includeSubwebs, includeUserSecurity, overWrite, cabSize, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ExportWebAsync( _
                    ByVal jobName As String,  _
                    ByVal webUrl As String,  _
                    ByVal dataPath As String,  _
                    ByVal includeSubwebs As Boolean,  _
                    ByVal includeUserSecurity As Boolean,  _
                    ByVal overWrite As Boolean,  _
                    ByVal cabSize As Integer,  _
                    ByVal userState As Object)
            ' The delegate is built once per proxy instance.
            If (Me.ExportWebOperationCompleted Is Nothing) Then
                Me.ExportWebOperationCompleted = AddressOf Me.OnExportWebOperationCompleted
            End If
            ' Argument order must match ExportWeb's parameter list, just as in the blocking form.
            Me.InvokeAsync("ExportWeb", New Object() {jobName, webUrl, dataPath, includeSubwebs, includeUserSecurity, overWrite, cabSize}, Me.ExportWebOperationCompleted, userState)
        End Sub
        
        Private Sub OnExportWebOperationCompleted(ByVal arg As Object)
            ' ExportWebCompletedEvent is Nothing when no handler is attached, and the completion
            ' is then ignored.
            If (Not (Me.ExportWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is handed to ExportWebCompletedEventArgs together with the
                ' error and cancellation state.
                RaiseEvent ExportWebCompleted(Me, New ExportWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Created lazily by ImportWebAsync and reused afterwards.
        ''' </summary>
        Private ImportWebOperationCompleted As System.Threading.SendOrPostCallback
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/ImportWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ImportWeb( _
                    ByVal jobName As String,  _
                    ByVal webUrl As String,  _
                    ByVal dataFiles() As String,  _
                    ByVal logPath As String,  _
                    ByVal includeUserSecurity As Boolean,  _
                    ByVal overWrite As Boolean) As Integer
            ' dataFiles is passed as one array element. The six values follow the parameter order
            ' jobName, webUrl, dataFiles, logPath, includeUserSecurity, overWrite.
            Dim results As Object() = Me.Invoke("ImportWeb", New Object() {jobName, webUrl, dataFiles, logPath, includeUserSecurity, overWrite})
            ' The Integer result is read from results(0).
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginImportWeb( _
                    ByVal jobName As String,  _
                    ByVal webUrl As String,  _
                    ByVal dataFiles() As String,  _
                    ByVal logPath As String,  _
                    ByVal includeUserSecurity As Boolean,  _
                    ByVal overWrite As Boolean,  _
                    ByVal callback As System.AsyncCallback,  _
                    ByVal asyncState As Object) As System.IAsyncResult
            ' Same six-value array as ImportWeb. The result comes from EndImportWeb.
            Return Me.BeginInvoke("ImportWeb", New Object() {jobName, webUrl, dataFiles, logPath, includeUserSecurity, overWrite}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndImportWeb(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results As Object() = Me.EndInvoke(asyncResult)
            ' Index 0 holds the Integer result, as in the blocking form.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ImportWebAsync( _
                    ByVal jobName As String,  _
                    ByVal webUrl As String,  _
                    ByVal dataFiles() As String,  _
                    ByVal logPath As String,  _
                    ByVal includeUserSecurity As Boolean,  _
                    ByVal overWrite As Boolean)
            ' Forwards the six arguments with a Nothing userState.
            Me.ImportWebAsync(jobName, webUrl, dataFiles, logPath, includeUserSecurity, overWrite, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ImportWebAsync( _
                    ByVal jobName As String,  _
                    ByVal webUrl As String,  _
                    ByVal dataFiles() As String,  _
                    ByVal logPath As String,  _
                    ByVal includeUserSecurity As Boolean,  _
                    ByVal overWrite As Boolean,  _
                    ByVal userState As Object)
            ' One delegate per proxy instance, created on the first use.
            If (Me.ImportWebOperationCompleted Is Nothing) Then
                Me.ImportWebOperationCompleted = AddressOf Me.OnImportWebOperationCompleted
            End If
            ' Completion is routed to OnImportWebOperationCompleted, which raises
            ' ImportWebCompleted.
            Me.InvokeAsync("ImportWeb", New Object() {jobName, webUrl, dataFiles, logPath, includeUserSecurity, overWrite}, Me.ImportWebOperationCompleted, userState)
        End Sub
        
        Private Sub OnImportWebOperationCompleted(ByVal arg As Object)
            ' Raises nothing when no handler is attached.
            If (Not (Me.ImportWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the raw results, the error, the cancellation state and the userState for
                ' the handler.
                RaiseEvent ImportWebCompleted(Me, New ImportWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Passes the userState to the base class, which cancels the pending Async call started
            ' with that same userState.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or an empty reference means no endpoint, so it counts as not local and never
            ' reaches the Uri constructor.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A string that is not an absolute URI makes the Uri constructor throw
            ' UriFormatException, and the exception propagates to the constructor or Url setter
            ' that made the call.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
        
    End Class
    
End Namespace
