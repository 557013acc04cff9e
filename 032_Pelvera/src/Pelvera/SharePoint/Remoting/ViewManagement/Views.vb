' Views is a SOAP client proxy for a remote view-management web service. Each of its eight
' operations comes in three forms: a blocking call through Invoke, a Begin/End pair through
' BeginInvoke and EndInvoke, and an event form whose Async method hands a cached
' SendOrPostCallback to InvokeAsync and raises a matching Completed event. Every request of any
' form passes through GetWebRequest, which adds a forms-auth header taken from a write-only flag
' set through the IHttpWebRequestConfiguration interface. The constructor reads the endpoint from
' application settings. The shadowed Url and UseDefaultCredentials members then share one flag, so
' default credentials turned on for a localhost address are turned off again on a move elsewhere,
' unless the caller chose credentials itself.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml

Namespace Pelvera.SharePoint.Remoting.ViewManagement
    
    ''' <summary>
    ''' This is the client for the views web service. The namespace and SOAP action URIs in these
    ''' attributes go out on the wire and must match the server's binding.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ViewsSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class Views
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements RequestManagement.IHttpWebRequestConfiguration
        
        ''' <summary>
        ''' This defaults to False, so "f" is sent until the property is set.
        ''' </summary>
        Private includeFormsAuthAcceptedHeaderValue As Boolean
        
        ''' <summary>
        ''' Each operation has one callback, created on its first async call and reused afterwards.
        ''' </summary>
        Private GetViewOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The remaining seven callback fields follow the GetView pattern: each is assigned and
        ''' read only in its own Async method with a userState, and points at the matching
        ''' On...OperationCompleted method.
        ''' </summary>
        Private GetViewHtmlOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteViewOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AddViewOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetViewCollectionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateViewOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateViewHtmlOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' UpdateViewHtml2 has its own callback even though it shares most arguments with
        ''' UpdateViewHtml, because each callback raises only its own event.
        ''' </summary>
        Private UpdateViewHtml2OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is True once the caller has chosen credentials, or when the starting address was
        ''' not local. While it is False, the Url setter may switch off default credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' This runs once for every outgoing request, synchronous or asynchronous, so each request
        ''' carries exactly one X-FORMS_BASED_AUTH_ACCEPTED header. The value "t" is sent when the
        ''' flag is True and "f" otherwise, including before IncludeFormsAuthAcceptedHeader has ever
        ''' been set.
        ''' </summary>
        Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            ' The variable is declared before the Try and starts as Nothing so the Catch block can
            ' tell whether the base call produced a request at all.
            Dim Webrequest As System.Net.WebRequest = Nothing
            Try
                ' The base implementation creates the request object for uri, so the header can
                ' only be added after this line has succeeded.
                Webrequest = MyBase.GetWebRequest(uri)
                ' Example: after IncludeFormsAuthAcceptedHeader is set to True, a GetView call
                ' sends the header with value t; after it is set back to False, the next call
                ' sends f.
                If Me.includeFormsAuthAcceptedHeaderValue Then
                    Webrequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "t")
                Else
                    ' The header is added in both branches, so the server always receives an
                    ' explicit answer instead of having to treat a missing header as one.
                    Webrequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f")
                End If
            Catch ex As Exception
                ' Any failure is logged. If only adding the header failed, the request goes out
                ' without it. If the base call failed, the exception is rethrown.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ViewRequest.SoapExtension", "GetWebRequest", "Failed to add header:" & ex.Message)
                ' Throw with no operand rethrows the caught exception with its original stack
                ' trace, after the log entry above has been written.
                If Webrequest Is Nothing Then Throw
            End Try
            ' If only Headers.Add failed, this returns a request without the header rather than
            ' failing the SOAP call.
            Return Webrequest
        End Function
        
        ''' <summary>
        ''' The property is write-only. A new value applies to requests created after it is set, not
        ''' to one already under way.
        ''' </summary>
        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean Implements RequestManagement.IHttpWebRequestConfiguration.IncludeFormsAuthAcceptedHeader
            Set(ByVal Value As Boolean)
                ' Only the field changes here. Nothing is sent and no request is rebuilt;
                ' GetWebRequest reads the field each time it creates a request.
                Me.includeFormsAuthAcceptedHeaderValue = Value
            End Set
        End Property
        
        ''' <summary>
        ''' The endpoint comes from application settings. A local address turns on default
        ''' credentials but leaves the flag False, so a later move to a remote address can turn them
        ''' off again. Any other address sets the flag True, so the Url setter never touches
        ''' credentials.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs first so that the protocol object exists before Url and
            ' credentials are assigned on it.
            MyBase.New()
            ' This assignment goes through the shadowing Url setter below, so that setter's
            ' credential check also runs for the address taken from the settings.
            Me.Url = Global.My.MySettings.Default.Pelvera_Office_SharePoint_Remoting_ViewManagement_Views
            ' Example: a settings address with host localhost and port 8080 counts as local, so
            ' default credentials are turned on. An address on any other host does not count as
            ' local.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowing setter, which sets
                ' useDefaultCredentialsSetExplicitly to True. The next line resets it to False, so
                ' these two lines must stay in this order.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' This uses Shadows, not Overrides, so the credential check runs only when Url is set
        ''' through a Views reference. Setting it through a SoapHttpClientProtocol reference skips
        ''' the check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reading the address applies no check; only the setter looks at credentials.
                Return MyBase.Url
            End Get
            Set
                ' The three conditions are joined with AndAlso and checked left to right. If the
                ' current address is not local, neither the flag nor the new value is examined.
                ' Example: current host localhost on port 8080, flag False, new address on another
                ' host: default credentials are switched off. Moving from localhost:8080 to
                ' localhost:9090 leaves them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property directly so the flag stays False. Going
                    ' through the shadowing setter would mark the choice as explicit and block
                    ' later switches.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new address is stored only after the check, because the check compares it
                ' with the old address still held in MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is shadowed for the same reason as Url. Any set through this class counts as an
        ''' explicit choice, even one that repeats the current value.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' This returns the base value, which may have been set by the constructor or the
                ' Url setter without marking the choice as explicit.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Setting False counts too. A caller who turns default credentials off on a
                ' localhost address therefore keeps them off, and later Url changes no longer
                ' touch them.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' These events are raised only for calls started through the Async methods, never for
        ''' Begin and End calls.
        ''' </summary>
        Public Event GetViewCompleted As GetViewCompletedEventHandler
        
        Public Event GetViewHtmlCompleted As GetViewHtmlCompletedEventHandler
        
        ''' <summary>
        ''' OnDeleteViewOperationCompleted raises this event with a plain AsyncCompletedEventArgs,
        ''' so its handlers get error, cancellation and state but no result.
        ''' </summary>
        Public Event DeleteViewCompleted As DeleteViewCompletedEventHandler
        
        Public Event AddViewCompleted As AddViewCompletedEventHandler
        
        Public Event GetViewCollectionCompleted As GetViewCollectionCompletedEventHandler
        
        Public Event UpdateViewCompleted As UpdateViewCompletedEventHandler
        
        Public Event UpdateViewHtmlCompleted As UpdateViewHtmlCompletedEventHandler
        
        ''' <summary>
        ''' Handlers run through the synchronization context captured when the Async call started,
        ''' so a handler that blocks holds up that context's thread.
        ''' </summary>
        Public Event UpdateViewHtml2Completed As UpdateViewHtml2CompletedEventHandler
        
        ''' <summary>
        ''' The first argument is the SOAP action sent with the request. With Literal use and
        ''' Wrapped style, the parameters go out as child elements, named after the parameters, of
        ''' one wrapper element in the given namespace, and the reply is read from a wrapper element
        ''' in the same namespace.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetView", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetView(ByVal listName As String, ByVal viewName As String) As System.Xml.XmlNode
            ' The name must match this method, whose attribute supplies the SOAP action. The array
            ' order must match the parameter list, because values are bound by position.
            ' results(0) is the return element. Anything that is not an XmlNode throws
            ' InvalidCastException, and Nothing passes through as Nothing.
            Dim results() As Object = Me.Invoke("GetView", New Object() {listName, viewName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetView(ByVal listName As String, ByVal viewName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' This sends the same request as GetView without blocking. callback runs when it
            ' finishes, and asyncState comes back to the caller as IAsyncResult.AsyncState.
            Return Me.BeginInvoke("GetView", New Object() {listName, viewName}, callback, asyncState)
        End Function
        
        Public Function EndGetView(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' asyncResult must be the one returned by BeginGetView on this same instance.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' EndInvoke waits for the call if it has not finished yet, and it throws any failure
            ' of the call, such as a SoapException, here rather than in BeginGetView.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' userState is Nothing here, so handlers see UserState as Nothing.
        ''' </summary>
        Public Overloads Sub GetViewAsync(ByVal listName As String, ByVal viewName As String)
            Me.GetViewAsync(listName, viewName, Nothing)
        End Sub
        
        ''' <summary>
        ''' The completion is raised through the synchronization context captured at this call, so a
        ''' UI caller gets the event on its own thread. userState is the value CancelAsync uses to
        ''' find this call.
        ''' </summary>
        Public Overloads Sub GetViewAsync(ByVal listName As String, ByVal viewName As String, ByVal userState As Object)
            If (Me.GetViewOperationCompleted Is Nothing) Then
                Me.GetViewOperationCompleted = AddressOf Me.OnGetViewOperationCompleted
            End If
            ' InvokeAsync sends the request in the background and later posts
            ' GetViewOperationCompleted with an InvokeCompletedEventArgs. The argument array has
            ' the same order as in GetView.
            Me.InvokeAsync("GetView", New Object() {listName, viewName}, Me.GetViewOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' arg is the InvokeCompletedEventArgs that InvokeAsync passes to the callback, which is
        ''' why the cast below matches it.
        ''' </summary>
        Private Sub OnGetViewOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the result, including any error, is not reported anywhere.
            If (Not (Me.GetViewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array is handed to GetViewCompletedEventArgs, which holds the
                ' reply. Error, Cancelled and UserState are passed on unchanged, so a handler
                ' should check Error before reading the result.
                RaiseEvent GetViewCompleted(Me, New GetViewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This uses the same binding as GetView with its own SOAP action, and it takes the same
        ''' two values in the same order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetViewHtml", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetViewHtml(ByVal listName As String, ByVal viewName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetViewHtml", New Object() {listName, viewName})
            ' The reply node is returned as received. This class neither inspects nor changes it.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetViewHtml(ByVal listName As String, ByVal viewName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The asynchronous form sends the same two values in the same order as GetViewHtml.
            Return Me.BeginInvoke("GetViewHtml", New Object() {listName, viewName}, callback, asyncState)
        End Function
        
        Public Function EndGetViewHtml(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Any failure of the call is thrown from this line, not from BeginGetViewHtml.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub GetViewHtmlAsync(ByVal listName As String, ByVal viewName As String)
            ' The trailing Nothing fills the userState slot of the overload below.
            Me.GetViewHtmlAsync(listName, viewName, Nothing)
        End Sub
        
        Public Overloads Sub GetViewHtmlAsync(ByVal listName As String, ByVal viewName As String, ByVal userState As Object)
            If (Me.GetViewHtmlOperationCompleted Is Nothing) Then
                Me.GetViewHtmlOperationCompleted = AddressOf Me.OnGetViewHtmlOperationCompleted
            End If
            ' The cached callback routes the completion to OnGetViewHtmlOperationCompleted, which
            ' raises GetViewHtmlCompleted.
            Me.InvokeAsync("GetViewHtml", New Object() {listName, viewName}, Me.GetViewHtmlOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetViewHtmlOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetViewHtmlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As with GetView, Error should be checked before the result held in
                ' GetViewHtmlCompletedEventArgs is used.
                RaiseEvent GetViewHtmlCompleted(Me, New GetViewHtmlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteView", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteView(ByVal listName As String, ByVal viewName As String)
            ' No return value is read. A failure still surfaces as an exception from Invoke.
            Me.Invoke("DeleteView", New Object() {listName, viewName})
        End Sub
        
        Public Function BeginDeleteView(ByVal listName As String, ByVal viewName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The request is the same as DeleteView's. The caller must still call EndDeleteView to
            ' finish the call and learn whether it failed.
            Return Me.BeginInvoke("DeleteView", New Object() {listName, viewName}, callback, asyncState)
        End Function
        
        Public Sub EndDeleteView(ByVal asyncResult As System.IAsyncResult)
            ' EndInvoke is still required even though nothing is returned: it completes the call
            ' and throws any error the call raised.
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub DeleteViewAsync(ByVal listName As String, ByVal viewName As String)
            ' This forwards with Nothing as userState, in the same way as the other single-call
            ' overloads.
            Me.DeleteViewAsync(listName, viewName, Nothing)
        End Sub
        
        Public Overloads Sub DeleteViewAsync(ByVal listName As String, ByVal viewName As String, ByVal userState As Object)
            If (Me.DeleteViewOperationCompleted Is Nothing) Then
                Me.DeleteViewOperationCompleted = AddressOf Me.OnDeleteViewOperationCompleted
            End If
            ' Only the two names are sent. Completion is reported through DeleteViewCompleted if a
            ' handler is attached.
            Me.InvokeAsync("DeleteView", New Object() {listName, viewName}, Me.DeleteViewOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteViewOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteViewCompletedEvent) Is Nothing) Then
                ' The cast matches the argument that InvokeAsync passes to this callback, even
                ' though Results is not used here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' DeleteView has no return value, so only the error, the cancellation and the
                ' state are reported.
                RaiseEvent DeleteViewCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This is the same binding pattern as the other operations, with AddView as the SOAP
        ''' action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AddView", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddView(ByVal listName As String, ByVal viewName As String, ByVal viewFields As System.Xml.XmlNode, ByVal query As System.Xml.XmlNode, ByVal rowLimit As System.Xml.XmlNode, ByVal type As String, ByVal makeViewDefault As Boolean) As System.Xml.XmlNode
            ' The seven values must stay in the order of the parameter list. rowLimit is sent as
            ' an XML node, not a number.
            Dim results() As Object = Me.Invoke("AddView", New Object() {listName, viewName, viewFields, query, rowLimit, type, makeViewDefault})
            ' The node the service returns for the new view is passed back as is.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginAddView(ByVal listName As String, ByVal viewName As String, ByVal viewFields As System.Xml.XmlNode, ByVal query As System.Xml.XmlNode, ByVal rowLimit As System.Xml.XmlNode, ByVal type As String, ByVal makeViewDefault As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The array here must keep the same seven-value order as in AddView, or values would
            ' bind to the wrong elements.
            Return Me.BeginInvoke("AddView", New Object() {listName, viewName, viewFields, query, rowLimit, type, makeViewDefault}, callback, asyncState)
        End Function
        
        Public Function EndAddView(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' A reply element that is not an XmlNode makes this cast throw InvalidCastException in
            ' the End call.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub AddViewAsync(ByVal listName As String, ByVal viewName As String, ByVal viewFields As System.Xml.XmlNode, ByVal query As System.Xml.XmlNode, ByVal rowLimit As System.Xml.XmlNode, ByVal type As String, ByVal makeViewDefault As Boolean)
            ' Nothing goes in the eighth position, after makeViewDefault, as userState.
            Me.AddViewAsync(listName, viewName, viewFields, query, rowLimit, type, makeViewDefault, Nothing)
        End Sub
        
        Public Overloads Sub AddViewAsync(ByVal listName As String, ByVal viewName As String, ByVal viewFields As System.Xml.XmlNode, ByVal query As System.Xml.XmlNode, ByVal rowLimit As System.Xml.XmlNode, ByVal type As String, ByVal makeViewDefault As Boolean, ByVal userState As Object)
            If (Me.AddViewOperationCompleted Is Nothing) Then
                Me.AddViewOperationCompleted = AddressOf Me.OnAddViewOperationCompleted
            End If
            ' makeViewDefault is a Boolean, so it is boxed into the Object array like the other
            ' values.
            Me.InvokeAsync("AddView", New Object() {listName, viewName, viewFields, query, rowLimit, type, makeViewDefault}, Me.AddViewOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddViewOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddViewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' AddViewCompletedEventArgs receives the full Results array, and the reply node is
                ' held there.
                RaiseEvent AddViewCompleted(Me, New AddViewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' GetViewCollection has its own SOAP action and, unlike the other operations, a single
        ''' parameter.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetViewCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetViewCollection(ByVal listName As String) As System.Xml.XmlNode
            ' Only the list name is sent. results(0) holds the views of that list as a single
            ' node.
            Dim results() As Object = Me.Invoke("GetViewCollection", New Object() {listName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetViewCollection(ByVal listName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The array has a single element here. Adding a value would require the matching
            ' parameter on the server operation.
            Return Me.BeginInvoke("GetViewCollection", New Object() {listName}, callback, asyncState)
        End Function
        
        Public Function EndGetViewCollection(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Like GetViewCollection, this returns the single node from results(0).
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub GetViewCollectionAsync(ByVal listName As String)
            ' Nothing is forwarded as userState, so the completion event reports UserState as
            ' Nothing.
            Me.GetViewCollectionAsync(listName, Nothing)
        End Sub
        
        Public Overloads Sub GetViewCollectionAsync(ByVal listName As String, ByVal userState As Object)
            If (Me.GetViewCollectionOperationCompleted Is Nothing) Then
                Me.GetViewCollectionOperationCompleted = AddressOf Me.OnGetViewCollectionOperationCompleted
            End If
            ' Completion goes to OnGetViewCollectionOperationCompleted through the cached
            ' callback.
            Me.InvokeAsync("GetViewCollection", New Object() {listName}, Me.GetViewCollectionOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetViewCollectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetViewCollectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive GetViewCollectionCompletedEventArgs built from the full invoke
                ' results.
                RaiseEvent GetViewCollectionCompleted(Me, New GetViewCollectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action and wrapper names are UpdateView. The eight parameters are sent as elements
        ''' in signature order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateView", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateView(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlNode, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal aggregations As System.Xml.XmlNode, ByVal formats As System.Xml.XmlNode, ByVal rowLimit As System.Xml.XmlNode) As System.Xml.XmlNode
            ' The argument order differs from AddView: here viewFields comes after query. The
            ' array must follow this method's own signature, not the other operations'.
            Dim results() As Object = Me.Invoke("UpdateView", New Object() {listName, viewName, viewProperties, query, viewFields, aggregations, formats, rowLimit})
            ' The reply node is returned without inspection.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginUpdateView(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlNode, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal aggregations As System.Xml.XmlNode, ByVal formats As System.Xml.XmlNode, ByVal rowLimit As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' This array repeats UpdateView's order, with viewFields fifth and rowLimit last.
            Return Me.BeginInvoke("UpdateView", New Object() {listName, viewName, viewProperties, query, viewFields, aggregations, formats, rowLimit}, callback, asyncState)
        End Function
        
        Public Function EndUpdateView(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Any error from the call surfaces here when the call is finished.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub UpdateViewAsync(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlNode, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal aggregations As System.Xml.XmlNode, ByVal formats As System.Xml.XmlNode, ByVal rowLimit As System.Xml.XmlNode)
            ' Nothing is appended as the ninth value, the userState.
            Me.UpdateViewAsync(listName, viewName, viewProperties, query, viewFields, aggregations, formats, rowLimit, Nothing)
        End Sub
        
        Public Overloads Sub UpdateViewAsync(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlNode, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal aggregations As System.Xml.XmlNode, ByVal formats As System.Xml.XmlNode, ByVal rowLimit As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.UpdateViewOperationCompleted Is Nothing) Then
                Me.UpdateViewOperationCompleted = AddressOf Me.OnUpdateViewOperationCompleted
            End If
            ' All three forms of UpdateView build the same eight-value array, so a change to one
            ' must be made to all three.
            Me.InvokeAsync("UpdateView", New Object() {listName, viewName, viewProperties, query, viewFields, aggregations, formats, rowLimit}, Me.UpdateViewOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateViewOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateViewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UpdateViewCompletedEventArgs receives the results along with error, cancellation
                ' and state.
                RaiseEvent UpdateViewCompleted(Me, New UpdateViewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateViewHtml", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateViewHtml(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlNode, ByVal toolbar As System.Xml.XmlNode, ByVal viewHeader As System.Xml.XmlNode, ByVal viewBody As System.Xml.XmlNode, ByVal viewFooter As System.Xml.XmlNode, ByVal viewEmpty As System.Xml.XmlNode, ByVal rowLimitExceeded As System.Xml.XmlNode, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal aggregations As System.Xml.XmlNode, ByVal formats As System.Xml.XmlNode, ByVal rowLimit As System.Xml.XmlNode) As System.Xml.XmlNode
            ' There are fourteen values, ordered as in the signature. A node passed as Nothing
            ' still takes its positional slot.
            Dim results() As Object = Me.Invoke("UpdateViewHtml", New Object() {listName, viewName, viewProperties, toolbar, viewHeader, viewBody, viewFooter, viewEmpty, rowLimitExceeded, query, viewFields, aggregations, formats, rowLimit})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginUpdateViewHtml(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlNode, ByVal toolbar As System.Xml.XmlNode, ByVal viewHeader As System.Xml.XmlNode, ByVal viewBody As System.Xml.XmlNode, ByVal viewFooter As System.Xml.XmlNode, ByVal viewEmpty As System.Xml.XmlNode, ByVal rowLimitExceeded As System.Xml.XmlNode, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal aggregations As System.Xml.XmlNode, ByVal formats As System.Xml.XmlNode, ByVal rowLimit As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The fourteen values follow UpdateViewHtml's order exactly, ending with formats and
            ' rowLimit.
            Return Me.BeginInvoke("UpdateViewHtml", New Object() {listName, viewName, viewProperties, toolbar, viewHeader, viewBody, viewFooter, viewEmpty, rowLimitExceeded, query, viewFields, aggregations, formats, rowLimit}, callback, asyncState)
        End Function
        
        Public Function EndUpdateViewHtml(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' This returns the same kind of node as UpdateViewHtml.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub UpdateViewHtmlAsync(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlNode, ByVal toolbar As System.Xml.XmlNode, ByVal viewHeader As System.Xml.XmlNode, ByVal viewBody As System.Xml.XmlNode, ByVal viewFooter As System.Xml.XmlNode, ByVal viewEmpty As System.Xml.XmlNode, ByVal rowLimitExceeded As System.Xml.XmlNode, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal aggregations As System.Xml.XmlNode, ByVal formats As System.Xml.XmlNode, ByVal rowLimit As System.Xml.XmlNode)
            ' This forwards all fourteen values and adds Nothing as userState.
            Me.UpdateViewHtmlAsync(listName, viewName, viewProperties, toolbar, viewHeader, viewBody, viewFooter, viewEmpty, rowLimitExceeded, query, viewFields, aggregations, formats, rowLimit, Nothing)
        End Sub
        
        Public Overloads Sub UpdateViewHtmlAsync(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlNode, ByVal toolbar As System.Xml.XmlNode, ByVal viewHeader As System.Xml.XmlNode, ByVal viewBody As System.Xml.XmlNode, ByVal viewFooter As System.Xml.XmlNode, ByVal viewEmpty As System.Xml.XmlNode, ByVal rowLimitExceeded As System.Xml.XmlNode, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal aggregations As System.Xml.XmlNode, ByVal formats As System.Xml.XmlNode, ByVal rowLimit As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.UpdateViewHtmlOperationCompleted Is Nothing) Then
                Me.UpdateViewHtmlOperationCompleted = AddressOf Me.OnUpdateViewHtmlOperationCompleted
            End If
            ' The array repeats the synchronous method's order. Completion goes to
            ' OnUpdateViewHtmlOperationCompleted.
            Me.InvokeAsync("UpdateViewHtml", New Object() {listName, viewName, viewProperties, toolbar, viewHeader, viewBody, viewFooter, viewEmpty, rowLimitExceeded, query, viewFields, aggregations, formats, rowLimit}, Me.UpdateViewHtmlOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateViewHtmlOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateViewHtmlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UpdateViewHtmlCompletedEventArgs is given the results along with error,
                ' cancellation and state.
                RaiseEvent UpdateViewHtmlCompleted(Me, New UpdateViewHtmlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This action is separate from UpdateViewHtml's, so the server treats the two as different
        ''' operations even though their arguments overlap.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateViewHtml2", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateViewHtml2(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlNode, ByVal toolbar As System.Xml.XmlNode, ByVal viewHeader As System.Xml.XmlNode, ByVal viewBody As System.Xml.XmlNode, ByVal viewFooter As System.Xml.XmlNode, ByVal viewEmpty As System.Xml.XmlNode, ByVal rowLimitExceeded As System.Xml.XmlNode, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal aggregations As System.Xml.XmlNode, ByVal formats As System.Xml.XmlNode, ByVal rowLimit As System.Xml.XmlNode, ByVal openApplicationExtension As String) As System.Xml.XmlNode
            ' This takes the same values as UpdateViewHtml, with openApplicationExtension added as
            ' the last one.
            Dim results() As Object = Me.Invoke("UpdateViewHtml2", New Object() {listName, viewName, viewProperties, toolbar, viewHeader, viewBody, viewFooter, viewEmpty, rowLimitExceeded, query, viewFields, aggregations, formats, rowLimit, openApplicationExtension})
            ' The returned node is handed to the caller unchanged.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginUpdateViewHtml2(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlNode, ByVal toolbar As System.Xml.XmlNode, ByVal viewHeader As System.Xml.XmlNode, ByVal viewBody As System.Xml.XmlNode, ByVal viewFooter As System.Xml.XmlNode, ByVal viewEmpty As System.Xml.XmlNode, ByVal rowLimitExceeded As System.Xml.XmlNode, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal aggregations As System.Xml.XmlNode, ByVal formats As System.Xml.XmlNode, ByVal rowLimit As System.Xml.XmlNode, ByVal openApplicationExtension As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' openApplicationExtension must stay fifteenth, after rowLimit, in every form of this
            ' operation.
            Return Me.BeginInvoke("UpdateViewHtml2", New Object() {listName, viewName, viewProperties, toolbar, viewHeader, viewBody, viewFooter, viewEmpty, rowLimitExceeded, query, viewFields, aggregations, formats, rowLimit, openApplicationExtension}, callback, asyncState)
        End Function
        
        Public Function EndUpdateViewHtml2(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Failures of the asynchronous call are thrown here.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub UpdateViewHtml2Async(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlNode, ByVal toolbar As System.Xml.XmlNode, ByVal viewHeader As System.Xml.XmlNode, ByVal viewBody As System.Xml.XmlNode, ByVal viewFooter As System.Xml.XmlNode, ByVal viewEmpty As System.Xml.XmlNode, ByVal rowLimitExceeded As System.Xml.XmlNode, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal aggregations As System.Xml.XmlNode, ByVal formats As System.Xml.XmlNode, ByVal rowLimit As System.Xml.XmlNode, ByVal openApplicationExtension As String)
            ' The sixteenth value, userState, is Nothing.
            Me.UpdateViewHtml2Async(listName, viewName, viewProperties, toolbar, viewHeader, viewBody, viewFooter, viewEmpty, rowLimitExceeded, query, viewFields, aggregations, formats, rowLimit, openApplicationExtension, Nothing)
        End Sub
        
        Public Overloads Sub UpdateViewHtml2Async(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlNode, ByVal toolbar As System.Xml.XmlNode, ByVal viewHeader As System.Xml.XmlNode, ByVal viewBody As System.Xml.XmlNode, ByVal viewFooter As System.Xml.XmlNode, ByVal viewEmpty As System.Xml.XmlNode, ByVal rowLimitExceeded As System.Xml.XmlNode, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal aggregations As System.Xml.XmlNode, ByVal formats As System.Xml.XmlNode, ByVal rowLimit As System.Xml.XmlNode, ByVal openApplicationExtension As String, ByVal userState As Object)
            If (Me.UpdateViewHtml2OperationCompleted Is Nothing) Then
                Me.UpdateViewHtml2OperationCompleted = AddressOf Me.OnUpdateViewHtml2OperationCompleted
            End If
            ' This sends the same fifteen-value array as UpdateViewHtml2 and routes completion to
            ' OnUpdateViewHtml2OperationCompleted.
            Me.InvokeAsync("UpdateViewHtml2", New Object() {listName, viewName, viewProperties, toolbar, viewHeader, viewBody, viewFooter, viewEmpty, rowLimitExceeded, query, viewFields, aggregations, formats, rowLimit, openApplicationExtension}, Me.UpdateViewHtml2OperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateViewHtml2OperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateViewHtml2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UpdateViewHtml2CompletedEventArgs is given the results along with error,
                ' cancellation and state.
                RaiseEvent UpdateViewHtml2Completed(Me, New UpdateViewHtml2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This cancels only the pending call started with this same userState. Its completion then
        ''' reports Cancelled as True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' The work is done by the base class. It applies to calls started through the Async
            ' methods, which are the ones that register a userState.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' This returns True only for an absolute address whose host is localhost, in any letter
        ''' case, and whose port is 1024 or higher. The constructor and the Url setter rely on it to
        ''' decide about default credentials.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or empty returns False before parsing, so an unset address never turns on
            ' default credentials.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed address. Such a
            ' value fails here and in every caller, including the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Every address that fails either test, including any other host, ends here as not
            ' local.
            Return false
        End Function
    End Class
    
End Namespace
