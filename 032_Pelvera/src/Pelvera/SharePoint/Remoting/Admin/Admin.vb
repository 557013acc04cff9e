' A SOAP client for a remote administration service that sends calls to create a site, delete a
' site, list languages and refresh a configuration cache. Each operation comes in four forms: a
' blocking call, a Begin/End pair, and an event-based Async overload whose completion handler
' raises a typed Completed event. Every request passes through the GetWebRequest override, which
' adds one header whose value depends on a flag the caller sets through a configuration interface.
' The Url and UseDefaultCredentials properties share a flag, so default credentials switched on
' automatically for a local endpoint are switched off again when the URL moves to a non-local one.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.Admin
    
    ''' <summary>
    ''' Gets serialization, Invoke/BeginInvoke/InvokeAsync and cancellation from
    ''' SoapHttpClientProtocol. The interface lets other code set the header flag without knowing
    ''' this concrete type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AdminSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class [Admin]
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements Global.Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration
        
        ''' <summary>
        ''' Defaults to False and is read only inside GetWebRequest, so a change takes effect on the
        ''' next request created rather than on one already in flight.
        ''' </summary>
        Dim _includeFormsAuthAcceptedHeader As Boolean
        
        '''<remarks/>
        Private CreateSiteOperationCompleted As System.Threading.SendOrPostCallback
        
        '''<remarks/>
        Private DeleteSiteOperationCompleted As System.Threading.SendOrPostCallback
        
        '''<remarks/>
        Private GetLanguagesOperationCompleted As System.Threading.SendOrPostCallback
        
        '''<remarks/>
        Private RefreshConfigCacheOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True when the caller chose the credential setting, or when the constructor's URL was not
        ''' local. While it is False, the Url setter may reset UseDefaultCredentials on its own.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Adds the header under the same name on both branches, so every request has it and only
        ''' the value changes. Errors are logged. If the base call throws, the exception is
        ''' rethrown. If only the header fails, the request is returned without it.
        ''' </summary>
        Protected Overloads Overrides Function [GetWebRequest](ByVal uri As Uri) As System.Net.WebRequest
            ' Starts as Nothing so the catch block can tell whether the base call failed or only
            ' the header step did.
            Dim w As System.Net.WebRequest = Nothing
            Try
                ' The base class builds the request from the current Url, credentials and timeout,
                ' so those must be set before any call is made.
                w = MyBase.GetWebRequest(uri)
                If _includeFormsAuthAcceptedHeader Then
                    w.Headers.Add(Global.SharePointDefinition.ResourceStrings.dyf(), Global.SharePointDefinition.ResourceStrings.dyg())
                Else
                    w.Headers.Add(Global.SharePointDefinition.ResourceStrings.dyf(), Global.SharePointDefinition.ResourceStrings.dyh())
                End If
            Catch ex As Exception
                ' The logged text is a fixed prefix with the exception message appended. The stack
                ' trace is not written.
                Global.Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Global.SharePointDefinition.ResourceStrings.ioq(), Global.SharePointDefinition.ResourceStrings.dyi(), Global.SharePointDefinition.ResourceStrings.dyj() & ex.Message)
                ' A bare Throw rethrows the original exception with its stack trace intact.
                If w Is Nothing Then Throw
            End Try
            Return w
        End Function


        ''' <summary>
        ''' Write-only because only GetWebRequest needs to read the value.
        ''' </summary>
        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean Implements Global.Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration.IncludeFormsAuthAcceptedHeader
            Set(ByVal value As Boolean)
                _includeFormsAuthAcceptedHeader = value
            End Set
        End Property

        ''' <summary>
        ''' Takes the endpoint from application settings. The local-endpoint check decides whether
        ''' default credentials are turned on for the caller.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = Global.My.MySettings.Default.Pelvera_SharePoint_Remoting_Admin_Admin
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This setter marks the choice as explicit, so the next line must run after it to
                ' mark the choice as automatic again. With the lines swapped, a later move to a
                ' remote URL would keep default credentials.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting URL counts as an explicit choice, so later URL changes
                ' never touch the credential setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so a URL change can undo credentials that were enabled only because
        ''' the old URL was local. Example: starting on a local host at port 8080 with the flag
        ''' False, then setting a URL on port 443 makes all three tests pass, and
        ''' UseDefaultCredentials becomes False before the new URL is stored.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' MyBase.Url still holds the old URL here, which is why this test comes before the
                ' assignment.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes through MyBase so the flag stays False. Going through the shadowing
                    ' property would mark the choice as explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment, even False or the current value, marks the setting as explicit and stops
        ''' the Url setter from changing it afterwards.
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
        Public Event CreateSiteCompleted As CreateSiteCompletedEventHandler
        
        '''<remarks/>
        Public Event DeleteSiteCompleted As DeleteSiteCompletedEventHandler
        
        '''<remarks/>
        Public Event GetLanguagesCompleted As GetLanguagesCompletedEventHandler
        
        '''<remarks/>
        Public Event RefreshConfigCacheCompleted As RefreshConfigCacheCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CreateSite",  RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/",  ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/",  Use:=System.Web.Services.Description.SoapBindingUse.Literal,  ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateSite(ByVal Url As String, ByVal Title As String, ByVal Description As String, ByVal Lcid As Integer, ByVal WebTemplate As String, ByVal OwnerLogin As String, ByVal OwnerName As String, ByVal OwnerEmail As String, ByVal PortalUrl As String, ByVal PortalName As String) As String
            ' The operation name comes from a resource string, and the array order must match the
            ' parameter order of the SOAP method. The single return value is element 0 of the
            ' results.
            Dim results() As Object = Me.Invoke(Global.SharePointDefinition.ResourceStrings.iop(), New Object() {Url, Title, Description, Lcid, WebTemplate, OwnerLogin, OwnerName, OwnerEmail, PortalUrl, PortalName})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginCreateSite(ByVal Url As String, ByVal Title As String, ByVal Description As String, ByVal Lcid As Integer, ByVal WebTemplate As String, ByVal OwnerLogin As String, ByVal OwnerName As String, ByVal OwnerEmail As String, ByVal PortalUrl As String, ByVal PortalName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the same call without blocking. The caller must pass the returned
            ' IAsyncResult to EndCreateSite to get the result or any exception.
            Return Me.BeginInvoke(Global.SharePointDefinition.ResourceStrings.iop(), New Object() {Url, Title, Description, Lcid, WebTemplate, OwnerLogin, OwnerName, OwnerEmail, PortalUrl, PortalName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndCreateSite(ByVal asyncResult As System.IAsyncResult) As String
            ' Blocks until the call finishes and rethrows any failure from the call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CreateSiteAsync(ByVal Url As String, ByVal Title As String, ByVal Description As String, ByVal Lcid As Integer, ByVal WebTemplate As String, ByVal OwnerLogin As String, ByVal OwnerName As String, ByVal OwnerEmail As String, ByVal PortalUrl As String, ByVal PortalName As String)
            ' Passes Nothing as userState, so the completed event cannot tell this call apart from
            ' other calls started the same way.
            Me.CreateSiteAsync(Url, Title, Description, Lcid, WebTemplate, OwnerLogin, OwnerName, OwnerEmail, PortalUrl, PortalName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreateSiteAsync(ByVal Url As String, ByVal Title As String, ByVal Description As String, ByVal Lcid As Integer, ByVal WebTemplate As String, ByVal OwnerLogin As String, ByVal OwnerName As String, ByVal OwnerEmail As String, ByVal PortalUrl As String, ByVal PortalName As String, ByVal userState As Object)
            ' The delegate is created on first use and kept in the field, so later calls reuse one
            ' instance.
            If (Me.CreateSiteOperationCompleted Is Nothing) Then
                Me.CreateSiteOperationCompleted = AddressOf Me.OnCreateSiteOperationCompleted
            End If
            ' When the call finishes, the base class posts to the stored callback, which turns the
            ' raw results into the typed event.
            Me.InvokeAsync(Global.SharePointDefinition.ResourceStrings.iop(), New Object() {Url, Title, Description, Lcid, WebTemplate, OwnerLogin, OwnerName, OwnerEmail, PortalUrl, PortalName}, Me.CreateSiteOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateSiteOperationCompleted(ByVal arg As Object)
            ' Checks the event's backing field. With no subscribers the result, including any
            ' error, is dropped.
            If (Not (Me.CreateSiteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The results array is passed as is. The event-args class reads the return value
                ' from it, and Error or Cancelled tell whether that value is usable.
                RaiseEvent CreateSiteCompleted(Me, New CreateSiteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteSite",  RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/",  ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/",  Use:=System.Web.Services.Description.SoapBindingUse.Literal,  ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteSite(ByVal Url As String)
            ' The operation returns nothing, so the results array is ignored. Failures still
            ' surface as exceptions.
            Me.Invoke(Global.SharePointDefinition.ResourceStrings.ioo(), New Object() {Url})
        End Sub
        
        '''<remarks/>
        Public Function BeginDeleteSite(ByVal Url As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke(Global.SharePointDefinition.ResourceStrings.ioo(), New Object() {Url}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndDeleteSite(ByVal asyncResult As System.IAsyncResult)
            ' Called only to complete the call and surface any exception, since there is no return
            ' value.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteSiteAsync(ByVal Url As String)
            ' Same pattern as CreateSiteAsync, with no userState.
            Me.DeleteSiteAsync(Url, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteSiteAsync(ByVal Url As String, ByVal userState As Object)
            If (Me.DeleteSiteOperationCompleted Is Nothing) Then
                Me.DeleteSiteOperationCompleted = AddressOf Me.OnDeleteSiteOperationCompleted
            End If
            ' Shares the stored callback with every pending delete started on this instance.
            Me.InvokeAsync(Global.SharePointDefinition.ResourceStrings.ioo(), New Object() {Url}, Me.DeleteSiteOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteSiteOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteSiteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Uses the plain AsyncCompletedEventArgs because there is no result to carry, only
                ' the error, cancellation and state.
                RaiseEvent DeleteSiteCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetLanguages",  RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/",  ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/",  Use:=System.Web.Services.Description.SoapBindingUse.Literal,  ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLanguages() As System.Xml.XmlNode
            ' New Object(-1) {} is an empty argument array, since the operation takes no
            ' parameters.
            Dim results() As Object = Me.Invoke(Global.SharePointDefinition.ResourceStrings.ion(), New Object(-1) {})
            ' The response is returned as a raw XmlNode, and the caller must read its structure.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetLanguages(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke(Global.SharePointDefinition.ResourceStrings.ion(), New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetLanguages(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Same cast as the blocking form, applied to the results of the finished asynchronous
            ' call.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetLanguagesAsync()
            ' Passes Nothing as userState.
            Me.GetLanguagesAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetLanguagesAsync(ByVal userState As Object)
            If (Me.GetLanguagesOperationCompleted Is Nothing) Then
                Me.GetLanguagesOperationCompleted = AddressOf Me.OnGetLanguagesOperationCompleted
            End If
            ' Sends the empty argument array, as the blocking form does.
            Me.InvokeAsync(Global.SharePointDefinition.ResourceStrings.ion(), New Object(-1) {}, Me.GetLanguagesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLanguagesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLanguagesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' GetLanguagesCompletedEventArgs takes the results array so the handler can reach
                ' the XmlNode.
                RaiseEvent GetLanguagesCompleted(Me, New GetLanguagesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/RefreshConfigCache",  RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/",  ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/",  Use:=System.Web.Services.Description.SoapBindingUse.Literal,  ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub RefreshConfigCache(ByVal VirtualServerId As System.Guid, ByVal AdminGroupChanged As Boolean)
            ' The Guid and the Boolean are sent in this order, matching the SOAP parameters.
            Me.Invoke(Global.SharePointDefinition.ResourceStrings.iom(), New Object() {VirtualServerId, AdminGroupChanged})
        End Sub
        
        '''<remarks/>
        Public Function BeginRefreshConfigCache(ByVal VirtualServerId As System.Guid, ByVal AdminGroupChanged As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke(Global.SharePointDefinition.ResourceStrings.iom(), New Object() {VirtualServerId, AdminGroupChanged}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndRefreshConfigCache(ByVal asyncResult As System.IAsyncResult)
            ' Completes the call and rethrows any failure.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RefreshConfigCacheAsync(ByVal VirtualServerId As System.Guid, ByVal AdminGroupChanged As Boolean)
            ' Passes Nothing as userState.
            Me.RefreshConfigCacheAsync(VirtualServerId, AdminGroupChanged, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RefreshConfigCacheAsync(ByVal VirtualServerId As System.Guid, ByVal AdminGroupChanged As Boolean, ByVal userState As Object)
            If (Me.RefreshConfigCacheOperationCompleted Is Nothing) Then
                Me.RefreshConfigCacheOperationCompleted = AddressOf Me.OnRefreshConfigCacheOperationCompleted
            End If
            ' Reuses the lazily created callback, as the other Async methods do.
            Me.InvokeAsync(Global.SharePointDefinition.ResourceStrings.iom(), New Object() {VirtualServerId, AdminGroupChanged}, Me.RefreshConfigCacheOperationCompleted, userState)
        End Sub
        
        Private Sub OnRefreshConfigCacheOperationCompleted(ByVal arg As Object)
            If (Not (Me.RefreshConfigCacheCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' No result is returned, so only the error, cancellation and user state reach the
                ' handler.
                RaiseEvent RefreshConfigCacheCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending Async call started with the same userState object. Calls started
            ' with Nothing as their state are matched by Nothing.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only when the port is 1024 or higher and the host equals a fixed resource
        ''' string, ignoring case. Example: the expected host on port 80 gives False, and any other
        ''' host on port 8080 also gives False.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Needs an absolute URL in order to read the port and host.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, Global.SharePointDefinition.ResourceStrings.dzr(), System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
