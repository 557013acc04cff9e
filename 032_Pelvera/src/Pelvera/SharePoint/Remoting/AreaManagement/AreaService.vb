' Client proxy for a remote SOAP area service. It offers every remote operation in three calling
' styles on top of SoapHttpClientProtocol. The blocking form calls Invoke and unpacks the first
' result slot. The Begin/End pair wraps BeginInvoke and EndInvoke for callback-style use. The
' ...Async overloads call InvokeAsync with a per-operation SendOrPostCallback field, which is
' created on first use and routes completion to a private handler that raises the matching public
' ...Completed event. The endpoint comes from application settings at construction, and a flag
' shared by the constructor, Url and UseDefaultCredentials decides whether default credentials,
' switched on for a localhost endpoint on a high port, are switched off again when the URL moves
' elsewhere.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.AreaManagement
    
    ''' <summary>
    ''' The binding attribute ties every SOAP method below to the binding named AreaServiceSoap in
    ''' the service namespace. DebuggerStepThrough makes the debugger step over these members
    ''' instead of into them, and DesignerCategory("code") keeps design tools from opening the class
    ''' in a visual designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AreaServiceSoap", [Namespace]:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/")>  _
    Public Class AreaService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callbacks, one per operation, stay Nothing until the first ...Async call for
        ''' that operation assigns them. The same delegate is then reused by every later call on
        ''' this instance, so repeated calls don't allocate a new delegate each time.
        ''' </summary>
        Private GetHomeAreaIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetNewsAreaIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTopicsAreaIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDocumentsAreaIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSearchAreaIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetMySiteAreaIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetKeywordsAreaIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSitesDirectoryAreaIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSubAreasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAreaListingsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAreaDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAreaListingDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateAreaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateAreaListingOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetAreaDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetAreaListingDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteAreaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteAreaListingOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the credential setting counts as decided, either by the caller through
        ''' UseDefaultCredentials or by the constructor for a non-local endpoint. While it is False,
        ''' the Url setter may turn default credentials off when the endpoint leaves localhost.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Reads the endpoint from application settings and picks the initial credential mode.
        ''' Example: a setting pointing at localhost on port 8080 passes
        ''' IsLocalFileSystemWebService, so default credentials go on and the flag ends False. A
        ''' remote host leaves the base credential default untouched and sets the flag to True.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Assigns through the shadowed Url setter, so its credential rule also runs for the
            ' initial endpoint.
            Me.Url = My.MySettings.Default.Pelvera_Office_SharePoint_Remoting_AreaManagement_AreaService
            ' A setting that isn't an absolute URI makes the System.Uri constructor inside this
            ' check throw, so construction fails instead of falling back to some default.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed UseDefaultCredentials setter, which also sets the
                ' explicit flag to True. The next line has to come after it to put the flag back
                ' to False; otherwise a later move to a remote URL could never undo this automatic
                ' choice.
                Me.UseDefaultCredentials = true
                ' Marks the credential choice as automatic rather than caller-made.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the credentials stay as the base class has them.
                ' Setting the flag means the Url setter never changes them afterwards.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that changing the endpoint can also retract the automatic
        ''' localhost credential choice. Because Shadows is not an override, code that holds the
        ''' object typed as the base class reaches the base property directly and skips this rule.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current endpoint is local, the caller never
                ' set credentials, and the new one is not local. Example: with the flag False,
                ' moving from localhost:8080 to a remote host turns default credentials off.
                ' Moving between two local ports, or moving after the caller set
                ' UseDefaultCredentials, leaves them unchanged.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the explicit flag stays False. Going
                    ' through the shadowed setter would wrongly record this as a caller's choice.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new URL is stored only after the test, because the test must compare the old
                ' base URL with the incoming value.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that any assignment by the caller is recorded as explicit,
        ''' which stops the Url setter from overriding it later.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Set even when the value equals the current one; any assignment through this
                ' property counts as an explicit decision.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Completion events, one per operation. Each is raised by the matching private
        ''' On...OperationCompleted handler on the context the ...Async call captured, and only if a
        ''' handler is attached when the call finishes.
        ''' </summary>
        Public Event GetHomeAreaIDCompleted As GetHomeAreaIDCompletedEventHandler
        
        Public Event GetNewsAreaIDCompleted As GetNewsAreaIDCompletedEventHandler
        
        Public Event GetTopicsAreaIDCompleted As GetTopicsAreaIDCompletedEventHandler
        
        Public Event GetDocumentsAreaIDCompleted As GetDocumentsAreaIDCompletedEventHandler
        
        Public Event GetSearchAreaIDCompleted As GetSearchAreaIDCompletedEventHandler
        
        Public Event GetMySiteAreaIDCompleted As GetMySiteAreaIDCompletedEventHandler
        
        Public Event GetKeywordsAreaIDCompleted As GetKeywordsAreaIDCompletedEventHandler
        
        Public Event GetSitesDirectoryAreaIDCompleted As GetSitesDirectoryAreaIDCompletedEventHandler
        
        Public Event GetSubAreasCompleted As GetSubAreasCompletedEventHandler
        
        Public Event GetAreaListingsCompleted As GetAreaListingsCompletedEventHandler
        
        Public Event GetAreaDataCompleted As GetAreaDataCompletedEventHandler
        
        Public Event GetAreaListingDataCompleted As GetAreaListingDataCompletedEventHandler
        
        Public Event CreateAreaCompleted As CreateAreaCompletedEventHandler
        
        Public Event CreateAreaListingCompleted As CreateAreaListingCompletedEventHandler
        
        Public Event SetAreaDataCompleted As SetAreaDataCompletedEventHandler
        
        Public Event SetAreaListingDataCompleted As SetAreaListingDataCompletedEventHandler
        
        Public Event DeleteAreaCompleted As DeleteAreaCompletedEventHandler
        
        Public Event DeleteAreaListingCompleted As DeleteAreaListingCompletedEventHandler
        
        ''' <summary>
        ''' Action header and namespaces for the call. Literal use with Wrapped parameters puts the
        ''' request and response contents inside an element named after the operation, so method and
        ''' parameter names take part in the XML sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/GetHomeA"& _ 
            "reaID", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetHomeAreaID() As System.Guid
            ' Invoke finds this method's SOAP metadata by the name string, so the string must stay
            ' equal to the method name. The empty array sends no parameters. Invoke blocks until
            ' the response arrives and throws on a SOAP fault or a transport failure.
            Dim results() As Object = Me.Invoke("GetHomeAreaID", New Object(-1) {})
            ' Slot 0 of the results array holds the operation's return value, which is unboxed to
            ' a Guid here.
            Return CType(results(0),System.Guid)
        End Function
        
        ''' <summary>
        ''' Starts the same request without blocking. The callback runs when the response arrives,
        ''' and asyncState is handed back through the returned IAsyncResult.
        ''' </summary>
        Public Function BeginGetHomeAreaID(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetHomeAreaID", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Takes the IAsyncResult from BeginGetHomeAreaID. EndInvoke waits if the call is still
        ''' running and rethrows any failure here rather than in Begin.
        ''' </summary>
        Public Function EndGetHomeAreaID(ByVal asyncResult As System.IAsyncResult) As System.Guid
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Guid)
        End Function
        
        ''' <summary>
        ''' Convenience overload that starts the call with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetHomeAreaIDAsync()
            Me.GetHomeAreaIDAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetHomeAreaIDAsync(ByVal userState As Object)
            ' Binds the completion delegate on first use; every later call reuses the stored one.
            If (Me.GetHomeAreaIDOperationCompleted Is Nothing) Then
                Me.GetHomeAreaIDOperationCompleted = AddressOf Me.OnGetHomeAreaIDOperationCompleted
            End If
            ' InvokeAsync captures the caller's synchronization context, so the completion handler
            ' and the event it raises run on that context, such as a UI thread when the call
            ' starts from one.
            Me.InvokeAsync("GetHomeAreaID", New Object(-1) {}, Me.GetHomeAreaIDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the InvokeCompletedEventArgs that InvokeAsync posts back. When nothing is
        ''' subscribed, the result, including any error, is dropped without notice.
        ''' </summary>
        Private Sub OnGetHomeAreaIDOperationCompleted(ByVal arg As Object)
            ' GetHomeAreaIDCompletedEvent is the backing delegate Visual Basic creates for the
            ' event; it is Nothing while no handler is attached.
            If (Not (Me.GetHomeAreaIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the raw Results array, together with error, cancellation and user state,
                ' into the typed event arguments for subscribers.
                RaiseEvent GetHomeAreaIDCompleted(Me, New GetHomeAreaIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/GetNewsA"& _ 
            "reaID", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetNewsAreaID() As System.Guid
            ' Same shape as GetHomeAreaID: no parameters and one Guid back in slot 0. Only the
            ' operation name string and the SOAP action differ.
            Dim results() As Object = Me.Invoke("GetNewsAreaID", New Object(-1) {})
            Return CType(results(0),System.Guid)
        End Function
        
        Public Function BeginGetNewsAreaID(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The name string here must match the name used in the synchronous and InvokeAsync
            ' calls, since all three select the same operation metadata.
            Return Me.BeginInvoke("GetNewsAreaID", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndGetNewsAreaID(ByVal asyncResult As System.IAsyncResult) As System.Guid
            ' Pair only with BeginGetNewsAreaID; the cast assumes slot 0 holds this operation's
            ' Guid.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Guid)
        End Function
        
        Public Overloads Sub GetNewsAreaIDAsync()
            Me.GetNewsAreaIDAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetNewsAreaIDAsync(ByVal userState As Object)
            ' Each operation keeps its own delegate field, so News completions never reach the
            ' handler of another operation.
            If (Me.GetNewsAreaIDOperationCompleted Is Nothing) Then
                Me.GetNewsAreaIDOperationCompleted = AddressOf Me.OnGetNewsAreaIDOperationCompleted
            End If
            Me.InvokeAsync("GetNewsAreaID", New Object(-1) {}, Me.GetNewsAreaIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetNewsAreaIDOperationCompleted(ByVal arg As Object)
            ' Handlers attached after the response arrives miss this completion, because the check
            ' happens only at delivery time.
            If (Not (Me.GetNewsAreaIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetNewsAreaIDCompleted(Me, New GetNewsAreaIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/GetTopics"& _ 
            "AreaID", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTopicsAreaID() As System.Guid
            ' If the server answers with a fault, Invoke raises it as an exception before the cast
            ' runs, so no value is returned.
            Dim results() As Object = Me.Invoke("GetTopicsAreaID", New Object(-1) {})
            Return CType(results(0),System.Guid)
        End Function
        
        Public Function BeginGetTopicsAreaID(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' asyncState is not sent to the server; it only travels to the callback through
            ' IAsyncResult.AsyncState.
            Return Me.BeginInvoke("GetTopicsAreaID", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndGetTopicsAreaID(ByVal asyncResult As System.IAsyncResult) As System.Guid
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Guid)
        End Function
        
        Public Overloads Sub GetTopicsAreaIDAsync()
            Me.GetTopicsAreaIDAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetTopicsAreaIDAsync(ByVal userState As Object)
            ' Assignment is not synchronized, but both racing threads would store an equivalent
            ' delegate to the same handler.
            If (Me.GetTopicsAreaIDOperationCompleted Is Nothing) Then
                Me.GetTopicsAreaIDOperationCompleted = AddressOf Me.OnGetTopicsAreaIDOperationCompleted
            End If
            ' Distinct userState values let several Topics lookups run at once and let handlers
            ' tell their results apart.
            Me.InvokeAsync("GetTopicsAreaID", New Object(-1) {}, Me.GetTopicsAreaIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetTopicsAreaIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTopicsAreaIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTopicsAreaIDCompleted(Me, New GetTopicsAreaIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/GetDocum"& _ 
            "entsAreaID", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDocumentsAreaID() As System.Guid
            ' Parameterless lookup; the Guid comes back inside the wrapped response element named
            ' after the operation.
            Dim results() As Object = Me.Invoke("GetDocumentsAreaID", New Object(-1) {})
            Return CType(results(0),System.Guid)
        End Function
        
        Public Function BeginGetDocumentsAreaID(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetDocumentsAreaID", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndGetDocumentsAreaID(ByVal asyncResult As System.IAsyncResult) As System.Guid
            ' Exceptions from the remote call surface here, not in the callback given to
            ' BeginGetDocumentsAreaID, unless the callback itself calls this method.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Guid)
        End Function
        
        Public Overloads Sub GetDocumentsAreaIDAsync()
            Me.GetDocumentsAreaIDAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetDocumentsAreaIDAsync(ByVal userState As Object)
            If (Me.GetDocumentsAreaIDOperationCompleted Is Nothing) Then
                Me.GetDocumentsAreaIDOperationCompleted = AddressOf Me.OnGetDocumentsAreaIDOperationCompleted
            End If
            ' Returns at once; the outcome is reported only through GetDocumentsAreaIDCompleted.
            Me.InvokeAsync("GetDocumentsAreaID", New Object(-1) {}, Me.GetDocumentsAreaIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDocumentsAreaIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDocumentsAreaIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error is set and Cancelled is False when the request failed; subscribers must
                ' check Error before reading any result.
                RaiseEvent GetDocumentsAreaIDCompleted(Me, New GetDocumentsAreaIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/GetSearc"& _ 
            "hAreaID", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSearchAreaID() As System.Guid
            ' Blocking call; it holds the calling thread for the whole round trip.
            Dim results() As Object = Me.Invoke("GetSearchAreaID", New Object(-1) {})
            Return CType(results(0),System.Guid)
        End Function
        
        Public Function BeginGetSearchAreaID(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetSearchAreaID", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndGetSearchAreaID(ByVal asyncResult As System.IAsyncResult) As System.Guid
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Guid)
        End Function
        
        ''' <summary>
        ''' Delegates to the userState overload so that both share one code path.
        ''' </summary>
        Public Overloads Sub GetSearchAreaIDAsync()
            Me.GetSearchAreaIDAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetSearchAreaIDAsync(ByVal userState As Object)
            If (Me.GetSearchAreaIDOperationCompleted Is Nothing) Then
                Me.GetSearchAreaIDOperationCompleted = AddressOf Me.OnGetSearchAreaIDOperationCompleted
            End If
            Me.InvokeAsync("GetSearchAreaID", New Object(-1) {}, Me.GetSearchAreaIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSearchAreaIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSearchAreaIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancelled is True when the call was stopped through CancelAsync with this call's
                ' userState.
                RaiseEvent GetSearchAreaIDCompleted(Me, New GetSearchAreaIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/GetMySit"& _ 
            "eAreaID", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMySiteAreaID() As System.Guid
            ' Another parameterless Guid lookup, sent with its own SOAP action.
            Dim results() As Object = Me.Invoke("GetMySiteAreaID", New Object(-1) {})
            Return CType(results(0),System.Guid)
        End Function
        
        Public Function BeginGetMySiteAreaID(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetMySiteAreaID", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndGetMySiteAreaID(ByVal asyncResult As System.IAsyncResult) As System.Guid
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Guid)
        End Function
        
        Public Overloads Sub GetMySiteAreaIDAsync()
            Me.GetMySiteAreaIDAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState object is only stored and handed back in the event arguments; it is never
        ''' serialized.
        ''' </summary>
        Public Overloads Sub GetMySiteAreaIDAsync(ByVal userState As Object)
            If (Me.GetMySiteAreaIDOperationCompleted Is Nothing) Then
                Me.GetMySiteAreaIDOperationCompleted = AddressOf Me.OnGetMySiteAreaIDOperationCompleted
            End If
            Me.InvokeAsync("GetMySiteAreaID", New Object(-1) {}, Me.GetMySiteAreaIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetMySiteAreaIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetMySiteAreaIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetMySiteAreaIDCompleted(Me, New GetMySiteAreaIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/GetKeywo"& _ 
            "rdsAreaID", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetKeywordsAreaID() As System.Guid
            ' Same request and response shape as the other ...AreaID lookups.
            Dim results() As Object = Me.Invoke("GetKeywordsAreaID", New Object(-1) {})
            Return CType(results(0),System.Guid)
        End Function
        
        Public Function BeginGetKeywordsAreaID(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetKeywordsAreaID", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndGetKeywordsAreaID(ByVal asyncResult As System.IAsyncResult) As System.Guid
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Guid)
        End Function
        
        Public Overloads Sub GetKeywordsAreaIDAsync()
            Me.GetKeywordsAreaIDAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetKeywordsAreaIDAsync(ByVal userState As Object)
            If (Me.GetKeywordsAreaIDOperationCompleted Is Nothing) Then
                Me.GetKeywordsAreaIDOperationCompleted = AddressOf Me.OnGetKeywordsAreaIDOperationCompleted
            End If
            ' The same Keywords delegate field serves every concurrent call; userState is what
            ' keeps overlapping results apart.
            Me.InvokeAsync("GetKeywordsAreaID", New Object(-1) {}, Me.GetKeywordsAreaIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetKeywordsAreaIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetKeywordsAreaIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetKeywordsAreaIDCompleted(Me, New GetKeywordsAreaIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/GetSites"& _ 
            "DirectoryAreaID", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSitesDirectoryAreaID() As System.Guid
            ' Last of the parameterless lookups; like the others it returns a single Guid in slot
            ' 0.
            Dim results() As Object = Me.Invoke("GetSitesDirectoryAreaID", New Object(-1) {})
            Return CType(results(0),System.Guid)
        End Function
        
        Public Function BeginGetSitesDirectoryAreaID(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetSitesDirectoryAreaID", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndGetSitesDirectoryAreaID(ByVal asyncResult As System.IAsyncResult) As System.Guid
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Guid)
        End Function
        
        Public Overloads Sub GetSitesDirectoryAreaIDAsync()
            Me.GetSitesDirectoryAreaIDAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetSitesDirectoryAreaIDAsync(ByVal userState As Object)
            If (Me.GetSitesDirectoryAreaIDOperationCompleted Is Nothing) Then
                Me.GetSitesDirectoryAreaIDOperationCompleted = AddressOf Me.OnGetSitesDirectoryAreaIDOperationCompleted
            End If
            ' Completion for this operation is always routed to
            ' OnGetSitesDirectoryAreaIDOperationCompleted through the stored delegate.
            Me.InvokeAsync("GetSitesDirectoryAreaID", New Object(-1) {}, Me.GetSitesDirectoryAreaIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSitesDirectoryAreaIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSitesDirectoryAreaIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSitesDirectoryAreaIDCompleted(Me, New GetSitesDirectoryAreaIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/GetSubAr"& _ 
            "eas", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSubAreas(ByVal ParentID As System.Guid) As System.Guid()
            ' ParentID is the only array entry. With wrapped literal style the parameter name
            ' becomes the XML element name, so renaming ParentID changes what the server receives.
            Dim results() As Object = Me.Invoke("GetSubAreas", New Object() {ParentID})
            ' Slot 0 holds a Guid array deserialized from the response, and the cast expects
            ' exactly that array type.
            Return CType(results(0),System.Guid())
        End Function
        
        Public Function BeginGetSubAreas(ByVal ParentID As System.Guid, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The Begin form sends the same one-element argument array as the blocking form.
            Return Me.BeginInvoke("GetSubAreas", New Object() {ParentID}, callback, asyncState)
        End Function
        
        Public Function EndGetSubAreas(ByVal asyncResult As System.IAsyncResult) As System.Guid()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Guid())
        End Function
        
        Public Overloads Sub GetSubAreasAsync(ByVal ParentID As System.Guid)
            ' Forwards ParentID unchanged with Nothing as userState.
            Me.GetSubAreasAsync(ParentID, Nothing)
        End Sub
        
        Public Overloads Sub GetSubAreasAsync(ByVal ParentID As System.Guid, ByVal userState As Object)
            If (Me.GetSubAreasOperationCompleted Is Nothing) Then
                Me.GetSubAreasOperationCompleted = AddressOf Me.OnGetSubAreasOperationCompleted
            End If
            ' Arguments are packed into the array at call time, so the request uses the ParentID
            ' value given here.
            Me.InvokeAsync("GetSubAreas", New Object() {ParentID}, Me.GetSubAreasOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSubAreasOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSubAreasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Guid array reaches subscribers only through the Results carried in the event
                ' arguments.
                RaiseEvent GetSubAreasCompleted(Me, New GetSubAreasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/GetAreaL"& _ 
            "istings", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAreaListings(ByVal ParentID As System.Guid) As System.Guid()
            ' Same argument and return shape as GetSubAreas but names a different remote
            ' operation, so only the name string and the SOAP action tell them apart.
            Dim results() As Object = Me.Invoke("GetAreaListings", New Object() {ParentID})
            Return CType(results(0),System.Guid())
        End Function
        
        Public Function BeginGetAreaListings(ByVal ParentID As System.Guid, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetAreaListings", New Object() {ParentID}, callback, asyncState)
        End Function
        
        Public Function EndGetAreaListings(ByVal asyncResult As System.IAsyncResult) As System.Guid()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the Guid array from slot 0 once the asynchronous request completes.
            Return CType(results(0),System.Guid())
        End Function
        
        Public Overloads Sub GetAreaListingsAsync(ByVal ParentID As System.Guid)
            Me.GetAreaListingsAsync(ParentID, Nothing)
        End Sub
        
        Public Overloads Sub GetAreaListingsAsync(ByVal ParentID As System.Guid, ByVal userState As Object)
            If (Me.GetAreaListingsOperationCompleted Is Nothing) Then
                Me.GetAreaListingsOperationCompleted = AddressOf Me.OnGetAreaListingsOperationCompleted
            End If
            ' Shares no state with GetSubAreasAsync; each operation has its own callback field and
            ' event.
            Me.InvokeAsync("GetAreaListings", New Object() {ParentID}, Me.GetAreaListingsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAreaListingsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAreaListingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAreaListingsCompleted(Me, New GetAreaListingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/GetAreaD"& _ 
            "ata", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAreaData(ByVal AreaID As System.Guid) As AreaData
            ' The response is deserialized into an AreaData object by XML serialization, so
            ' AreaData's public members and their serialization attributes decide which fields are
            ' filled.
            Dim results() As Object = Me.Invoke("GetAreaData", New Object() {AreaID})
            Return CType(results(0),AreaData)
        End Function
        
        Public Function BeginGetAreaData(ByVal AreaID As System.Guid, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetAreaData", New Object() {AreaID}, callback, asyncState)
        End Function
        
        Public Function EndGetAreaData(ByVal asyncResult As System.IAsyncResult) As AreaData
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The same AreaData cast as the blocking form, applied after the asynchronous request
            ' ends.
            Return CType(results(0),AreaData)
        End Function
        
        Public Overloads Sub GetAreaDataAsync(ByVal AreaID As System.Guid)
            Me.GetAreaDataAsync(AreaID, Nothing)
        End Sub
        
        Public Overloads Sub GetAreaDataAsync(ByVal AreaID As System.Guid, ByVal userState As Object)
            If (Me.GetAreaDataOperationCompleted Is Nothing) Then
                Me.GetAreaDataOperationCompleted = AddressOf Me.OnGetAreaDataOperationCompleted
            End If
            ' AreaID is boxed into the argument array; the Guid is copied, so later changes to the
            ' caller's variable don't affect the request.
            Me.InvokeAsync("GetAreaData", New Object() {AreaID}, Me.GetAreaDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAreaDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAreaDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAreaDataCompleted(Me, New GetAreaDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/GetAreaL"& _ 
            "istingData", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAreaListingData(ByVal AreaListingID As System.Guid) As AreaListingData
            ' Like GetAreaData but keyed by AreaListingID and deserialized into AreaListingData.
            Dim results() As Object = Me.Invoke("GetAreaListingData", New Object() {AreaListingID})
            Return CType(results(0),AreaListingData)
        End Function
        
        Public Function BeginGetAreaListingData(ByVal AreaListingID As System.Guid, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetAreaListingData", New Object() {AreaListingID}, callback, asyncState)
        End Function
        
        Public Function EndGetAreaListingData(ByVal asyncResult As System.IAsyncResult) As AreaListingData
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Slot 0 holds an AreaListingData object, built the same way as in the blocking call.
            Return CType(results(0),AreaListingData)
        End Function
        
        Public Overloads Sub GetAreaListingDataAsync(ByVal AreaListingID As System.Guid)
            Me.GetAreaListingDataAsync(AreaListingID, Nothing)
        End Sub
        
        Public Overloads Sub GetAreaListingDataAsync(ByVal AreaListingID As System.Guid, ByVal userState As Object)
            If (Me.GetAreaListingDataOperationCompleted Is Nothing) Then
                Me.GetAreaListingDataOperationCompleted = AddressOf Me.OnGetAreaListingDataOperationCompleted
            End If
            ' The AreaListingID element name in the request comes from this parameter's name.
            Me.InvokeAsync("GetAreaListingData", New Object() {AreaListingID}, Me.GetAreaListingDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAreaListingDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAreaListingDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAreaListingDataCompleted(Me, New GetAreaListingDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/CreateAre"& _ 
            "a", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateArea(ByVal ParentID As System.Guid, ByVal strName As String, ByVal strTemplate As String) As System.Guid
            ' Array order must follow the parameter order ParentID, strName, strTemplate, because
            ' Invoke pairs array entries with this method's parameters by position.
            Dim results() As Object = Me.Invoke("CreateArea", New Object() {ParentID, strName, strTemplate})
            ' Slot 0 is the Guid the service returns for the created area.
            Return CType(results(0),System.Guid)
        End Function
        
        Public Function BeginCreateArea(ByVal ParentID As System.Guid, ByVal strName As String, ByVal strTemplate As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The three arguments are packed exactly as in CreateArea, so the Begin and blocking
            ' forms send identical requests.
            Return Me.BeginInvoke("CreateArea", New Object() {ParentID, strName, strTemplate}, callback, asyncState)
        End Function
        
        Public Function EndCreateArea(ByVal asyncResult As System.IAsyncResult) As System.Guid
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Guid)
        End Function
        
        Public Overloads Sub CreateAreaAsync(ByVal ParentID As System.Guid, ByVal strName As String, ByVal strTemplate As String)
            ' Forwards all three values in order with Nothing as userState.
            Me.CreateAreaAsync(ParentID, strName, strTemplate, Nothing)
        End Sub
        
        Public Overloads Sub CreateAreaAsync(ByVal ParentID As System.Guid, ByVal strName As String, ByVal strTemplate As String, ByVal userState As Object)
            If (Me.CreateAreaOperationCompleted Is Nothing) Then
                Me.CreateAreaOperationCompleted = AddressOf Me.OnCreateAreaOperationCompleted
            End If
            ' The argument order here must match CreateArea's parameter list, just as in the
            ' blocking form.
            Me.InvokeAsync("CreateArea", New Object() {ParentID, strName, strTemplate}, Me.CreateAreaOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateAreaOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateAreaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers receive the new area's Guid inside the Results array carried by the
                ' event arguments.
                RaiseEvent CreateAreaCompleted(Me, New CreateAreaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/CreateAre"& _ 
            "aListing", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateAreaListing(ByVal ParentID As System.Guid, ByVal strTitle As String, ByVal strDescription As String, ByVal type As ListingType, ByVal strUrl As String) As System.Guid
            ' Five arguments in signature order. type is a ListingType enum, which XML
            ' serialization writes by member name rather than by number.
            Dim results() As Object = Me.Invoke("CreateAreaListing", New Object() {ParentID, strTitle, strDescription, type, strUrl})
            Return CType(results(0),System.Guid)
        End Function
        
        Public Function BeginCreateAreaListing(ByVal ParentID As System.Guid, ByVal strTitle As String, ByVal strDescription As String, ByVal type As ListingType, ByVal strUrl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Adds callback and asyncState after the five operation arguments; only the first five
            ' are sent.
            Return Me.BeginInvoke("CreateAreaListing", New Object() {ParentID, strTitle, strDescription, type, strUrl}, callback, asyncState)
        End Function
        
        Public Function EndCreateAreaListing(ByVal asyncResult As System.IAsyncResult) As System.Guid
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Guid)
        End Function
        
        Public Overloads Sub CreateAreaListingAsync(ByVal ParentID As System.Guid, ByVal strTitle As String, ByVal strDescription As String, ByVal type As ListingType, ByVal strUrl As String)
            ' Forwards all five values in order with Nothing as userState.
            Me.CreateAreaListingAsync(ParentID, strTitle, strDescription, type, strUrl, Nothing)
        End Sub
        
        Public Overloads Sub CreateAreaListingAsync(ByVal ParentID As System.Guid, ByVal strTitle As String, ByVal strDescription As String, ByVal type As ListingType, ByVal strUrl As String, ByVal userState As Object)
            If (Me.CreateAreaListingOperationCompleted Is Nothing) Then
                Me.CreateAreaListingOperationCompleted = AddressOf Me.OnCreateAreaListingOperationCompleted
            End If
            ' The argument array repeats CreateAreaListing's order; changing one list without the
            ' other would misplace values on the wire.
            Me.InvokeAsync("CreateAreaListing", New Object() {ParentID, strTitle, strDescription, type, strUrl}, Me.CreateAreaListingOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateAreaListingOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateAreaListingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The returned Guid for the created listing travels in the Results array of the
                ' event arguments.
                RaiseEvent CreateAreaListingCompleted(Me, New CreateAreaListingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/SetAreaD"& _ 
            "ata", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SetAreaData(ByVal AreaID As System.Guid, ByVal ad As AreaData)
            ' No return value: Invoke's results array is discarded, and success shows only as the
            ' absence of an exception.
            Me.Invoke("SetAreaData", New Object() {AreaID, ad})
        End Sub
        
        Public Function BeginSetAreaData(ByVal AreaID As System.Guid, ByVal ad As AreaData, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' ad is serialized when the request is sent, so the AreaData object's state at that
            ' moment is what the server receives.
            Return Me.BeginInvoke("SetAreaData", New Object() {AreaID, ad}, callback, asyncState)
        End Function
        
        Public Sub EndSetAreaData(ByVal asyncResult As System.IAsyncResult)
            ' Called only to complete the request and surface its errors; there is no value to
            ' return.
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub SetAreaDataAsync(ByVal AreaID As System.Guid, ByVal ad As AreaData)
            Me.SetAreaDataAsync(AreaID, ad, Nothing)
        End Sub
        
        Public Overloads Sub SetAreaDataAsync(ByVal AreaID As System.Guid, ByVal ad As AreaData, ByVal userState As Object)
            If (Me.SetAreaDataOperationCompleted Is Nothing) Then
                Me.SetAreaDataOperationCompleted = AddressOf Me.OnSetAreaDataOperationCompleted
            End If
            ' Sends AreaID and ad in that order, matching SetAreaData's parameters.
            Me.InvokeAsync("SetAreaData", New Object() {AreaID, ad}, Me.SetAreaDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetAreaDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetAreaDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Void operations carry no results, so the plain AsyncCompletedEventArgs is raised
                ' instead of a typed arguments class.
                RaiseEvent SetAreaDataCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/SetAreaL"& _ 
            "istingData", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SetAreaListingData(ByVal AreaListingID As System.Guid, ByVal ld As AreaListingData)
            ' Like SetAreaData but for a listing; again only an exception signals failure.
            Me.Invoke("SetAreaListingData", New Object() {AreaListingID, ld})
        End Sub
        
        Public Function BeginSetAreaListingData(ByVal AreaListingID As System.Guid, ByVal ld As AreaListingData, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SetAreaListingData", New Object() {AreaListingID, ld}, callback, asyncState)
        End Function
        
        Public Sub EndSetAreaListingData(ByVal asyncResult As System.IAsyncResult)
            ' Rethrows any failure of the SetAreaListingData request started by
            ' BeginSetAreaListingData.
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub SetAreaListingDataAsync(ByVal AreaListingID As System.Guid, ByVal ld As AreaListingData)
            Me.SetAreaListingDataAsync(AreaListingID, ld, Nothing)
        End Sub
        
        Public Overloads Sub SetAreaListingDataAsync(ByVal AreaListingID As System.Guid, ByVal ld As AreaListingData, ByVal userState As Object)
            If (Me.SetAreaListingDataOperationCompleted Is Nothing) Then
                Me.SetAreaListingDataOperationCompleted = AddressOf Me.OnSetAreaListingDataOperationCompleted
            End If
            ' Sends AreaListingID and ld in the order SetAreaListingData declares them.
            Me.InvokeAsync("SetAreaListingData", New Object() {AreaListingID, ld}, Me.SetAreaListingDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetAreaListingDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetAreaListingDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only Error, Cancelled and UserState reach subscribers, because the operation
                ' returns nothing.
                RaiseEvent SetAreaListingDataCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/DeleteAre"& _ 
            "a", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteArea(ByVal AreaID As System.Guid)
            ' Single-argument void call; the results array is ignored.
            Me.Invoke("DeleteArea", New Object() {AreaID})
        End Sub
        
        Public Function BeginDeleteArea(ByVal AreaID As System.Guid, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteArea", New Object() {AreaID}, callback, asyncState)
        End Function
        
        Public Sub EndDeleteArea(ByVal asyncResult As System.IAsyncResult)
            ' Rethrows any failure of the DeleteArea request started by BeginDeleteArea.
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub DeleteAreaAsync(ByVal AreaID As System.Guid)
            Me.DeleteAreaAsync(AreaID, Nothing)
        End Sub
        
        Public Overloads Sub DeleteAreaAsync(ByVal AreaID As System.Guid, ByVal userState As Object)
            If (Me.DeleteAreaOperationCompleted Is Nothing) Then
                Me.DeleteAreaOperationCompleted = AddressOf Me.OnDeleteAreaOperationCompleted
            End If
            ' Sends only AreaID; completion arrives through DeleteAreaCompleted.
            Me.InvokeAsync("DeleteArea", New Object() {AreaID}, Me.DeleteAreaOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteAreaOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteAreaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers learn of success only because Error is Nothing and Cancelled is
                ' False.
                RaiseEvent DeleteAreaCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/DeleteAre"& _ 
            "aListing", RequestNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", ResponseNamespace:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteAreaListing(ByVal AreaListingID As System.Guid)
            ' Single-argument void call for a listing; the results array is ignored.
            Me.Invoke("DeleteAreaListing", New Object() {AreaListingID})
        End Sub
        
        Public Function BeginDeleteAreaListing(ByVal AreaListingID As System.Guid, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteAreaListing", New Object() {AreaListingID}, callback, asyncState)
        End Function
        
        Public Sub EndDeleteAreaListing(ByVal asyncResult As System.IAsyncResult)
            ' Rethrows any failure of the DeleteAreaListing request started by
            ' BeginDeleteAreaListing.
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub DeleteAreaListingAsync(ByVal AreaListingID As System.Guid)
            Me.DeleteAreaListingAsync(AreaListingID, Nothing)
        End Sub
        
        Public Overloads Sub DeleteAreaListingAsync(ByVal AreaListingID As System.Guid, ByVal userState As Object)
            If (Me.DeleteAreaListingOperationCompleted Is Nothing) Then
                Me.DeleteAreaListingOperationCompleted = AddressOf Me.OnDeleteAreaListingOperationCompleted
            End If
            ' Sends only AreaListingID; completion arrives through DeleteAreaListingCompleted.
            Me.InvokeAsync("DeleteAreaListing", New Object() {AreaListingID}, Me.DeleteAreaListingOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteAreaListingOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteAreaListingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised with plain AsyncCompletedEventArgs like the other operations that return
                ' nothing.
                RaiseEvent DeleteAreaListingCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Public entry point that passes userState to the base class to stop a pending ...Async
        ''' call. A cancelled call then completes with Cancelled set in its event arguments.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an endpoint counts as local, for the credential rules in the constructor
        ''' and the Url setter.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing counts as non-local, so an unset endpoint never turns default credentials
            ' on.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Needs an absolute URI; a relative or malformed string makes this constructor throw
            ' UriFormatException, which propagates out of the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
