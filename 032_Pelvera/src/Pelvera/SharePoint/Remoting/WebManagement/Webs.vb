' Wraps the server's Webs SOAP service as a client proxy. Each remote operation is offered three
' ways: as a blocking call, as a Begin/End pair, and as an event-based ...Async call. All three
' hand an ordered argument array to the base SoapHttpClientProtocol and cast element 0 of the
' reply to the declared type. Every request, whichever style started it, passes through
' GetWebRequest, which stamps a forms-authentication header whose value comes from a write-only
' switch set through an interface. The constructor reads the endpoint from application settings
' and switches default credentials on when that endpoint is a localhost address on port 1024 or
' higher. The shadowed Url and UseDefaultCredentials properties share a flag that decides whether
' a later move to a remote URL switches those credentials off again.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.WebManagement
    
    ''' <summary>
    ''' This is a SOAP client for the server's Webs service. The binding name and namespace here
    ''' must match the service description, or requests will not be recognised. DebuggerStepThrough
    ''' makes the debugger step over these members, and DesignerCategory("code") keeps the class
    ''' opening as code rather than in a designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WebsSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class Webs
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration
        
        ''' <summary>
        ''' Backs IncludeFormsAuthAcceptedHeader. False, the default, sends "f" in the header.
        ''' </summary>
        Private includeFormsAuthAcceptedHeaderField As Boolean
        
        ''' <summary>
        ''' Each operation has its own cached completion delegate. It is created on the first
        ''' event-based call and reused for later ones.
        ''' </summary>
        Private GetWebCollectionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the callback for GetWebAsync. It stays Nothing until that method first runs and is
        ''' not cleared afterwards by any code in this class.
        ''' </summary>
        Private GetWebOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Same role for GetListTemplatesAsync, routing completion to
        ''' OnGetListTemplatesOperationCompleted.
        ''' </summary>
        Private GetListTemplatesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for GetAllSubWebCollectionAsync, pointing at
        ''' OnGetAllSubWebCollectionOperationCompleted once the first event-based call has run.
        ''' </summary>
        Private GetAllSubWebCollectionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for WebUrlFromPageUrlAsync. Both overloads end up using it, because the
        ''' one-argument overload forwards to the two-argument one.
        ''' </summary>
        Private WebUrlFromPageUrlOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for GetContentTypesAsync. Begin/End and synchronous calls never read this
        ''' field.
        ''' </summary>
        Private GetContentTypesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for GetContentTypeAsync, leading to the GetContentTypeCompleted event.
        ''' </summary>
        Private GetContentTypeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for CreateContentTypeAsync, shared by every CreateContentTypeAsync call on this
        ''' instance whatever its userState.
        ''' </summary>
        Private CreateContentTypeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for UpdateContentTypeAsync. The overload without userState forwards here with
        ''' Nothing.
        ''' </summary>
        Private UpdateContentTypeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for DeleteContentTypeAsync, through which DeleteContentTypeCompleted is raised.
        ''' </summary>
        Private DeleteContentTypeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for UpdateContentTypeXmlDocumentAsync. The delegate is bound to this instance,
        ''' so its completions raise events on this object.
        ''' </summary>
        Private UpdateContentTypeXmlDocumentOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for RemoveContentTypeXmlDocumentAsync.
        ''' </summary>
        Private RemoveContentTypeXmlDocumentOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for GetColumnsAsync, which takes no operation arguments.
        ''' </summary>
        Private GetColumnsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for UpdateColumnsAsync.
        ''' </summary>
        Private UpdateColumnsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for GetCustomizedPageStatusAsync. Its handler wraps a result that is an
        ''' enumeration value rather than XML.
        ''' </summary>
        Private GetCustomizedPageStatusOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for RevertFileContentStreamAsync. Its handler raises a completion that carries
        ''' no result.
        ''' </summary>
        Private RevertFileContentStreamOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for RevertAllFileContentStreamsAsync, also completing without a result.
        ''' </summary>
        Private RevertAllFileContentStreamsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for CustomizeCssAsync, completing without a result.
        ''' </summary>
        Private CustomizeCssOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for RevertCssAsync, completing without a result.
        ''' </summary>
        Private RevertCssOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for GetActivatedFeaturesAsync, whose handler wraps a string result.
        ''' </summary>
        Private GetActivatedFeaturesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Every outgoing request, whether sync, Begin/End or event-based, passes through here.
        ''' That makes this the single place where the forms sign-in header is attached.
        ''' </summary>
        Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            ' request starts as Nothing so the catch block can tell whether the base call had
            ' already produced a request before the failure.
            Dim request As System.Net.WebRequest = Nothing
            ' The Try covers both creating the request and adding the header. The catch
            ' distinguishes the two failures by whether request is still Nothing.
            Try
                ' The base class builds a fresh request for each call, so the header below is
                ' added once per request and never accumulates across calls.
                request = MyBase.GetWebRequest(uri)
                ' The header is sent in both states, "t" or "f", so the server always receives an
                ' explicit answer. Because the field defaults to False, "f" is sent until
                ' IncludeFormsAuthAcceptedHeader is set.
                If includeFormsAuthAcceptedHeaderField Then
                    ' The header name and the single-letter values are sent verbatim, so changing
                    ' either spelling changes what the server receives.
                    request.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "t")
                Else
                    ' A newly constructed instance takes this branch, because nothing in the
                    ' constructor sets the switch.
                    request.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f")
                End If
            Catch ex As Exception
                ' The failure is recorded with a fixed source label, a fixed method label and the
                ' exception message. The stack trace is not written to the log here.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("WebRequest.SoapExtension", "GetWebRequest", "Failed to add header:" & ex.Message)
                ' If the base call failed there is no request to return, so the original exception
                ' is rethrown with a bare Throw, which keeps its stack trace. If only the header
                ' step failed, the request is kept and returned without the header.
                If request Is Nothing Then Throw
            End Try
            ' The base class sends the SOAP message over whatever request comes back from here,
            ' for synchronous, Begin/End and ...Async calls alike.
            Return request
        End Function
        
        ''' <summary>
        ''' This is write-only and only takes effect for requests created after it is set. A call
        ''' already in progress keeps the header it was built with.
        ''' </summary>
        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration.IncludeFormsAuthAcceptedHeader
            Set(ByVal value As Boolean)
                ' Only the field changes and no request is touched, so the next GetWebRequest call
                ' is the first to see the new value.
                Me.includeFormsAuthAcceptedHeaderField = value
            End Set
        End Property
        
        ''' <summary>
        ''' True once the caller has set UseDefaultCredentials, or when the configured URL is not
        ''' local. False only while default credentials were switched on automatically for a local
        ''' URL.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The endpoint comes from application settings. Default credentials are switched on
        ''' automatically only when that endpoint is a local address.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs first, leaving MyBase.Url unset and default credentials
            ' off.
            MyBase.New
            ' Assigning through the shadowed Url runs its check. MyBase.Url is still Nothing at
            ' this point, so the check never switches credentials off during construction.
            Me.Url = My.MySettings.Default.Pelvera_Office_SharePoint_Remoting_WebManagement_Webs
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed property, which sets the explicit flag as a side
                ' effect.
                Me.UseDefaultCredentials = true
                ' This must follow the assignment above. The shadowed UseDefaultCredentials setter
                ' always marks the flag as explicit, so resetting it here records that default
                ' credentials were switched on only because the configured URL is local. That lets
                ' a later Url change to a remote address switch them off again.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a remote endpoint the credential setting is treated as the caller's to
                ' choose. Later Url changes will not alter it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base property instead of overriding it. Code holding this object as a
        ''' SoapHttpClientProtocol sets the base Url directly and skips the credential adjustment.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' The getter adds nothing; the shadowing exists only for the setter's credential
                ' check.
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current URL is local, credentials were
                ' switched on automatically, and the new URL is not local. For example, an
                ' instance built on localhost:8080 that is then pointed at a remote host loses
                ' default credentials. Because AndAlso short-circuits, the new value is parsed
                ' only when the first two conditions hold, so in that case a malformed value
                ' throws here and is never stored.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' MyBase is used rather than Me because the shadowed setter would mark the
                    ' value as explicitly set. A later switch back to a local URL would then no
                    ' longer count as the automatic case.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base URL is replaced only after the check above, because the check needs the
                ' previous value.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is shadowed only to record that the caller chose a value. Setting it through a
        ''' base-class reference does not update the flag.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reads the base value directly; the explicit flag plays no part in reads.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base property holds the setting actually used when requests are sent, and
                ' this class keeps no copy of it.
                MyBase.UseDefaultCredentials = value
                ' Any explicit assignment, even one to the current value, stops the Url setter
                ' from changing credentials later.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' These events fire only for the ...Async methods. Begin/End calls report through their
        ''' AsyncCallback, and the synchronous methods report through their return value or an
        ''' exception. With InvokeAsync, completion is posted through the synchronization context
        ''' captured when the call was started.
        ''' </summary>
        Public Event GetWebCollectionCompleted As GetWebCollectionCompletedEventHandler
        
        ''' <summary>
        ''' Raised from OnGetWebOperationCompleted after a GetWebAsync call, with a
        ''' GetWebCompletedEventArgs built from the base class's completion data.
        ''' </summary>
        Public Event GetWebCompleted As GetWebCompletedEventHandler
        
        ''' <summary>
        ''' Raised for GetListTemplatesAsync. If no handler is attached when the call completes, its
        ''' outcome is discarded.
        ''' </summary>
        Public Event GetListTemplatesCompleted As GetListTemplatesCompletedEventHandler
        
        ''' <summary>
        ''' Raised for GetAllSubWebCollectionAsync, carrying the response array, the error, the
        ''' cancellation flag and the userState.
        ''' </summary>
        Public Event GetAllSubWebCollectionCompleted As GetAllSubWebCollectionCompletedEventHandler
        
        ''' <summary>
        ''' Raised for WebUrlFromPageUrlAsync. The response it carries holds the string reply rather
        ''' than XML.
        ''' </summary>
        Public Event WebUrlFromPageUrlCompleted As WebUrlFromPageUrlCompletedEventHandler
        
        ''' <summary>
        ''' Raised for GetContentTypesAsync through its own cached callback.
        ''' </summary>
        Public Event GetContentTypesCompleted As GetContentTypesCompletedEventHandler
        
        ''' <summary>
        ''' Raised for GetContentTypeAsync. Its userState is whatever was passed to the two-argument
        ''' overload, or Nothing.
        ''' </summary>
        Public Event GetContentTypeCompleted As GetContentTypeCompletedEventHandler
        
        ''' <summary>
        ''' Raised for CreateContentTypeAsync, whose reply is a string.
        ''' </summary>
        Public Event CreateContentTypeCompleted As CreateContentTypeCompletedEventHandler
        
        ''' <summary>
        ''' Raised for UpdateContentTypeAsync after the five field and property arguments have been
        ''' sent.
        ''' </summary>
        Public Event UpdateContentTypeCompleted As UpdateContentTypeCompletedEventHandler
        
        ''' <summary>
        ''' Raised for DeleteContentTypeAsync.
        ''' </summary>
        Public Event DeleteContentTypeCompleted As DeleteContentTypeCompletedEventHandler
        
        ''' <summary>
        ''' Raised for UpdateContentTypeXmlDocumentAsync.
        ''' </summary>
        Public Event UpdateContentTypeXmlDocumentCompleted As UpdateContentTypeXmlDocumentCompletedEventHandler
        
        ''' <summary>
        ''' Raised for RemoveContentTypeXmlDocumentAsync.
        ''' </summary>
        Public Event RemoveContentTypeXmlDocumentCompleted As RemoveContentTypeXmlDocumentCompletedEventHandler
        
        ''' <summary>
        ''' Raised for GetColumnsAsync.
        ''' </summary>
        Public Event GetColumnsCompleted As GetColumnsCompletedEventHandler
        
        ''' <summary>
        ''' Raised for UpdateColumnsAsync.
        ''' </summary>
        Public Event UpdateColumnsCompleted As UpdateColumnsCompletedEventHandler
        
        ''' <summary>
        ''' Raised for GetCustomizedPageStatusAsync. The response it carries holds an enumeration
        ''' value.
        ''' </summary>
        Public Event GetCustomizedPageStatusCompleted As GetCustomizedPageStatusCompletedEventHandler
        
        ''' <summary>
        ''' Raised for RevertFileContentStreamAsync with plain AsyncCompletedEventArgs, because the
        ''' operation returns nothing.
        ''' </summary>
        Public Event RevertFileContentStreamCompleted As RevertFileContentStreamCompletedEventHandler
        
        ''' <summary>
        ''' Raised for RevertAllFileContentStreamsAsync, also with plain AsyncCompletedEventArgs.
        ''' </summary>
        Public Event RevertAllFileContentStreamsCompleted As RevertAllFileContentStreamsCompletedEventHandler
        
        ''' <summary>
        ''' Raised for CustomizeCssAsync with plain AsyncCompletedEventArgs.
        ''' </summary>
        Public Event CustomizeCssCompleted As CustomizeCssCompletedEventHandler
        
        ''' <summary>
        ''' Raised for RevertCssAsync with plain AsyncCompletedEventArgs.
        ''' </summary>
        Public Event RevertCssCompleted As RevertCssCompletedEventHandler
        
        ''' <summary>
        ''' Raised for GetActivatedFeaturesAsync, carrying a string result.
        ''' </summary>
        Public Event GetActivatedFeaturesCompleted As GetActivatedFeaturesCompletedEventHandler
        
        ''' <summary>
        ''' The SOAP action string must match the server's action exactly. With Literal use and
        ''' Wrapped style, the parameters are sent inside an element named after the operation, and
        ''' each parameter name becomes an element name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetWebCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebCollection() As System.Xml.XmlNode
            ' An empty array means the operation takes no parameters.
            Dim results() As Object = Me.Invoke("GetWebCollection", New Object(-1) {})
            ' Invoke returns the response values in order, with the return value at index 0. A
            ' SOAP fault surfaces as a SoapException from Invoke, not as a Nothing result.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' The caller must pass the returned IAsyncResult to EndGetWebCollection to obtain the
        ''' result or any fault.
        ''' </summary>
        Public Function BeginGetWebCollection(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' BeginInvoke starts the request and returns at once. The callback runs when the
            ' response is in, and asyncState comes back as the IAsyncResult's AsyncState. The name
            ' string must match a method of this class whose SOAP attribute supplies the call's
            ' metadata, so renaming GetWebCollection without changing the string breaks all three
            ' call styles.
            Return Me.BeginInvoke("GetWebCollection", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Faults from the call are rethrown here, not in Begin.
        ''' </summary>
        Public Function EndGetWebCollection(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' EndInvoke waits for the call if it has not finished yet, then returns the same
            ' ordered array that Invoke would.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' If element 0 is Nothing, CType returns Nothing, so callers should test the node
            ' before using it.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Convenience overload that starts the call without a userState.
        ''' </summary>
        Public Overloads Sub GetWebCollectionAsync()
            ' With Nothing as userState, the completed event cannot tell this call apart from
            ' other calls made without one.
            Me.GetWebCollectionAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' userState identifies this call in the completed event and is the key that CancelAsync
        ''' uses. Distinct values are needed to tell concurrent calls apart.
        ''' </summary>
        Public Overloads Sub GetWebCollectionAsync(ByVal userState As Object)
            ' The delegate is created once and reused, so repeated calls do not allocate a new
            ' callback.
            If (Me.GetWebCollectionOperationCompleted Is Nothing) Then
                ' AddressOf binds the callback to this instance, and that single delegate then
                ' serves every later GetWebCollectionAsync call.
                Me.GetWebCollectionOperationCompleted = AddressOf Me.OnGetWebCollectionOperationCompleted
            End If
            ' InvokeAsync returns before the response arrives. The cached delegate is invoked with
            ' InvokeCompletedEventArgs once the call completes, fails or is cancelled.
            Me.InvokeAsync("GetWebCollection", New Object(-1) {}, Me.GetWebCollectionOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the completion object typed as Object, because that is the SendOrPostCallback
        ''' signature.
        ''' </summary>
        Private Sub OnGetWebCollectionOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the result is dropped, including any error.
            If (Not (Me.GetWebCollectionCompletedEvent) Is Nothing) Then
                ' CType throws InvalidCastException if arg is anything other than
                ' InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed through unchanged. Handlers
                ' must check Error and Cancelled before reading the result.
                RaiseEvent GetWebCollectionCompleted(Me, New GetWebCollectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' webUrl is sent as an element of that name. Renaming the parameter changes the request
        ''' body.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWeb(ByVal webUrl As String) As System.Xml.XmlNode
            ' The order of values in the array must match the parameter order of the method,
            ' because they are serialized by position.
            Dim results() As Object = Me.Invoke("GetWeb", New Object() {webUrl})
            ' A Nothing element 0 passes through as Nothing; a non-node value makes the cast throw
            ' InvalidCastException.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Begin form of GetWeb. webUrl is packed into the argument array now, so later changes to
        ''' the caller's variable do not affect the request.
        ''' </summary>
        Public Function BeginGetWeb(ByVal webUrl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' This array must list the same values, in the same order, as GetWeb's Invoke call.
            Return Me.BeginInvoke("GetWeb", New Object() {webUrl}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Pass the IAsyncResult that BeginGetWeb returned on this same instance; any fault from
        ''' the call surfaces here.
        ''' </summary>
        Public Function EndGetWeb(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' Waits if the call has not completed, then returns the response values in order.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The return value sits at index 0, as in the synchronous form.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Starts GetWeb without a userState.
        ''' </summary>
        Public Overloads Sub GetWebAsync(ByVal webUrl As String)
            ' Forwards to the two-argument overload so both share one callback path.
            Me.GetWebAsync(webUrl, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based GetWeb. It returns immediately and reports through GetWebCompleted.
        ''' </summary>
        Public Overloads Sub GetWebAsync(ByVal webUrl As String, ByVal userState As Object)
            ' The first event-based GetWeb call creates the callback; later calls reuse it.
            If (Me.GetWebOperationCompleted Is Nothing) Then
                ' The delegate targets this instance's handler, so events are raised on this
                ' object.
                Me.GetWebOperationCompleted = AddressOf Me.OnGetWebOperationCompleted
            End If
            ' webUrl travels in the same single-element array used by the other two call styles.
            Me.InvokeAsync("GetWeb", New Object() {webUrl}, Me.GetWebOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This runs through the synchronization context captured when InvokeAsync was called, so
        ''' GetWebCompleted handlers run there too.
        ''' </summary>
        Private Sub OnGetWebOperationCompleted(ByVal arg As Object)
            ' GetWebCompletedEvent is the hidden delegate field that VB declares for the event; it
            ' is Nothing while no handler is attached.
            If (Not (Me.GetWebCompletedEvent) Is Nothing) Then
                ' The cast is needed because the callback receives the completion data as Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The GetWeb-specific argument type is built from the four values exactly as
                ' received.
                RaiseEvent GetWebCompleted(Me, New GetWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action URI and both namespaces must match the server's service description for this
        ''' operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListTemplates", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListTemplates() As System.Xml.XmlNode
            ' No parameters are sent, so the wrapper element in the request body is empty.
            Dim results() As Object = Me.Invoke("GetListTemplates", New Object(-1) {})
            ' The reply is cast to XmlNode; a Nothing element 0 yields Nothing.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Begin form with no operation arguments; only the callback and state are supplied.
        ''' </summary>
        Public Function BeginGetListTemplates(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The empty array must match the synchronous form, which also sends nothing.
            Return Me.BeginInvoke("GetListTemplates", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Must receive the IAsyncResult from BeginGetListTemplates on this instance.
        ''' </summary>
        Public Function EndGetListTemplates(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' Faults raised by the server are rethrown at this point.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Same cast and Nothing behaviour as GetListTemplates.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Starts the event-based call with no userState.
        ''' </summary>
        Public Overloads Sub GetListTemplatesAsync()
            ' Delegates to the overload that owns the callback setup.
            Me.GetListTemplatesAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form; completion is reported through GetListTemplatesCompleted.
        ''' </summary>
        Public Overloads Sub GetListTemplatesAsync(ByVal userState As Object)
            ' The callback is built once per instance and then reused.
            If (Me.GetListTemplatesOperationCompleted Is Nothing) Then
                ' Binds to OnGetListTemplatesOperationCompleted on this object.
                Me.GetListTemplatesOperationCompleted = AddressOf Me.OnGetListTemplatesOperationCompleted
            End If
            ' Returns at once; the callback runs when the call completes or is cancelled.
            Me.InvokeAsync("GetListTemplates", New Object(-1) {}, Me.GetListTemplatesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the base class's completion data into the GetListTemplatesCompleted event.
        ''' </summary>
        Private Sub OnGetListTemplatesOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the completion, including any error, is dropped here.
            If (Not (Me.GetListTemplatesCompletedEvent) Is Nothing) Then
                ' Casting fails with InvalidCastException if arg is not InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, error, cancellation and userState are passed through unchanged.
                RaiseEvent GetListTemplatesCompleted(Me, New GetListTemplatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Action URI and namespaces must match the service description exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetAllSubWebCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllSubWebCollection() As System.Xml.XmlNode
            ' No parameters; the operation name string must match this method's name for the base
            ' class to find its metadata.
            Dim results() As Object = Me.Invoke("GetAllSubWebCollection", New Object(-1) {})
            ' Cast to XmlNode; Nothing passes through as Nothing.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Starts the call and returns without waiting for the response.
        ''' </summary>
        Public Function BeginGetAllSubWebCollection(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same empty argument array as the synchronous form.
            Return Me.BeginInvoke("GetAllSubWebCollection", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Takes the IAsyncResult from BeginGetAllSubWebCollection on this instance.
        ''' </summary>
        Public Function EndGetAllSubWebCollection(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' Waits for completion if needed, then returns the values or rethrows the fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The response node is at index 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' No-userState convenience overload.
        ''' </summary>
        Public Overloads Sub GetAllSubWebCollectionAsync()
            ' Forwards with Nothing so the callback setup stays in one place.
            Me.GetAllSubWebCollectionAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form reporting through GetAllSubWebCollectionCompleted.
        ''' </summary>
        Public Overloads Sub GetAllSubWebCollectionAsync(ByVal userState As Object)
            ' Lazily creates the shared callback on first use.
            If (Me.GetAllSubWebCollectionOperationCompleted Is Nothing) Then
                ' The delegate calls back into this instance.
                Me.GetAllSubWebCollectionOperationCompleted = AddressOf Me.OnGetAllSubWebCollectionOperationCompleted
            End If
            ' Returns immediately; completion is posted through the captured context.
            Me.InvokeAsync("GetAllSubWebCollection", New Object(-1) {}, Me.GetAllSubWebCollectionOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handler for the base class's completion of GetAllSubWebCollection.
        ''' </summary>
        Private Sub OnGetAllSubWebCollectionOperationCompleted(ByVal arg As Object)
            ' Skips raising when no handler is attached, so no argument object is built then.
            If (Not (Me.GetAllSubWebCollectionCompletedEvent) Is Nothing) Then
                ' The base class always passes InvokeCompletedEventArgs to this callback type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' All four completion values reach handlers unchanged.
                RaiseEvent GetAllSubWebCollectionCompleted(Me, New GetAllSubWebCollectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The page URL is resolved on the server. The reply is a string, not an XmlNode.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/WebUrlFromPageUrl", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WebUrlFromPageUrl(ByVal pageUrl As String) As String
            ' pageUrl is the single value sent in the request.
            Dim results() As Object = Me.Invoke("WebUrlFromPageUrl", New Object() {pageUrl})
            ' CType to String returns Nothing when element 0 is Nothing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' pageUrl is captured into the argument array now, before the request is sent.
        ''' </summary>
        Public Function BeginWebUrlFromPageUrl(ByVal pageUrl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Argument order matches WebUrlFromPageUrl's synchronous call.
            Return Me.BeginInvoke("WebUrlFromPageUrl", New Object() {pageUrl}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Requires the IAsyncResult from BeginWebUrlFromPageUrl.
        ''' </summary>
        Public Function EndWebUrlFromPageUrl(ByVal asyncResult As System.IAsyncResult) As String
            ' Any server fault is rethrown here rather than in Begin.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the reply string at index 0.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the event-based call without a userState.
        ''' </summary>
        Public Overloads Sub WebUrlFromPageUrlAsync(ByVal pageUrl As String)
            ' Forwards to the overload that sets up the callback.
            Me.WebUrlFromPageUrlAsync(pageUrl, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form; completion is raised as WebUrlFromPageUrlCompleted.
        ''' </summary>
        Public Overloads Sub WebUrlFromPageUrlAsync(ByVal pageUrl As String, ByVal userState As Object)
            ' The callback is created on the first call only.
            If (Me.WebUrlFromPageUrlOperationCompleted Is Nothing) Then
                ' Bound to this instance's completion handler.
                Me.WebUrlFromPageUrlOperationCompleted = AddressOf Me.OnWebUrlFromPageUrlOperationCompleted
            End If
            ' pageUrl is sent in a one-element array, the same as in the other call styles.
            Me.InvokeAsync("WebUrlFromPageUrl", New Object() {pageUrl}, Me.WebUrlFromPageUrlOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the base class's completion data into WebUrlFromPageUrlCompleted.
        ''' </summary>
        Private Sub OnWebUrlFromPageUrlOperationCompleted(ByVal arg As Object)
            ' Nothing is raised if no handler has been added.
            If (Not (Me.WebUrlFromPageUrlCompletedEvent) Is Nothing) Then
                ' Cast from Object to the completion type the base class supplies.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The reply string stays inside Results; this handler does not unwrap it.
                RaiseEvent WebUrlFromPageUrlCompleted(Me, New WebUrlFromPageUrlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Action URI and namespaces must match the service description.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetContentTypes", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetContentTypes() As System.Xml.XmlNode
            ' The request body carries only the empty operation element.
            Dim results() As Object = Me.Invoke("GetContentTypes", New Object(-1) {})
            ' A Nothing element 0 gives Nothing; any other non-node value makes the cast throw.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Begin form with no operation arguments.
        ''' </summary>
        Public Function BeginGetContentTypes(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Returns as soon as the request is started.
            Return Me.BeginInvoke("GetContentTypes", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Must receive the IAsyncResult from BeginGetContentTypes on this instance.
        ''' </summary>
        Public Function EndGetContentTypes(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' Blocks until the call finishes if it has not, then rethrows any fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the node at index 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Starts GetContentTypesAsync without a userState.
        ''' </summary>
        Public Overloads Sub GetContentTypesAsync()
            ' Uses the shared overload so the callback is created in one place.
            Me.GetContentTypesAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form reporting through GetContentTypesCompleted.
        ''' </summary>
        Public Overloads Sub GetContentTypesAsync(ByVal userState As Object)
            ' Creates the shared callback once per instance.
            If (Me.GetContentTypesOperationCompleted Is Nothing) Then
                ' Binds it to OnGetContentTypesOperationCompleted.
                Me.GetContentTypesOperationCompleted = AddressOf Me.OnGetContentTypesOperationCompleted
            End If
            ' The empty array means no parameters are sent.
            Me.InvokeAsync("GetContentTypes", New Object(-1) {}, Me.GetContentTypesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetContentTypesCompleted from the base class's completion data.
        ''' </summary>
        Private Sub OnGetContentTypesOperationCompleted(ByVal arg As Object)
            ' No handler means no event and no argument object.
            If (Not (Me.GetContentTypesCompletedEvent) Is Nothing) Then
                ' arg arrives as Object and is cast to its actual completion type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Values are forwarded as received, with no unwrapping or checks.
                RaiseEvent GetContentTypesCompleted(Me, New GetContentTypesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' contentTypeId is sent as given, with no check or formatting on this side.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetContentType", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetContentType(ByVal contentTypeId As String) As System.Xml.XmlNode
            ' The id is the only value sent; its format is left entirely to the server.
            Dim results() As Object = Me.Invoke("GetContentType", New Object() {contentTypeId})
            ' Cast to XmlNode; Nothing passes through.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' contentTypeId is captured now; the request is sent asynchronously.
        ''' </summary>
        Public Function BeginGetContentType(ByVal contentTypeId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same one-element array as the synchronous form.
            Return Me.BeginInvoke("GetContentType", New Object() {contentTypeId}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Takes the IAsyncResult from BeginGetContentType on this instance.
        ''' </summary>
        Public Function EndGetContentType(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' Server faults surface here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the node at index 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Starts the event-based call without a userState.
        ''' </summary>
        Public Overloads Sub GetContentTypeAsync(ByVal contentTypeId As String)
            ' Forwards with Nothing as the userState.
            Me.GetContentTypeAsync(contentTypeId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form; reports through GetContentTypeCompleted.
        ''' </summary>
        Public Overloads Sub GetContentTypeAsync(ByVal contentTypeId As String, ByVal userState As Object)
            ' The callback is built on the first call and reused afterwards.
            If (Me.GetContentTypeOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.GetContentTypeOperationCompleted = AddressOf Me.OnGetContentTypeOperationCompleted
            End If
            ' contentTypeId travels in the same position as in the other call styles.
            Me.InvokeAsync("GetContentType", New Object() {contentTypeId}, Me.GetContentTypeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts completion data into GetContentTypeCompleted.
        ''' </summary>
        Private Sub OnGetContentTypeOperationCompleted(ByVal arg As Object)
            ' Dropped silently if no handler is attached.
            If (Not (Me.GetContentTypeCompletedEvent) Is Nothing) Then
                ' Cast from the Object passed to the callback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The four completion values are passed through unchanged.
                RaiseEvent GetContentTypeCompleted(Me, New GetContentTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The four values are sent in the order displayName, parentType, newFields,
        ''' contentTypeProperties. Reordering the parameters changes what the server receives. The
        ''' reply is returned as a string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CreateContentType", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateContentType(ByVal displayName As String, ByVal parentType As String, ByVal newFields As System.Xml.XmlNode, ByVal contentTypeProperties As System.Xml.XmlNode) As String
            ' newFields and contentTypeProperties are serialized as XML fragments inside their own
            ' elements.
            Dim results() As Object = Me.Invoke("CreateContentType", New Object() {displayName, parentType, newFields, contentTypeProperties})
            ' The reply string is at index 0; CType gives Nothing for a Nothing element.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' All four values are captured into the array before the request starts.
        ''' </summary>
        Public Function BeginCreateContentType(ByVal displayName As String, ByVal parentType As String, ByVal newFields As System.Xml.XmlNode, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The array order must match CreateContentType's Invoke call exactly.
            Return Me.BeginInvoke("CreateContentType", New Object() {displayName, parentType, newFields, contentTypeProperties}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Requires the IAsyncResult from BeginCreateContentType.
        ''' </summary>
        Public Function EndCreateContentType(ByVal asyncResult As System.IAsyncResult) As String
            ' Rethrows any server fault from the create call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the string reply.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Four-argument overload without userState.
        ''' </summary>
        Public Overloads Sub CreateContentTypeAsync(ByVal displayName As String, ByVal parentType As String, ByVal newFields As System.Xml.XmlNode, ByVal contentTypeProperties As System.Xml.XmlNode)
            ' Forwards all four values, in order, plus Nothing.
            Me.CreateContentTypeAsync(displayName, parentType, newFields, contentTypeProperties, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based create; completion comes through CreateContentTypeCompleted.
        ''' </summary>
        Public Overloads Sub CreateContentTypeAsync(ByVal displayName As String, ByVal parentType As String, ByVal newFields As System.Xml.XmlNode, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal userState As Object)
            ' Lazily creates the shared callback.
            If (Me.CreateContentTypeOperationCompleted Is Nothing) Then
                ' Binds to OnCreateContentTypeOperationCompleted.
                Me.CreateContentTypeOperationCompleted = AddressOf Me.OnCreateContentTypeOperationCompleted
            End If
            ' Argument positions match the synchronous and Begin forms.
            Me.InvokeAsync("CreateContentType", New Object() {displayName, parentType, newFields, contentTypeProperties}, Me.CreateContentTypeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CreateContentTypeCompleted from the completion data.
        ''' </summary>
        Private Sub OnCreateContentTypeOperationCompleted(ByVal arg As Object)
            ' With no handler, the outcome of the create is not reported anywhere.
            If (Not (Me.CreateContentTypeCompletedEvent) Is Nothing) Then
                ' Cast from Object to the base completion type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The string reply remains in Results for the event argument type.
                RaiseEvent CreateContentTypeCompleted(Me, New CreateContentTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The three field sets (new, update, delete) travel in one request, in this order after
        ''' the id and properties.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateContentType", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateContentType(ByVal contentTypeId As String, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode) As System.Xml.XmlNode
            ' Positions in this array follow the parameter list exactly. Swapping newFields and
            ' updateFields would send each set under the other's element.
            Dim results() As Object = Me.Invoke("UpdateContentType", New Object() {contentTypeId, contentTypeProperties, newFields, updateFields, deleteFields})
            ' Returns the reply node at index 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' All five values are captured into the array when Begin is called.
        ''' </summary>
        Public Function BeginUpdateContentType(ByVal contentTypeId As String, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Positions must match UpdateContentType's Invoke call: id, properties, new, update,
            ' delete.
            Return Me.BeginInvoke("UpdateContentType", New Object() {contentTypeId, contentTypeProperties, newFields, updateFields, deleteFields}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Takes the IAsyncResult from BeginUpdateContentType.
        ''' </summary>
        Public Function EndUpdateContentType(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' Waits if needed and rethrows faults.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast to XmlNode with Nothing passing through.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Five-argument overload without userState.
        ''' </summary>
        Public Overloads Sub UpdateContentTypeAsync(ByVal contentTypeId As String, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode)
            ' Forwards the five values in the same order, plus Nothing.
            Me.UpdateContentTypeAsync(contentTypeId, contentTypeProperties, newFields, updateFields, deleteFields, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based update, reported through UpdateContentTypeCompleted.
        ''' </summary>
        Public Overloads Sub UpdateContentTypeAsync(ByVal contentTypeId As String, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal userState As Object)
            ' The callback is created once per instance.
            If (Me.UpdateContentTypeOperationCompleted Is Nothing) Then
                ' Bound to this instance's handler.
                Me.UpdateContentTypeOperationCompleted = AddressOf Me.OnUpdateContentTypeOperationCompleted
            End If
            ' Same five-position array as the other call styles.
            Me.InvokeAsync("UpdateContentType", New Object() {contentTypeId, contentTypeProperties, newFields, updateFields, deleteFields}, Me.UpdateContentTypeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts completion data into UpdateContentTypeCompleted.
        ''' </summary>
        Private Sub OnUpdateContentTypeOperationCompleted(ByVal arg As Object)
            ' Skipped when no handler is attached.
            If (Not (Me.UpdateContentTypeCompletedEvent) Is Nothing) Then
                ' Cast from Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The completion values are passed through unchanged.
                RaiseEvent UpdateContentTypeCompleted(Me, New UpdateContentTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The reply is an XmlNode, not a success flag. Callers read the outcome from its content.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteContentType", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteContentType(ByVal contentTypeId As String) As System.Xml.XmlNode
            ' Only the id is sent.
            Dim results() As Object = Me.Invoke("DeleteContentType", New Object() {contentTypeId})
            ' Cast to XmlNode; Nothing passes through.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Begin form; the id is captured now.
        ''' </summary>
        Public Function BeginDeleteContentType(ByVal contentTypeId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' One-element array matching the synchronous call.
            Return Me.BeginInvoke("DeleteContentType", New Object() {contentTypeId}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Requires the IAsyncResult from BeginDeleteContentType.
        ''' </summary>
        Public Function EndDeleteContentType(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' A delete that the server rejects with a fault rethrows here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the reply node.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Starts the delete without a userState.
        ''' </summary>
        Public Overloads Sub DeleteContentTypeAsync(ByVal contentTypeId As String)
            ' Forwards with Nothing.
            Me.DeleteContentTypeAsync(contentTypeId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based delete reporting through DeleteContentTypeCompleted.
        ''' </summary>
        Public Overloads Sub DeleteContentTypeAsync(ByVal contentTypeId As String, ByVal userState As Object)
            ' Creates the callback on first use.
            If (Me.DeleteContentTypeOperationCompleted Is Nothing) Then
                ' Bound to OnDeleteContentTypeOperationCompleted.
                Me.DeleteContentTypeOperationCompleted = AddressOf Me.OnDeleteContentTypeOperationCompleted
            End If
            ' The id is sent as the single argument.
            Me.InvokeAsync("DeleteContentType", New Object() {contentTypeId}, Me.DeleteContentTypeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises DeleteContentTypeCompleted.
        ''' </summary>
        Private Sub OnDeleteContentTypeOperationCompleted(ByVal arg As Object)
            ' No handler means the delete's outcome is dropped.
            If (Not (Me.DeleteContentTypeCompletedEvent) Is Nothing) Then
                ' Cast from Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Values are forwarded as received.
                RaiseEvent DeleteContentTypeCompleted(Me, New DeleteContentTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' newDocument is sent as an XML fragment for the given content type id.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateContentTypeXmlDocument", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateContentTypeXmlDocument(ByVal contentTypeId As String, ByVal newDocument As System.Xml.XmlNode) As System.Xml.XmlNode
            ' The id comes first and the document node second; swapping them would send each under
            ' the other's element.
            Dim results() As Object = Me.Invoke("UpdateContentTypeXmlDocument", New Object() {contentTypeId, newDocument})
            ' Returns the node at index 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Both values are captured when Begin is called.
        ''' </summary>
        Public Function BeginUpdateContentTypeXmlDocument(ByVal contentTypeId As String, ByVal newDocument As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Array order matches the synchronous form.
            Return Me.BeginInvoke("UpdateContentTypeXmlDocument", New Object() {contentTypeId, newDocument}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Takes the IAsyncResult from BeginUpdateContentTypeXmlDocument.
        ''' </summary>
        Public Function EndUpdateContentTypeXmlDocument(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' Faults surface here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast to XmlNode.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Overload without userState.
        ''' </summary>
        Public Overloads Sub UpdateContentTypeXmlDocumentAsync(ByVal contentTypeId As String, ByVal newDocument As System.Xml.XmlNode)
            ' Forwards both values plus Nothing.
            Me.UpdateContentTypeXmlDocumentAsync(contentTypeId, newDocument, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form reporting through UpdateContentTypeXmlDocumentCompleted.
        ''' </summary>
        Public Overloads Sub UpdateContentTypeXmlDocumentAsync(ByVal contentTypeId As String, ByVal newDocument As System.Xml.XmlNode, ByVal userState As Object)
            ' The callback is built once.
            If (Me.UpdateContentTypeXmlDocumentOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.UpdateContentTypeXmlDocumentOperationCompleted = AddressOf Me.OnUpdateContentTypeXmlDocumentOperationCompleted
            End If
            ' Same two-position array as the other forms.
            Me.InvokeAsync("UpdateContentTypeXmlDocument", New Object() {contentTypeId, newDocument}, Me.UpdateContentTypeXmlDocumentOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts completion data into UpdateContentTypeXmlDocumentCompleted.
        ''' </summary>
        Private Sub OnUpdateContentTypeXmlDocumentOperationCompleted(ByVal arg As Object)
            ' Skipped when no handler is attached.
            If (Not (Me.UpdateContentTypeXmlDocumentCompletedEvent) Is Nothing) Then
                ' Cast from Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passed through unchanged.
                RaiseEvent UpdateContentTypeXmlDocumentCompleted(Me, New UpdateContentTypeXmlDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The document is identified by documentUri together with the content type id.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/RemoveContentTypeXmlDocument", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RemoveContentTypeXmlDocument(ByVal contentTypeId As String, ByVal documentUri As String) As System.Xml.XmlNode
            ' The id is sent first and documentUri second, both as plain strings.
            Dim results() As Object = Me.Invoke("RemoveContentTypeXmlDocument", New Object() {contentTypeId, documentUri})
            ' Returns the reply node.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Both strings are captured into the array at Begin time.
        ''' </summary>
        Public Function BeginRemoveContentTypeXmlDocument(ByVal contentTypeId As String, ByVal documentUri As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Order matches the synchronous call.
            Return Me.BeginInvoke("RemoveContentTypeXmlDocument", New Object() {contentTypeId, documentUri}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Requires the IAsyncResult from BeginRemoveContentTypeXmlDocument.
        ''' </summary>
        Public Function EndRemoveContentTypeXmlDocument(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' Rethrows any fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast to XmlNode.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Overload without userState.
        ''' </summary>
        Public Overloads Sub RemoveContentTypeXmlDocumentAsync(ByVal contentTypeId As String, ByVal documentUri As String)
            ' Forwards with Nothing.
            Me.RemoveContentTypeXmlDocumentAsync(contentTypeId, documentUri, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based removal reporting through RemoveContentTypeXmlDocumentCompleted.
        ''' </summary>
        Public Overloads Sub RemoveContentTypeXmlDocumentAsync(ByVal contentTypeId As String, ByVal documentUri As String, ByVal userState As Object)
            ' The callback is created on first use.
            If (Me.RemoveContentTypeXmlDocumentOperationCompleted Is Nothing) Then
                ' Bound to this instance's handler.
                Me.RemoveContentTypeXmlDocumentOperationCompleted = AddressOf Me.OnRemoveContentTypeXmlDocumentOperationCompleted
            End If
            ' Same argument order as the other forms.
            Me.InvokeAsync("RemoveContentTypeXmlDocument", New Object() {contentTypeId, documentUri}, Me.RemoveContentTypeXmlDocumentOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises RemoveContentTypeXmlDocumentCompleted.
        ''' </summary>
        Private Sub OnRemoveContentTypeXmlDocumentOperationCompleted(ByVal arg As Object)
            ' No handler, no event.
            If (Not (Me.RemoveContentTypeXmlDocumentCompletedEvent) Is Nothing) Then
                ' Cast from Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwarded unchanged.
                RaiseEvent RemoveContentTypeXmlDocumentCompleted(Me, New RemoveContentTypeXmlDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Action URI and namespaces must match the service description.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetColumns", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetColumns() As System.Xml.XmlNode
            ' No parameters are sent.
            Dim results() As Object = Me.Invoke("GetColumns", New Object(-1) {})
            ' Returns the node at index 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Begin form with no operation arguments.
        ''' </summary>
        Public Function BeginGetColumns(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the request and returns at once.
            Return Me.BeginInvoke("GetColumns", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Takes the IAsyncResult from BeginGetColumns.
        ''' </summary>
        Public Function EndGetColumns(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' Faults surface here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast to XmlNode.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Overload without userState.
        ''' </summary>
        Public Overloads Sub GetColumnsAsync()
            ' Forwards with Nothing.
            Me.GetColumnsAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form reporting through GetColumnsCompleted.
        ''' </summary>
        Public Overloads Sub GetColumnsAsync(ByVal userState As Object)
            ' The callback is created once.
            If (Me.GetColumnsOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.GetColumnsOperationCompleted = AddressOf Me.OnGetColumnsOperationCompleted
            End If
            ' Empty argument array, as in the other forms.
            Me.InvokeAsync("GetColumns", New Object(-1) {}, Me.GetColumnsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts completion data into GetColumnsCompleted.
        ''' </summary>
        Private Sub OnGetColumnsOperationCompleted(ByVal arg As Object)
            ' Skipped without a handler.
            If (Not (Me.GetColumnsCompletedEvent) Is Nothing) Then
                ' Cast from Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passed through unchanged.
                RaiseEvent GetColumnsCompleted(Me, New GetColumnsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This is the column counterpart of UpdateContentType, sent as new, update and delete sets
        ''' in that order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateColumns", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateColumns(ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode) As System.Xml.XmlNode
            ' All three sets go in one request; a Nothing set is handed to the serializer as it
            ' is.
            Dim results() As Object = Me.Invoke("UpdateColumns", New Object() {newFields, updateFields, deleteFields})
            ' Returns the reply node.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' The three sets are captured into the array when Begin is called.
        ''' </summary>
        Public Function BeginUpdateColumns(ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Order must stay new, update, delete to match UpdateColumns.
            Return Me.BeginInvoke("UpdateColumns", New Object() {newFields, updateFields, deleteFields}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Requires the IAsyncResult from BeginUpdateColumns.
        ''' </summary>
        Public Function EndUpdateColumns(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' Rethrows faults from the server.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast to XmlNode.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Overload without userState.
        ''' </summary>
        Public Overloads Sub UpdateColumnsAsync(ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode)
            ' Forwards the three sets in order, plus Nothing.
            Me.UpdateColumnsAsync(newFields, updateFields, deleteFields, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form reporting through UpdateColumnsCompleted.
        ''' </summary>
        Public Overloads Sub UpdateColumnsAsync(ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal userState As Object)
            ' The callback is created on first use.
            If (Me.UpdateColumnsOperationCompleted Is Nothing) Then
                ' Bound to OnUpdateColumnsOperationCompleted.
                Me.UpdateColumnsOperationCompleted = AddressOf Me.OnUpdateColumnsOperationCompleted
            End If
            ' Same three-position array as the other forms.
            Me.InvokeAsync("UpdateColumns", New Object() {newFields, updateFields, deleteFields}, Me.UpdateColumnsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises UpdateColumnsCompleted.
        ''' </summary>
        Private Sub OnUpdateColumnsOperationCompleted(ByVal arg As Object)
            ' Skipped when no handler is attached.
            If (Not (Me.UpdateColumnsCompletedEvent) Is Nothing) Then
                ' Cast from Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Values are forwarded as received.
                RaiseEvent UpdateColumnsCompleted(Me, New UpdateColumnsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The reply is converted to the CustomizedPageStatus enumeration, so a value outside its
        ''' members cannot be expressed by name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetCustomizedPageStatus", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCustomizedPageStatus(ByVal fileUrl As String) As CustomizedPageStatus
            ' fileUrl is the only value sent.
            Dim results() As Object = Me.Invoke("GetCustomizedPageStatus", New Object() {fileUrl})
            ' CType unboxes the deserialized value into the enumeration.
            Return CType(results(0),CustomizedPageStatus)
        End Function
        
        ''' <summary>
        ''' fileUrl is captured now; the request runs asynchronously.
        ''' </summary>
        Public Function BeginGetCustomizedPageStatus(ByVal fileUrl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' One-element array matching the synchronous form.
            Return Me.BeginInvoke("GetCustomizedPageStatus", New Object() {fileUrl}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Requires the IAsyncResult from BeginGetCustomizedPageStatus.
        ''' </summary>
        Public Function EndGetCustomizedPageStatus(ByVal asyncResult As System.IAsyncResult) As CustomizedPageStatus
            ' Faults surface here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The same enumeration cast as the synchronous form.
            Return CType(results(0),CustomizedPageStatus)
        End Function
        
        ''' <summary>
        ''' Overload without userState.
        ''' </summary>
        Public Overloads Sub GetCustomizedPageStatusAsync(ByVal fileUrl As String)
            ' Forwards with Nothing.
            Me.GetCustomizedPageStatusAsync(fileUrl, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form reporting through GetCustomizedPageStatusCompleted.
        ''' </summary>
        Public Overloads Sub GetCustomizedPageStatusAsync(ByVal fileUrl As String, ByVal userState As Object)
            ' The callback is created once per instance.
            If (Me.GetCustomizedPageStatusOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.GetCustomizedPageStatusOperationCompleted = AddressOf Me.OnGetCustomizedPageStatusOperationCompleted
            End If
            ' fileUrl sits in the same single position as in the other forms.
            Me.InvokeAsync("GetCustomizedPageStatus", New Object() {fileUrl}, Me.GetCustomizedPageStatusOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts completion data into GetCustomizedPageStatusCompleted.
        ''' </summary>
        Private Sub OnGetCustomizedPageStatusOperationCompleted(ByVal arg As Object)
            ' No handler, no event.
            If (Not (Me.GetCustomizedPageStatusCompletedEvent) Is Nothing) Then
                ' Cast from Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The enumeration value stays boxed inside Results.
                RaiseEvent GetCustomizedPageStatusCompleted(Me, New GetCustomizedPageStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation returns no value. Success is the absence of an exception.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/RevertFileContentStream", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub RevertFileContentStream(ByVal fileUrl As String)
            ' The result array from Invoke is ignored because the operation has no return value.
            Me.Invoke("RevertFileContentStream", New Object() {fileUrl})
        End Sub
        
        ''' <summary>
        ''' Begin form of a call that returns nothing; the caller still needs the IAsyncResult for
        ''' End.
        ''' </summary>
        Public Function BeginRevertFileContentStream(ByVal fileUrl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' fileUrl is captured into the array now.
            Return Me.BeginInvoke("RevertFileContentStream", New Object() {fileUrl}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' End is still required, because it is where a fault from the call is rethrown.
        ''' </summary>
        Public Sub EndRevertFileContentStream(ByVal asyncResult As System.IAsyncResult)
            ' The returned array is discarded; only a rethrown fault matters.
            Me.EndInvoke(asyncResult)
        End Sub
        
        ''' <summary>
        ''' Overload without userState.
        ''' </summary>
        Public Overloads Sub RevertFileContentStreamAsync(ByVal fileUrl As String)
            ' Forwards with Nothing.
            Me.RevertFileContentStreamAsync(fileUrl, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form reporting through RevertFileContentStreamCompleted.
        ''' </summary>
        Public Overloads Sub RevertFileContentStreamAsync(ByVal fileUrl As String, ByVal userState As Object)
            ' The callback is created on first use.
            If (Me.RevertFileContentStreamOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.RevertFileContentStreamOperationCompleted = AddressOf Me.OnRevertFileContentStreamOperationCompleted
            End If
            ' Same one-element array as the other forms.
            Me.InvokeAsync("RevertFileContentStream", New Object() {fileUrl}, Me.RevertFileContentStreamOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises RevertFileContentStreamCompleted.
        ''' </summary>
        Private Sub OnRevertFileContentStreamOperationCompleted(ByVal arg As Object)
            ' Skipped when no handler is attached, which also hides any error.
            If (Not (Me.RevertFileContentStreamCompletedEvent) Is Nothing) Then
                ' Cast from Object; its Results are not used by this handler.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The completion is reported with plain AsyncCompletedEventArgs, since there is no
                ' result to carry.
                RaiseEvent RevertFileContentStreamCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes no file argument and acts on every customized file the server holds for the site.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/RevertAllFileContentStreams", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub RevertAllFileContentStreams()
            ' No arguments and no return value; the result array is discarded.
            Me.Invoke("RevertAllFileContentStreams", New Object(-1) {})
        End Sub
        
        ''' <summary>
        ''' Begin form with no operation arguments.
        ''' </summary>
        Public Function BeginRevertAllFileContentStreams(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Returns as soon as the request is started.
            Return Me.BeginInvoke("RevertAllFileContentStreams", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Still needed so that any fault from the revert is observed.
        ''' </summary>
        Public Sub EndRevertAllFileContentStreams(ByVal asyncResult As System.IAsyncResult)
            ' The array returned by EndInvoke is ignored.
            Me.EndInvoke(asyncResult)
        End Sub
        
        ''' <summary>
        ''' Overload without userState.
        ''' </summary>
        Public Overloads Sub RevertAllFileContentStreamsAsync()
            ' Forwards with Nothing.
            Me.RevertAllFileContentStreamsAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form reporting through RevertAllFileContentStreamsCompleted.
        ''' </summary>
        Public Overloads Sub RevertAllFileContentStreamsAsync(ByVal userState As Object)
            ' The callback is created once.
            If (Me.RevertAllFileContentStreamsOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.RevertAllFileContentStreamsOperationCompleted = AddressOf Me.OnRevertAllFileContentStreamsOperationCompleted
            End If
            ' Sends an empty argument array.
            Me.InvokeAsync("RevertAllFileContentStreams", New Object(-1) {}, Me.RevertAllFileContentStreamsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises RevertAllFileContentStreamsCompleted.
        ''' </summary>
        Private Sub OnRevertAllFileContentStreamsOperationCompleted(ByVal arg As Object)
            ' Skipped without a handler.
            If (Not (Me.RevertAllFileContentStreamsCompletedEvent) Is Nothing) Then
                ' Cast from Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As with the single-file revert, only Error, Cancelled and UserState are
                ' reported.
                RaiseEvent RevertAllFileContentStreamsCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' cssFile is sent as given, with no path check on this side.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CustomizeCss", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub CustomizeCss(ByVal cssFile As String)
            ' No return value; any server fault surfaces as an exception from Invoke.
            Me.Invoke("CustomizeCss", New Object() {cssFile})
        End Sub
        
        ''' <summary>
        ''' Begin form; cssFile is captured now.
        ''' </summary>
        Public Function BeginCustomizeCss(ByVal cssFile As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' One-element array matching CustomizeCss.
            Return Me.BeginInvoke("CustomizeCss", New Object() {cssFile}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Needed to observe a fault, since there is no result.
        ''' </summary>
        Public Sub EndCustomizeCss(ByVal asyncResult As System.IAsyncResult)
            ' The returned array is discarded.
            Me.EndInvoke(asyncResult)
        End Sub
        
        ''' <summary>
        ''' Overload without userState.
        ''' </summary>
        Public Overloads Sub CustomizeCssAsync(ByVal cssFile As String)
            ' Forwards with Nothing.
            Me.CustomizeCssAsync(cssFile, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form reporting through CustomizeCssCompleted.
        ''' </summary>
        Public Overloads Sub CustomizeCssAsync(ByVal cssFile As String, ByVal userState As Object)
            ' The callback is created once per instance.
            If (Me.CustomizeCssOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.CustomizeCssOperationCompleted = AddressOf Me.OnCustomizeCssOperationCompleted
            End If
            ' Same argument array as the other forms.
            Me.InvokeAsync("CustomizeCss", New Object() {cssFile}, Me.CustomizeCssOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CustomizeCssCompleted.
        ''' </summary>
        Private Sub OnCustomizeCssOperationCompleted(ByVal arg As Object)
            ' Skipped when no handler is attached.
            If (Not (Me.CustomizeCssCompletedEvent) Is Nothing) Then
                ' Cast from Object; Results are not used.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only the error, the cancellation flag and the userState are reported.
                RaiseEvent CustomizeCssCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This is the reverse of CustomizeCss, and it also returns no value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/RevertCss", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub RevertCss(ByVal cssFile As String)
            ' cssFile is sent as given; any fault comes back as an exception.
            Me.Invoke("RevertCss", New Object() {cssFile})
        End Sub
        
        ''' <summary>
        ''' Begin form; cssFile is captured into the array now.
        ''' </summary>
        Public Function BeginRevertCss(ByVal cssFile As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Matches the synchronous argument order.
            Return Me.BeginInvoke("RevertCss", New Object() {cssFile}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Needed to observe a fault from the revert.
        ''' </summary>
        Public Sub EndRevertCss(ByVal asyncResult As System.IAsyncResult)
            ' The returned array is ignored.
            Me.EndInvoke(asyncResult)
        End Sub
        
        ''' <summary>
        ''' Overload without userState.
        ''' </summary>
        Public Overloads Sub RevertCssAsync(ByVal cssFile As String)
            ' Forwards with Nothing.
            Me.RevertCssAsync(cssFile, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form reporting through RevertCssCompleted.
        ''' </summary>
        Public Overloads Sub RevertCssAsync(ByVal cssFile As String, ByVal userState As Object)
            ' The callback is created on first use.
            If (Me.RevertCssOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.RevertCssOperationCompleted = AddressOf Me.OnRevertCssOperationCompleted
            End If
            ' Same one-element array as the other forms.
            Me.InvokeAsync("RevertCss", New Object() {cssFile}, Me.RevertCssOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises RevertCssCompleted.
        ''' </summary>
        Private Sub OnRevertCssOperationCompleted(ByVal arg As Object)
            ' No handler, no event.
            If (Not (Me.RevertCssCompletedEvent) Is Nothing) Then
                ' Cast from Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' No result is carried, only the error, cancellation flag and userState.
                RaiseEvent RevertCssCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The features are returned as a single string, not an XmlNode.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetActivatedFeatures", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetActivatedFeatures() As String
            ' No parameters are sent.
            Dim results() As Object = Me.Invoke("GetActivatedFeatures", New Object(-1) {})
            ' CType to String returns Nothing for a Nothing element.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Begin form with no operation arguments.
        ''' </summary>
        Public Function BeginGetActivatedFeatures(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Returns at once after starting the request.
            Return Me.BeginInvoke("GetActivatedFeatures", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Requires the IAsyncResult from BeginGetActivatedFeatures.
        ''' </summary>
        Public Function EndGetActivatedFeatures(ByVal asyncResult As System.IAsyncResult) As String
            ' Faults surface here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the string at index 0.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Overload without userState.
        ''' </summary>
        Public Overloads Sub GetActivatedFeaturesAsync()
            ' Forwards with Nothing.
            Me.GetActivatedFeaturesAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form reporting through GetActivatedFeaturesCompleted.
        ''' </summary>
        Public Overloads Sub GetActivatedFeaturesAsync(ByVal userState As Object)
            ' The callback is created once.
            If (Me.GetActivatedFeaturesOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.GetActivatedFeaturesOperationCompleted = AddressOf Me.OnGetActivatedFeaturesOperationCompleted
            End If
            ' Sends an empty argument array.
            Me.InvokeAsync("GetActivatedFeatures", New Object(-1) {}, Me.GetActivatedFeaturesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetActivatedFeaturesCompleted.
        ''' </summary>
        Private Sub OnGetActivatedFeaturesOperationCompleted(ByVal arg As Object)
            ' Skipped when no handler is attached.
            If (Not (Me.GetActivatedFeaturesCompletedEvent) Is Nothing) Then
                ' Cast from Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The string reply stays inside Results.
                RaiseEvent GetActivatedFeaturesCompleted(Me, New GetActivatedFeaturesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This cancels only a pending ...Async call started with the same userState. Begin/End and
        ''' synchronous calls are unaffected. A cancelled call still raises its completed event,
        ''' with Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards the userState unchanged; a call through a base-class reference reaches the
            ' same base method, so this wrapper changes no behaviour.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing URL is treated as not local, so the constructor and the Url setter never
            ' build a Uri from Nothing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Returning False makes a missing URL count as remote. In the Url setter this
                ' keeps the first check from passing while no URL has been set.
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed string. That
            ' exception propagates out of the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both conditions are required. A localhost URL on the default HTTP port does not
            ' qualify.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Reached for any other host, and for localhost on a port below 1024.
            Return false
        End Function
    End Class
    
End Namespace
