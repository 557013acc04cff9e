' Sends web part page operations to a remote SOAP endpoint and turns the replies back into
' strings, Guids and XmlNode values. Every public operation hands its name and an argument array
' to the base protocol's Invoke, BeginInvoke/EndInvoke or InvokeAsync. Each outgoing request
' passes through GetWebRequest, which adds one header whose value follows a private flag set
' through a write-only property. The constructor, ServiceUrl and DefaultCredentialsEnabled share a
' second flag, which decides whether moving the address away from a high local port switches
' default credentials off. Async calls report through per-operation callback fields that are
' filled on first use and raise a matching Completed event.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols

Imports Pelvera.SharePoint.Remoting.WebPartPagesManagement

Namespace ServiceResults
    
    ''' <summary>
    ''' This is the SOAP client for the web part pages service. Every operation comes in three
    ''' forms: a blocking call, a Begin/End pair, and an Async method that reports through a
    ''' Completed event. The binding name and namespace must match the service description, or the
    ''' server will not recognize the messages.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="WebPartPagesWebServiceSoap", [Namespace]:="http://microsoft.com/sharepoint/webpartpages"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class WebPartPagesProxy
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements m.IFormsServiceContract
        
        ''' <summary>
        ''' This flag chooses which of the two header values GetWebRequest sends. It defaults to
        ''' False.
        ''' </summary>
        Private _IncludeFormsAuthAcceptedHeader As Boolean
        
        ''' <summary>
        ''' Each operation has its own callback field, filled the first time that operation's Async
        ''' method runs.
        ''' </summary>
        Private GetWebPartPageDocumentOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the callback that GetWebPartPageAsync hands to InvokeAsync. Once set, it points at
        ''' OnGetWebPartPageOperationCompleted; before the first Async call of that operation it is
        ''' Nothing.
        ''' </summary>
        Private GetWebPartPageOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by RenderWebPartForEditAsync on its first run. The blocking and Begin/End forms
        ''' of that operation do not use it.
        ''' </summary>
        Private RenderWebPartForEditOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set once by GetXmlDataFromDataSourceAsync, then reused so every later call of that
        ''' operation completes through the same delegate.
        ''' </summary>
        Private GetXmlDataFromDataSourceOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for GetFormCapabilityFromDataSourceControlAsync; it stays Nothing until that
        ''' method runs for the first time on this instance.
        ''' </summary>
        Private GetFormCapabilityFromDataSourceControlOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate used by GetExpandedListViewXmlAsync, created lazily and kept for the life of
        ''' the proxy.
        ''' </summary>
        Private GetExpandedListViewXmlOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetDataFromDataSourceControlAsync, filled on first use in the
        ''' same way as the other callback fields.
        ''' </summary>
        Private GetDataFromDataSourceControlOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set by FetchLegalWorkflowActionsAsync; that operation takes no arguments, but it still
        ''' needs its own completion route.
        ''' </summary>
        Private FetchLegalWorkflowActionsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for ValidateWorkflowMarkupAndCreateSupportObjectsAsync, assigned on
        ''' its first call.
        ''' </summary>
        Private ValidateWorkflowMarkupAndCreateSupportObjectsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for AssociateWorkflowMarkupAsync, pointing at
        ''' OnAssociateWorkflowMarkupOperationCompleted once assigned.
        ''' </summary>
        Private AssociateWorkflowMarkupOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by RemoveWorkflowAssociationAsync the first time it is called.
        ''' </summary>
        Private RemoveWorkflowAssociationOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for ConvertWebPartFormatAsync, created lazily.
        ''' </summary>
        Private ConvertWebPartFormatOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set on the first GetAssemblyMetaDataAsync call and reused after that.
        ''' </summary>
        Private GetAssemblyMetaDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for GetBindingResourceDataAsync, assigned when that method first runs.
        ''' </summary>
        Private GetBindingResourceDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for ExecuteProxyUpdatesAsync; it is Nothing until then.
        ''' </summary>
        Private ExecuteProxyUpdatesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by AddWebPartToZoneAsync. Its handler wraps the Guid reply for the
        ''' AddWebPartToZoneCompleted event.
        ''' </summary>
        Private AddWebPartToZoneOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for AddWebPartAsync, set on first use. Its handler wraps the Guid reply for
        ''' AddWebPartCompleted.
        ''' </summary>
        Private AddWebPartOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetWebPartAsync, assigned lazily.
        ''' </summary>
        Private GetWebPartOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set by GetWebPart2Async and kept apart from GetWebPart's field, so the two operations
        ''' raise different events.
        ''' </summary>
        Private GetWebPart2OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for GetCustomControlListAsync, whose reply is an XmlNode rather than a string.
        ''' </summary>
        Private GetCustomControlListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetSafeAssemblyInfoAsync, filled on the first call.
        ''' </summary>
        Private GetSafeAssemblyInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set by GetWebPartPropertiesAsync on first use.
        ''' </summary>
        Private GetWebPartPropertiesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for GetWebPartProperties2Async, separate from the field used by
        ''' GetWebPartPropertiesAsync.
        ''' </summary>
        Private GetWebPartProperties2OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for SaveWebPartAsync. Its handler reports only Error, Cancelled and
        ''' UserState, because the operation returns no value.
        ''' </summary>
        Private SaveWebPartOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set by SaveWebPart2Async. Like SaveWebPart, its completion carries no result.
        ''' </summary>
        Private SaveWebPart2OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for DeleteWebPartAsync, whose completion also carries no result.
        ''' </summary>
        Private DeleteWebPartOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetWebPartPageConnectionInfoAsync, assigned lazily.
        ''' </summary>
        Private GetWebPartPageConnectionInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by GetWebPartCrossPageCompatibilityAsync on its first call and reused after that.
        ''' </summary>
        Private GetWebPartCrossPageCompatibilityOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This becomes True once the credential choice is fixed, either by the caller or because
        ''' the start address was not local. While it is True, changing ServiceUrl leaves
        ''' UseDefaultCredentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            ' This override adds a header to every outgoing request before the base class sends
            ' it.
            Dim w As System.Net.WebRequest = Nothing
            ' The Try covers both creating the request and adding the header. The catch tells the
            ' two failures apart by checking whether w has been assigned yet.
            Try
                ' The base class builds the request for the current Url and applies this
                ' instance's settings, such as credentials and timeout. The header added below
                ' goes onto this object.
                w = MyBase.GetWebRequest(uri)
                
                ' If adding the header throws, the exception is written to the error log and the
                ' request already created is still returned, without the header.
                If _IncludeFormsAuthAcceptedHeader Then
                    ' The header name is the same on every request and only its value follows the
                    ' flag, so the server always receives the header. GetWebRequest runs for each
                    ' request, whether sync, Begin/End or Async, so the flag value at the moment
                    ' the request is built is the one sent.
                    w.Headers.Add(ServiceResultNodes.ServiceStrings.Θ(), ServiceResultNodes.ServiceStrings.Ι())
                Else
                    ' With the flag False, the same header name is sent with the other value. The
                    ' two branches differ only in which ServiceStrings function supplies the
                    ' value.
                    w.Headers.Add(ServiceResultNodes.ServiceStrings.Θ(), ServiceResultNodes.ServiceStrings.Κ())
                End If
                
            Catch ex As Exception
                ' Only the exception message is logged. It is rethrown only when no request was
                ' created.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("WebPartPagesWebService-GetWebRequest-Exception", _
                    "ErrorAddRemoteListAccept", "EWSSFI : Exception caught was: " & ex.Message)
                ' If the base GetWebRequest itself threw, w is still Nothing and the bare Throw
                ' rethrows the original exception with its stack, so no request is sent. A failure
                ' while adding the header is not rethrown once it has been logged.
                If w Is Nothing Then Throw
            End Try
            
            ' Returns either the request with its header or, after a logged header failure, the
            ' request without it. The base class then sends whatever is returned.
            Return w
            
        End Function
        
        '''<remarks/>
        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean Implements m.IFormsServiceContract.IncludeFormsAuthAcceptedHeader
            Set(value As Boolean)
                ' This property is write-only. Its value is read only when a request is built, so
                ' a change applies to the next request, not to one already sent.
                _IncludeFormsAuthAcceptedHeader = value
            End Set
        End Property
        
        ''' <summary>
        ''' The start address comes from application settings. When it is a local address, the
        ''' current Windows user's credentials are sent by default.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs first. When ServiceUrl is assigned below, the setter's
            ' credential rule is checked against whatever Url the base constructor left, while the
            ' explicit flag is still False.
            MyBase.New()
            ' This assignment goes through the ServiceUrl setter, so the setter's credential rule
            ' runs before the flag below is decided.
            Me.ServiceUrl = My.MySettings.Default.Pelvera_SharePoint_Remoting_WebpartManagement_WebPartPagesWebService
            ' Worked example: a configured address on host localhost with port 8080 counts as
            ' local, so default credentials are turned on. The same host on port 80 does not,
            ' because the port test requires 1024 or above.
            If (Me.IsLocalFileSystemWebService(Me.ServiceUrl) = true) Then
                ' Assigning through DefaultCredentialsEnabled sets UseDefaultCredentials, and as a
                ' side effect it also sets the explicit flag to True.
                Me.DefaultCredentialsEnabled = true
                ' This reset must come after the assignment above, which has just set the flag to
                ' True. Keeping the flag False lets a later move of ServiceUrl to a non-local
                ' address switch default credentials off again. With the two lines swapped, the
                ' credentials would stay on for good.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting address marks the choice as explicit, so ServiceUrl never
                ' clears UseDefaultCredentials on this instance, whatever addresses follow.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' This property reads and writes the base Url, but applies the localhost credential rule
        ''' when the address changes.
        ''' </summary>
        Public Property ServiceUrl() As String
            Get
                ' Reads straight from the base Url, so a value written directly to Url is seen
                ' here too. Writing Url directly, however, skips the credential rule in the
                ' setter.
                Return Me.Url
            End Get
            Set
                ' All three tests must hold: the current address is local, the credential choice
                ' has not been fixed, and the new address is not local. Example: moving from
                ' localhost on port 8080 to another host clears default credentials, while moving
                ' from one local high port to another leaves them on.
                If (((Me.IsLocalFileSystemWebService(Me.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Only UseDefaultCredentials is cleared, not the flag. Moving back to a local
                    ' address later does not turn the credentials on again, because nothing in
                    ' this setter sets them to True.
                    Me.UseDefaultCredentials = false
                End If
                ' The test above reads Me.Url before this assignment, so the rule compares the old
                ' address with the new one. Placing the assignment first would compare the new
                ' address with itself.
                Me.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Use this property instead of UseDefaultCredentials when the choice should survive later
        ''' address changes.
        ''' </summary>
        Public Property DefaultCredentialsEnabled() As Boolean
            Get
                ' Returns the base UseDefaultCredentials value, which ServiceUrl or a direct
                ' assignment to the base property may also have changed.
                Return Me.UseDefaultCredentials
            End Get
            Set
                ' The value goes to the base property, so requests that the base class builds in
                ' GetWebRequest from now on use it.
                Me.UseDefaultCredentials = value
                ' Setting the flag makes the choice stick. From now on this instance skips
                ' ServiceUrl's rule, whichever value was written, False included.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event GetWebPartPageDocumentCompleted As BatchResultEventHandler
        
        '''<remarks/>
        Public Event GetWebPartPageCompleted As ChildResultEventHandler
        
        '''<remarks/>
        Public Event RenderWebPartForEditCompleted As SiblingResultEventHandler
        
        '''<remarks/>
        Public Event GetXmlDataFromDataSourceCompleted As ParentResultEventHandler
        
        '''<remarks/>
        Public Event GetFormCapabilityFromDataSourceControlCompleted As TextResultEventHandler
        
        '''<remarks/>
        Public Event GetExpandedListViewXmlCompleted As LabelResultEventHandler
        
        '''<remarks/>
        Public Event GetDataFromDataSourceControlCompleted As TokenResultEventHandler
        
        '''<remarks/>
        Public Event FetchLegalWorkflowActionsCompleted As CodeResultEventHandler
        
        '''<remarks/>
        Public Event ValidateWorkflowMarkupAndCreateSupportObjectsCompleted As MessageResultEventHandler
        
        '''<remarks/>
        Public Event AssociateWorkflowMarkupCompleted As TitleResultEventHandler
        
        '''<remarks/>
        Public Event RemoveWorkflowAssociationCompleted As SummaryResultEventHandler
        
        '''<remarks/>
        Public Event ConvertWebPartFormatCompleted As DescriptionResultEventHandler
        
        '''<remarks/>
        Public Event GetAssemblyMetaDataCompleted As UrlResultEventHandler
        
        '''<remarks/>
        Public Event GetBindingResourceDataCompleted As KeyResultEventHandler
        
        '''<remarks/>
        Public Event ExecuteProxyUpdatesCompleted As NameResultEventHandler
        
        '''<remarks/>
        Public Event AddWebPartToZoneCompleted As IdentifierResultEventHandler
        
        '''<remarks/>
        Public Event AddWebPartCompleted As GuidResultEventHandler
        
        '''<remarks/>
        Public Event GetWebPartCompleted As PathResultEventHandler
        
        '''<remarks/>
        Public Event GetWebPart2Completed As ValueResultEventHandler
        
        '''<remarks/>
        Public Event GetCustomControlListCompleted As NodeResultEventHandler
        
        '''<remarks/>
        Public Event GetSafeAssemblyInfoCompleted As ElementResultEventHandler
        
        '''<remarks/>
        Public Event GetWebPartPropertiesCompleted As AttributeResultEventHandler
        
        '''<remarks/>
        Public Event GetWebPartProperties2Completed As FragmentResultEventHandler
        
        '''<remarks/>
        Public Event SaveWebPartCompleted As CompletedEventHandler
        
        '''<remarks/>
        Public Event SaveWebPart2Completed As BaseCompletedEventHandler
        
        '''<remarks/>
        Public Event DeleteWebPartCompleted As CompletedNotifyEventHandler
        
        '''<remarks/>
        Public Event GetWebPartPageConnectionInfoCompleted As ContentResultEventHandler
        
        '''<remarks/>
        Public Event GetWebPartCrossPageCompatibilityCompleted As ReasonResultEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPartPageDocument", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPartPageDocument(ByVal strwebPart As String) As String
            ' Invoke finds the method description by this name among the class's methods. The
            ' string must match the method name exactly, and the array is matched to the
            ' parameters by position. results(0) holds the return value.
            Dim results() As Object = Invoke("GetWebPartPageDocument", New Object() {strwebPart})
            ' CType to String throws InvalidCastException if the first result is of another type;
            ' a Nothing result is returned as Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebPartPageDocument(ByVal strwebPart As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The callback runs on whichever thread completes the request, not on the caller's
            ' synchronization context as the Async form's event does.
            Return BeginInvoke("GetWebPartPageDocument", New Object() {strwebPart}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebPartPageDocument(ByVal asyncResult As System.IAsyncResult) As String
            ' EndInvoke waits if the call has not finished, and rethrows any fault the call
            ' produced.
            Dim results() As Object = EndInvoke(asyncResult)
            ' Applies the same cast as the blocking form to the array that EndInvoke returns. Pass
            ' the IAsyncResult that BeginGetWebPartPageDocument returned.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPartPageDocumentAsync(ByVal strwebPart As String)
            ' Passing Nothing as userState means CancelAsync cannot single out this call.
            Me.GetWebPartPageDocumentAsync(strwebPart, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPartPageDocumentAsync(ByVal strwebPart As String, ByVal userState As Object)
            ' The callback delegate is created on the first Async call of this operation and
            ' reused for every later one.
            If (Me.GetWebPartPageDocumentOperationCompleted Is Nothing) Then
                ' AddressOf binds the delegate to this instance, so the handler can raise this
                ' proxy's own GetWebPartPageDocumentCompleted event.
                Me.GetWebPartPageDocumentOperationCompleted = AddressOf Me.OnGetWebPartPageDocumentOperationCompleted
            End If
            ' InvokeAsync throws ArgumentException if another pending call already uses the same
            ' non-null userState. Give concurrent calls distinct states if they must be told apart
            ' or cancelled.
            Me.InvokeAsync("GetWebPartPageDocument", New Object() {strwebPart}, Me.GetWebPartPageDocumentOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The argument arrives as Object because SendOrPostCallback takes a single Object. The
        ''' completion details travel inside it, which is why the cast below is needed.
        ''' </summary>
        Private Sub OnGetWebPartPageDocumentOperationCompleted(ByVal arg As Object)
            ' The event is raised only when a handler is attached. The call has finished either
            ' way, so an error it carried goes unseen when nobody listens.
            If (Not (Me.GetWebPartPageDocumentCompletedEvent) Is Nothing) Then
                ' InvokeAsync always hands this callback an InvokeCompletedEventArgs, so the cast
                ' holds for calls started here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A server fault or cancellation arrives in Error and Cancelled instead of being
                ' thrown. Results is passed on unread for the args class to expose.
                RaiseEvent GetWebPartPageDocumentCompleted(Me, New StringResultOneCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPartPage", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPartPage(ByVal strUrl As String, ByVal behavior As SPWebServiceBehavior) As String
            ' behavior is sent as the second value, after the page address.
            Dim results() As Object = Invoke("GetWebPartPage", New Object() {strUrl, behavior})
            ' The reply is returned as a String; a reply of another type fails the cast with
            ' InvalidCastException.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebPartPage(ByVal strUrl As String, ByVal behavior As SPWebServiceBehavior, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The argument array must match GetWebPartPage's array element for element, because
            ' the same method description serializes both.
            Return BeginInvoke("GetWebPartPage", New Object() {strUrl, behavior}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebPartPage(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' Cast rule as in the blocking form. Call this once for each BeginGetWebPartPage, with
            ' the IAsyncResult that call returned.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPartPageAsync(ByVal strUrl As String, ByVal behavior As SPWebServiceBehavior)
            ' Forwards with Nothing as userState. Use the three-argument overload when several
            ' GetWebPartPage calls run at once and the handler must tell them apart.
            Me.GetWebPartPageAsync(strUrl, behavior, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPartPageAsync(ByVal strUrl As String, ByVal behavior As SPWebServiceBehavior, ByVal userState As Object)
            If (Me.GetWebPartPageOperationCompleted Is Nothing) Then
                Me.GetWebPartPageOperationCompleted = AddressOf Me.OnGetWebPartPageOperationCompleted
            End If
            ' behavior travels in the same second position as in the blocking call. The completion
            ' is routed through GetWebPartPageOperationCompleted, which is filled just above.
            Me.InvokeAsync("GetWebPartPage", New Object() {strUrl, behavior}, Me.GetWebPartPageOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebPartPageOperationCompleted(ByVal arg As Object)
            ' GetWebPartPageCompletedEvent is the hidden delegate field the compiler creates for
            ' the GetWebPartPageCompleted event. It is Nothing while no handler is attached.
            If (Not (Me.GetWebPartPageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' StringResultTwoCompletedEventArgs receives the raw Results array together with
                ' Error, Cancelled and the userState given to GetWebPartPageAsync, so a handler
                ' can match the reply to its request.
                RaiseEvent GetWebPartPageCompleted(Me, New StringResultTwoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/RenderWebPartForEdit", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RenderWebPartForEdit(ByVal strwebPartPage As String) As String
            ' The page string is the only value sent. Invoke blocks the calling thread until the
            ' reply arrives or the base Timeout runs out, and a SOAP fault surfaces as an
            ' exception here.
            Dim results() As Object = Invoke("RenderWebPartForEdit", New Object() {strwebPartPage})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginRenderWebPartForEdit(ByVal strwebPartPage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' BeginInvoke returns at once. The request is sent in the background, and the
            ' callback, if one was given, runs when the call completes.
            Return BeginInvoke("RenderWebPartForEdit", New Object() {strwebPartPage}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndRenderWebPartForEdit(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' Returns the first element of the reply array as a String, with the same cast rule as
            ' RenderWebPartForEdit.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RenderWebPartForEditAsync(ByVal strwebPartPage As String)
            ' Passes Nothing as the state, so handlers of RenderWebPartForEditCompleted see
            ' Nothing in UserState for this call.
            Me.RenderWebPartForEditAsync(strwebPartPage, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RenderWebPartForEditAsync(ByVal strwebPartPage As String, ByVal userState As Object)
            If (Me.RenderWebPartForEditOperationCompleted Is Nothing) Then
                Me.RenderWebPartForEditOperationCompleted = AddressOf Me.OnRenderWebPartForEditOperationCompleted
            End If
            ' InvokeAsync returns immediately. The reply comes back only through
            ' RenderWebPartForEditCompleted and never as a return value from this method.
            Me.InvokeAsync("RenderWebPartForEdit", New Object() {strwebPartPage}, Me.RenderWebPartForEditOperationCompleted, userState)
        End Sub
        
        Private Sub OnRenderWebPartForEditOperationCompleted(ByVal arg As Object)
            If (Not (Me.RenderWebPartForEditCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' StringResultThreeCompletedEventArgs wraps the Results for the handler. When the
                ' call fails, Error is set on these args instead of an exception being thrown.
                RaiseEvent RenderWebPartForEditCompleted(Me, New StringResultThreeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetXmlDataFromDataSource", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetXmlDataFromDataSource(ByVal strDataSourceControlId As String) As String
            ' The control id is the only value sent, and the reply is read back into a result
            ' array whose first element is the string.
            Dim results() As Object = Invoke("GetXmlDataFromDataSource", New Object() {strDataSourceControlId})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetXmlDataFromDataSource(ByVal strDataSourceControlId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The same one-element array as in the blocking form, followed by the caller's
            ' callback and state.
            Return BeginInvoke("GetXmlDataFromDataSource", New Object() {strDataSourceControlId}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetXmlDataFromDataSource(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' Use this with BeginGetXmlDataFromDataSource on the same proxy. Cast rule as in the
            ' blocking form: Nothing stays Nothing, and another type throws.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetXmlDataFromDataSourceAsync(ByVal strDataSourceControlId As String)
            Me.GetXmlDataFromDataSourceAsync(strDataSourceControlId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetXmlDataFromDataSourceAsync(ByVal strDataSourceControlId As String, ByVal userState As Object)
            ' Only this operation's field is tested, so the first GetXmlDataFromDataSourceAsync
            ' call fills it whichever other operations have already run.
            If (Me.GetXmlDataFromDataSourceOperationCompleted Is Nothing) Then
                Me.GetXmlDataFromDataSourceOperationCompleted = AddressOf Me.OnGetXmlDataFromDataSourceOperationCompleted
            End If
            ' The control id array mirrors the blocking call. Completion goes through
            ' OnGetXmlDataFromDataSourceOperationCompleted by way of the field set above.
            Me.InvokeAsync("GetXmlDataFromDataSource", New Object() {strDataSourceControlId}, Me.GetXmlDataFromDataSourceOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetXmlDataFromDataSourceOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetXmlDataFromDataSourceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' StringResultFourCompletedEventArgs is built even when Error or Cancelled is set,
                ' so handlers should check those before they use the result.
                RaiseEvent GetXmlDataFromDataSourceCompleted(Me, New StringResultFourCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetFormCapabilityFromDataSourceControl", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFormCapabilityFromDataSourceControl(ByVal strDataSourceControlId As String) As String
            ' Takes the same single control id as GetXmlDataFromDataSource but names a different
            ' operation, so a different server method handles it.
            Dim results() As Object = Invoke("GetFormCapabilityFromDataSourceControl", New Object() {strDataSourceControlId})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetFormCapabilityFromDataSourceControl(ByVal strDataSourceControlId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' One-element argument array as in the blocking form. The IAsyncResult returned here
            ' must later go to EndGetFormCapabilityFromDataSourceControl.
            Return BeginInvoke("GetFormCapabilityFromDataSourceControl", New Object() {strDataSourceControlId}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetFormCapabilityFromDataSourceControl(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' The first reply element is cast to String; a reply of another type throws
            ' InvalidCastException.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetFormCapabilityFromDataSourceControlAsync(ByVal strDataSourceControlId As String)
            Me.GetFormCapabilityFromDataSourceControlAsync(strDataSourceControlId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetFormCapabilityFromDataSourceControlAsync(ByVal strDataSourceControlId As String, ByVal userState As Object)
            If (Me.GetFormCapabilityFromDataSourceControlOperationCompleted Is Nothing) Then
                Me.GetFormCapabilityFromDataSourceControlOperationCompleted = AddressOf Me.OnGetFormCapabilityFromDataSourceControlOperationCompleted
            End If
            ' Sends the control id and routes the completion through the lazily created delegate
            ' above.
            Me.InvokeAsync("GetFormCapabilityFromDataSourceControl", New Object() {strDataSourceControlId}, Me.GetFormCapabilityFromDataSourceControlOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFormCapabilityFromDataSourceControlOperationCompleted(ByVal arg As Object)
            ' The completion is dropped if no handler is attached when the reply arrives. Attach
            ' to GetFormCapabilityFromDataSourceControlCompleted before then to see the result or
            ' any error.
            If (Not (Me.GetFormCapabilityFromDataSourceControlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args type here is TextResultCompletedEventArgs, delivered to handlers of the
                ' TextResultEventHandler delegate type.
                RaiseEvent GetFormCapabilityFromDataSourceControlCompleted(Me, New TextResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetExpandedListViewXml", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetExpandedListViewXml(ByVal strListType As String, ByVal strContentTypeId As String, ByVal strFieldLayout As String, ByVal strFieldConfig As String, ByVal ProtocolHandler As String, ByVal bIncludeHiddenFields As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal folder As Boolean, ByVal null As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal versions As Boolean) As String
            ' Nine values are sent in declaration order, five strings and then four Booleans. The
            ' array must follow the parameter order, because Invoke matches values by position.
            Dim results() As Object = Invoke("GetExpandedListViewXml", New Object() {strListType, strContentTypeId, strFieldLayout, strFieldConfig, ProtocolHandler, bIncludeHiddenFields, folder, null, versions})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetExpandedListViewXml(ByVal strListType As String, ByVal strContentTypeId As String, ByVal strFieldLayout As String, ByVal strFieldConfig As String, ByVal ProtocolHandler As String, ByVal bIncludeHiddenFields As Boolean, ByVal folder As Boolean, ByVal null As Boolean, ByVal versions As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Takes the same nine values as the blocking call, followed by callback and
            ' asyncState, and builds an identical array.
            Return BeginInvoke("GetExpandedListViewXml", New Object() {strListType, strContentTypeId, strFieldLayout, strFieldConfig, ProtocolHandler, bIncludeHiddenFields, folder, null, versions}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetExpandedListViewXml(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' The first element of EndInvoke's array is cast to String, as in the blocking form.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetExpandedListViewXmlAsync(ByVal strListType As String, ByVal strContentTypeId As String, ByVal strFieldLayout As String, ByVal strFieldConfig As String, ByVal ProtocolHandler As String, ByVal bIncludeHiddenFields As Boolean, ByVal folder As Boolean, ByVal null As Boolean, ByVal versions As Boolean)
            ' Forwards all nine values unchanged and adds Nothing as the state.
            Me.GetExpandedListViewXmlAsync(strListType, strContentTypeId, strFieldLayout, strFieldConfig, ProtocolHandler, bIncludeHiddenFields, folder, null, versions, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetExpandedListViewXmlAsync(ByVal strListType As String, ByVal strContentTypeId As String, ByVal strFieldLayout As String, ByVal strFieldConfig As String, ByVal ProtocolHandler As String, ByVal bIncludeHiddenFields As Boolean, ByVal folder As Boolean, ByVal null As Boolean, ByVal versions As Boolean, ByVal userState As Object)
            If (Me.GetExpandedListViewXmlOperationCompleted Is Nothing) Then
                Me.GetExpandedListViewXmlOperationCompleted = AddressOf Me.OnGetExpandedListViewXmlOperationCompleted
            End If
            ' The nine-value array here must be kept in step with the one in
            ' GetExpandedListViewXml if either list of parameters changes.
            Me.InvokeAsync("GetExpandedListViewXml", New Object() {strListType, strContentTypeId, strFieldLayout, strFieldConfig, ProtocolHandler, bIncludeHiddenFields, folder, null, versions}, Me.GetExpandedListViewXmlOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetExpandedListViewXmlOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetExpandedListViewXmlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' LabelResultCompletedEventArgs receives the Results array for handlers of
                ' GetExpandedListViewXmlCompleted.
                RaiseEvent GetExpandedListViewXmlCompleted(Me, New LabelResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetDataFromDataSourceControl", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDataFromDataSourceControl(ByVal strDataSourceControlId As String, ByVal strViewFields As String) As String
            ' Sends the control id first and the view fields second. Swapping them would put each
            ' string into the other's element.
            Dim results() As Object = Invoke("GetDataFromDataSourceControl", New Object() {strDataSourceControlId, strViewFields})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetDataFromDataSourceControl(ByVal strDataSourceControlId As String, ByVal strViewFields As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The same two values in the same order as the blocking form.
            Return BeginInvoke("GetDataFromDataSourceControl", New Object() {strDataSourceControlId, strViewFields}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetDataFromDataSourceControl(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' The first reply element is cast to String; use this with
            ' BeginGetDataFromDataSourceControl.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetDataFromDataSourceControlAsync(ByVal strDataSourceControlId As String, ByVal strViewFields As String)
            ' Forwards both strings with a Nothing state.
            Me.GetDataFromDataSourceControlAsync(strDataSourceControlId, strViewFields, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetDataFromDataSourceControlAsync(ByVal strDataSourceControlId As String, ByVal strViewFields As String, ByVal userState As Object)
            If (Me.GetDataFromDataSourceControlOperationCompleted Is Nothing) Then
                Me.GetDataFromDataSourceControlOperationCompleted = AddressOf Me.OnGetDataFromDataSourceControlOperationCompleted
            End If
            ' Routes the completion through OnGetDataFromDataSourceControlOperationCompleted once
            ' the field above is set.
            Me.InvokeAsync("GetDataFromDataSourceControl", New Object() {strDataSourceControlId, strViewFields}, Me.GetDataFromDataSourceControlOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDataFromDataSourceControlOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDataFromDataSourceControlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' TokenResultCompletedEventArgs wraps the Results, Error, Cancelled and UserState
                ' for GetDataFromDataSourceControlCompleted.
                RaiseEvent GetDataFromDataSourceControlCompleted(Me, New TokenResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/FetchLegalWorkflowActions", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FetchLegalWorkflowActions() As String
            ' New Object(-1) {} is an empty array, because this operation takes no parameters.
            Dim results() As Object = Invoke("FetchLegalWorkflowActions", New Object(-1) {})
            ' The reply is read from the first result element and cast to String, even though no
            ' values were sent.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginFetchLegalWorkflowActions(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' This operation takes no parameters, so only the callback and state follow.
            Return BeginInvoke("FetchLegalWorkflowActions", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndFetchLegalWorkflowActions(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' Cast rule as in FetchLegalWorkflowActions; the argument is the IAsyncResult from
            ' BeginFetchLegalWorkflowActions.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FetchLegalWorkflowActionsAsync()
            ' The state is the only remaining argument, so the parameterless form forwards
            ' Nothing.
            Me.FetchLegalWorkflowActionsAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FetchLegalWorkflowActionsAsync(ByVal userState As Object)
            If (Me.FetchLegalWorkflowActionsOperationCompleted Is Nothing) Then
                Me.FetchLegalWorkflowActionsOperationCompleted = AddressOf Me.OnFetchLegalWorkflowActionsOperationCompleted
            End If
            ' The empty argument array is still required, and it must stay empty to match an
            ' operation without parameters.
            Me.InvokeAsync("FetchLegalWorkflowActions", New Object(-1) {}, Me.FetchLegalWorkflowActionsOperationCompleted, userState)
        End Sub
        
        Private Sub OnFetchLegalWorkflowActionsOperationCompleted(ByVal arg As Object)
            If (Not (Me.FetchLegalWorkflowActionsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' CodeResultCompletedEventArgs carries the Results for
                ' FetchLegalWorkflowActionsCompleted handlers.
                RaiseEvent FetchLegalWorkflowActionsCompleted(Me, New CodeResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/ValidateWorkflowMarkupAndCreateSupportObjects", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateWorkflowMarkupAndCreateSupportObjects(ByVal startDesignerScript As String, ByVal endDesignerScript As String, ByVal siteUrl As String, ByVal listUrl As String) As String
            ' The four values are sent in this order: the start script, the end script, the site
            ' and the list.
            Dim results() As Object = Invoke("ValidateWorkflowMarkupAndCreateSupportObjects", New Object() {startDesignerScript, endDesignerScript, siteUrl,  _
                        listUrl})
            ' The single string reply is cast from the first result element; a non-string reply
            ' throws InvalidCastException.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginValidateWorkflowMarkupAndCreateSupportObjects(ByVal startDesignerScript As String, ByVal endDesignerScript As String, ByVal siteUrl As String, ByVal listUrl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The same four values in the same order as the blocking call, then callback and
            ' state.
            Return BeginInvoke("ValidateWorkflowMarkupAndCreateSupportObjects", New Object() {startDesignerScript, endDesignerScript, siteUrl, listUrl}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndValidateWorkflowMarkupAndCreateSupportObjects(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' Returns the first reply element as a String after EndInvoke completes.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateWorkflowMarkupAndCreateSupportObjectsAsync(ByVal startDesignerScript As String, ByVal endDesignerScript As String, ByVal siteUrl As String, ByVal listUrl As String)
            ' Forwards the four strings unchanged and adds a Nothing state.
            Me.ValidateWorkflowMarkupAndCreateSupportObjectsAsync(startDesignerScript, endDesignerScript, siteUrl, listUrl, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidateWorkflowMarkupAndCreateSupportObjectsAsync(ByVal startDesignerScript As String, ByVal endDesignerScript As String, ByVal siteUrl As String, ByVal listUrl As String, ByVal userState As Object)
            If (Me.ValidateWorkflowMarkupAndCreateSupportObjectsOperationCompleted Is Nothing) Then
                Me.ValidateWorkflowMarkupAndCreateSupportObjectsOperationCompleted = AddressOf Me.OnValidateWorkflowMarkupAndCreateSupportObjectsOperationCompleted
            End If
            ' The argument order here has to match the blocking form's: start script, end script,
            ' site, list.
            Me.InvokeAsync("ValidateWorkflowMarkupAndCreateSupportObjects", New Object() {startDesignerScript, endDesignerScript, siteUrl, listUrl}, Me.ValidateWorkflowMarkupAndCreateSupportObjectsOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateWorkflowMarkupAndCreateSupportObjectsOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateWorkflowMarkupAndCreateSupportObjectsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' MessageResultCompletedEventArgs is handed the Results, Error, Cancelled and
                ' UserState for ValidateWorkflowMarkupAndCreateSupportObjectsCompleted.
                RaiseEvent ValidateWorkflowMarkupAndCreateSupportObjectsCompleted(Me, New MessageResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/AssociateWorkflowMarkup", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AssociateWorkflowMarkup(ByVal bstrDefn As String, ByVal bstrRules As String) As String
            ' bstrDefn is sent before bstrRules. Both strings are passed as given, and their
            ' contents are not checked here.
            Dim results() As Object = Invoke("AssociateWorkflowMarkup", New Object() {bstrDefn, bstrRules})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginAssociateWorkflowMarkup(ByVal bstrDefn As String, ByVal bstrRules As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The two-value array keeps the same order as AssociateWorkflowMarkup.
            Return BeginInvoke("AssociateWorkflowMarkup", New Object() {bstrDefn, bstrRules}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndAssociateWorkflowMarkup(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' The first element of EndInvoke's array is cast to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AssociateWorkflowMarkupAsync(ByVal bstrDefn As String, ByVal bstrRules As String)
            ' Forwards the definition and rules with a Nothing state.
            Me.AssociateWorkflowMarkupAsync(bstrDefn, bstrRules, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AssociateWorkflowMarkupAsync(ByVal bstrDefn As String, ByVal bstrRules As String, ByVal userState As Object)
            If (Me.AssociateWorkflowMarkupOperationCompleted Is Nothing) Then
                Me.AssociateWorkflowMarkupOperationCompleted = AddressOf Me.OnAssociateWorkflowMarkupOperationCompleted
            End If
            ' Sends the definition and rules and completes through
            ' OnAssociateWorkflowMarkupOperationCompleted.
            Me.InvokeAsync("AssociateWorkflowMarkup", New Object() {bstrDefn, bstrRules}, Me.AssociateWorkflowMarkupOperationCompleted, userState)
        End Sub
        
        Private Sub OnAssociateWorkflowMarkupOperationCompleted(ByVal arg As Object)
            If (Not (Me.AssociateWorkflowMarkupCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' TitleResultCompletedEventArgs wraps the reply for
                ' AssociateWorkflowMarkupCompleted handlers.
                RaiseEvent AssociateWorkflowMarkupCompleted(Me, New TitleResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/RemoveWorkflowAssociation", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RemoveWorkflowAssociation(ByVal listName As String, ByVal lstAssociationType As String) As String
            ' listName goes first and the association type second, both as plain strings.
            Dim results() As Object = Invoke("RemoveWorkflowAssociation", New Object() {listName, lstAssociationType})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginRemoveWorkflowAssociation(ByVal listName As String, ByVal lstAssociationType As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same two-value array as the blocking form.
            Return BeginInvoke("RemoveWorkflowAssociation", New Object() {listName, lstAssociationType}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndRemoveWorkflowAssociation(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' Casts the first reply element to String after EndInvoke completes.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RemoveWorkflowAssociationAsync(ByVal listName As String, ByVal lstAssociationType As String)
            ' Forwards both strings with Nothing as the state.
            Me.RemoveWorkflowAssociationAsync(listName, lstAssociationType, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RemoveWorkflowAssociationAsync(ByVal listName As String, ByVal lstAssociationType As String, ByVal userState As Object)
            If (Me.RemoveWorkflowAssociationOperationCompleted Is Nothing) Then
                Me.RemoveWorkflowAssociationOperationCompleted = AddressOf Me.OnRemoveWorkflowAssociationOperationCompleted
            End If
            ' Sends listName and the association type, completing through the field set above.
            Me.InvokeAsync("RemoveWorkflowAssociation", New Object() {listName, lstAssociationType}, Me.RemoveWorkflowAssociationOperationCompleted, userState)
        End Sub
        
        Private Sub OnRemoveWorkflowAssociationOperationCompleted(ByVal arg As Object)
            If (Not (Me.RemoveWorkflowAssociationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' SummaryResultCompletedEventArgs passes the Results to
                ' RemoveWorkflowAssociationCompleted handlers.
                RaiseEvent RemoveWorkflowAssociationCompleted(Me, New SummaryResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/ConvertWebPartFormat", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConvertWebPartFormat(ByVal strWebPartXml As String, ByVal conversionOption As FormatConversionOption) As String
            ' conversionOption is a FormatConversionOption enum value; the XML serializer writes
            ' enum values by member name.
            Dim results() As Object = Invoke("ConvertWebPartFormat", New Object() {strWebPartXml, conversionOption})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginConvertWebPartFormat(ByVal strWebPartXml As String, ByVal conversionOption As FormatConversionOption, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The same XML string and enum value, in the same order, followed by callback and
            ' state.
            Return BeginInvoke("ConvertWebPartFormat", New Object() {strWebPartXml, conversionOption}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndConvertWebPartFormat(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' Casts the first reply element to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConvertWebPartFormatAsync(ByVal strWebPartXml As String, ByVal conversionOption As FormatConversionOption)
            ' Forwards the XML and conversion option with Nothing as the state.
            Me.ConvertWebPartFormatAsync(strWebPartXml, conversionOption, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConvertWebPartFormatAsync(ByVal strWebPartXml As String, ByVal conversionOption As FormatConversionOption, ByVal userState As Object)
            If (Me.ConvertWebPartFormatOperationCompleted Is Nothing) Then
                Me.ConvertWebPartFormatOperationCompleted = AddressOf Me.OnConvertWebPartFormatOperationCompleted
            End If
            ' Sends the XML string and the enum value and routes the completion through
            ' OnConvertWebPartFormatOperationCompleted.
            Me.InvokeAsync("ConvertWebPartFormat", New Object() {strWebPartXml, conversionOption}, Me.ConvertWebPartFormatOperationCompleted, userState)
        End Sub
        
        Private Sub OnConvertWebPartFormatOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConvertWebPartFormatCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' DescriptionResultCompletedEventArgs carries the Results to
                ' ConvertWebPartFormatCompleted handlers.
                RaiseEvent ConvertWebPartFormatCompleted(Me, New DescriptionResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetAssemblyMetaData", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAssemblyMetaData(ByVal strAssemblyName As String, ByVal strClassLookup As String) As String
            ' The assembly name is sent first and the class lookup second.
            Dim results() As Object = Invoke("GetAssemblyMetaData", New Object() {strAssemblyName, strClassLookup})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetAssemblyMetaData(ByVal strAssemblyName As String, ByVal strClassLookup As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same two-value array as GetAssemblyMetaData.
            Return BeginInvoke("GetAssemblyMetaData", New Object() {strAssemblyName, strClassLookup}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetAssemblyMetaData(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' The first element of EndInvoke's array is returned as a String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAssemblyMetaDataAsync(ByVal strAssemblyName As String, ByVal strClassLookup As String)
            ' Forwards both strings with a Nothing state.
            Me.GetAssemblyMetaDataAsync(strAssemblyName, strClassLookup, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAssemblyMetaDataAsync(ByVal strAssemblyName As String, ByVal strClassLookup As String, ByVal userState As Object)
            If (Me.GetAssemblyMetaDataOperationCompleted Is Nothing) Then
                Me.GetAssemblyMetaDataOperationCompleted = AddressOf Me.OnGetAssemblyMetaDataOperationCompleted
            End If
            ' Completion goes through the delegate stored in
            ' GetAssemblyMetaDataOperationCompleted.
            Me.InvokeAsync("GetAssemblyMetaData", New Object() {strAssemblyName, strClassLookup}, Me.GetAssemblyMetaDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAssemblyMetaDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAssemblyMetaDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UrlResultCompletedEventArgs wraps the reply for GetAssemblyMetaDataCompleted
                ' handlers.
                RaiseEvent GetAssemblyMetaDataCompleted(Me, New UrlResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetBindingResourceData", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetBindingResourceData(ByVal strWebPartXml As String) As String
            ' Only the web part XML string is sent. It is passed as a string value and is not
            ' parsed on this side.
            Dim results() As Object = Invoke("GetBindingResourceData", New Object() {strWebPartXml})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetBindingResourceData(ByVal strWebPartXml As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' One-element array, then callback and state.
            Return BeginInvoke("GetBindingResourceData", New Object() {strWebPartXml}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetBindingResourceData(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' Casts the first reply element to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetBindingResourceDataAsync(ByVal strWebPartXml As String)
            ' Forwards the XML with a Nothing state.
            Me.GetBindingResourceDataAsync(strWebPartXml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetBindingResourceDataAsync(ByVal strWebPartXml As String, ByVal userState As Object)
            If (Me.GetBindingResourceDataOperationCompleted Is Nothing) Then
                Me.GetBindingResourceDataOperationCompleted = AddressOf Me.OnGetBindingResourceDataOperationCompleted
            End If
            ' Sends the XML and completes through OnGetBindingResourceDataOperationCompleted.
            Me.InvokeAsync("GetBindingResourceData", New Object() {strWebPartXml}, Me.GetBindingResourceDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetBindingResourceDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetBindingResourceDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' KeyResultCompletedEventArgs receives the Results for
                ' GetBindingResourceDataCompleted handlers.
                RaiseEvent GetBindingResourceDataCompleted(Me, New KeyResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/ExecuteProxyUpdates", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExecuteProxyUpdates(ByVal updates As String) As String
            ' The updates string is sent as one value, and the reply comes back as one string in
            ' the first result element.
            Dim results() As Object = Invoke("ExecuteProxyUpdates", New Object() {updates})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginExecuteProxyUpdates(ByVal updates As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The same single value as the blocking form, followed by callback and state.
            Return BeginInvoke("ExecuteProxyUpdates", New Object() {updates}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndExecuteProxyUpdates(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' Casts the first element of EndInvoke's array to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ExecuteProxyUpdatesAsync(ByVal updates As String)
            ' Forwards the updates string with Nothing as the state.
            Me.ExecuteProxyUpdatesAsync(updates, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ExecuteProxyUpdatesAsync(ByVal updates As String, ByVal userState As Object)
            If (Me.ExecuteProxyUpdatesOperationCompleted Is Nothing) Then
                Me.ExecuteProxyUpdatesOperationCompleted = AddressOf Me.OnExecuteProxyUpdatesOperationCompleted
            End If
            ' Sends the updates and routes the completion through the field filled above.
            Me.InvokeAsync("ExecuteProxyUpdates", New Object() {updates}, Me.ExecuteProxyUpdatesOperationCompleted, userState)
        End Sub
        
        Private Sub OnExecuteProxyUpdatesOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExecuteProxyUpdatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' NameResultCompletedEventArgs passes the Results to ExecuteProxyUpdatesCompleted
                ' handlers.
                RaiseEvent ExecuteProxyUpdatesCompleted(Me, New NameResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/AddWebPartToZone", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddWebPartToZone(ByVal webPartPage As String, ByVal strXmlDefinition As String, ByVal storage As Storage, ByVal strZoneID As String, ByVal iIndex As Integer) As System.Guid
            ' iIndex follows strZoneID as the last of the five values.
            Dim results() As Object = Invoke("AddWebPartToZone", New Object() {webPartPage, strXmlDefinition, storage, strZoneID, iIndex})
            ' The result is unboxed to a Guid, the same type that GetWebPart, SaveWebPart and
            ' DeleteWebPart take as storageKey.
            Return CType(results(0),System.Guid)
        End Function
        
        '''<remarks/>
        Public Function BeginAddWebPartToZone(ByVal webPartPage As String, ByVal strXmlDefinition As String, ByVal storage As Storage, ByVal strZoneID As String, ByVal iIndex As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The five values keep the order of the blocking form: page, XML definition, storage,
            ' zone id and index.
            Return BeginInvoke("AddWebPartToZone", New Object() {webPartPage, strXmlDefinition, storage, strZoneID, iIndex}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndAddWebPartToZone(ByVal asyncResult As System.IAsyncResult) As System.Guid
            Dim results() As Object = EndInvoke(asyncResult)
            ' The Begin/End pair returns the same Guid as AddWebPartToZone does; a reply of
            ' another type fails the cast.
            Return CType(results(0),System.Guid)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AddWebPartToZoneAsync(ByVal webPartPage As String, ByVal strXmlDefinition As String, ByVal storage As Storage, ByVal strZoneID As String, ByVal iIndex As Integer)
            ' Forwards all five values with a Nothing state.
            Me.AddWebPartToZoneAsync(webPartPage, strXmlDefinition, storage, strZoneID, iIndex, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AddWebPartToZoneAsync(ByVal webPartPage As String, ByVal strXmlDefinition As String, ByVal storage As Storage, ByVal strZoneID As String, ByVal iIndex As Integer, ByVal userState As Object)
            If (Me.AddWebPartToZoneOperationCompleted Is Nothing) Then
                Me.AddWebPartToZoneOperationCompleted = AddressOf Me.OnAddWebPartToZoneOperationCompleted
            End If
            ' The storage enum and the integer index are boxed into the object array alongside the
            ' strings.
            Me.InvokeAsync("AddWebPartToZone", New Object() {webPartPage, strXmlDefinition, storage, strZoneID, iIndex}, Me.AddWebPartToZoneOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddWebPartToZoneOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddWebPartToZoneCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' IdentifierResultCompletedEventArgs wraps the Results, which hold the Guid, for
                ' AddWebPartToZoneCompleted handlers.
                RaiseEvent AddWebPartToZoneCompleted(Me, New IdentifierResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/AddWebPart", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddWebPart(ByVal webPartPage As String, ByVal strXmlDefinition As String, ByVal storage As Storage) As System.Guid
            ' Three values are sent, the same first three as AddWebPartToZone, with no zone or
            ' index given.
            Dim results() As Object = Invoke("AddWebPart", New Object() {webPartPage, strXmlDefinition, storage})
            ' The result is unboxed to a Guid, the same type later calls take as storageKey.
            Return CType(results(0),System.Guid)
        End Function
        
        '''<remarks/>
        Public Function BeginAddWebPart(ByVal webPartPage As String, ByVal strXmlDefinition As String, ByVal storage As Storage, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The same three values as AddWebPart, then callback and state.
            Return BeginInvoke("AddWebPart", New Object() {webPartPage, strXmlDefinition, storage}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndAddWebPart(ByVal asyncResult As System.IAsyncResult) As System.Guid
            Dim results() As Object = EndInvoke(asyncResult)
            ' The first element of EndInvoke's array is unboxed to Guid; a reply of another type
            ' throws InvalidCastException.
            Return CType(results(0),System.Guid)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AddWebPartAsync(ByVal webPartPage As String, ByVal strXmlDefinition As String, ByVal storage As Storage)
            ' Forwards the page, definition and storage with Nothing as the state.
            Me.AddWebPartAsync(webPartPage, strXmlDefinition, storage, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AddWebPartAsync(ByVal webPartPage As String, ByVal strXmlDefinition As String, ByVal storage As Storage, ByVal userState As Object)
            If (Me.AddWebPartOperationCompleted Is Nothing) Then
                Me.AddWebPartOperationCompleted = AddressOf Me.OnAddWebPartOperationCompleted
            End If
            ' Sends the three values and completes through OnAddWebPartOperationCompleted.
            Me.InvokeAsync("AddWebPart", New Object() {webPartPage, strXmlDefinition, storage}, Me.AddWebPartOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddWebPartOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddWebPartCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' GuidResultCompletedEventArgs receives the Results carrying the Guid for
                ' AddWebPartCompleted handlers.
                RaiseEvent AddWebPartCompleted(Me, New GuidResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPart", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPart(ByVal webPartPage As String, ByVal storageKey As Guid, ByVal storage As Storage) As String
            ' storageKey is a Guid, such as one returned by AddWebPart or AddWebPartToZone. It is
            ' sent between the page and the storage value.
            Dim results() As Object = Invoke("GetWebPart", New Object() {webPartPage, storageKey, storage})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebPart(ByVal webPartPage As String, ByVal storageKey As Guid, ByVal storage As Storage, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The page, key and storage, in the same order as GetWebPart.
            Return BeginInvoke("GetWebPart", New Object() {webPartPage, storageKey, storage}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebPart(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' Casts the first reply element to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPartAsync(ByVal webPartPage As String, ByVal storageKey As Guid, ByVal storage As Storage)
            ' Forwards the three values with a Nothing state.
            Me.GetWebPartAsync(webPartPage, storageKey, storage, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPartAsync(ByVal webPartPage As String, ByVal storageKey As Guid, ByVal storage As Storage, ByVal userState As Object)
            If (Me.GetWebPartOperationCompleted Is Nothing) Then
                Me.GetWebPartOperationCompleted = AddressOf Me.OnGetWebPartOperationCompleted
            End If
            ' The Guid is boxed into the array and sent in second position, as in the blocking
            ' form.
            Me.InvokeAsync("GetWebPart", New Object() {webPartPage, storageKey, storage}, Me.GetWebPartOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebPartOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebPartCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' PathResultCompletedEventArgs carries the Results for GetWebPartCompleted
                ' handlers.
                RaiseEvent GetWebPartCompleted(Me, New PathResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPart2", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPart2(ByVal webPartPage As String, ByVal storageKey As Guid, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior) As String
            ' behavior follows the same three values that GetWebPart sends.
            Dim results() As Object = Invoke("GetWebPart2", New Object() {webPartPage, storageKey, storage, behavior})
            ' The first reply element is cast to String, as in GetWebPart.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebPart2(ByVal webPartPage As String, ByVal storageKey As Guid, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Four values: the three GetWebPart values plus behavior, then callback and state.
            Return BeginInvoke("GetWebPart2", New Object() {webPartPage, storageKey, storage, behavior}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebPart2(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' Casts the first element of EndInvoke's array to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPart2Async(ByVal webPartPage As String, ByVal storageKey As Guid, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior)
            ' Forwards all four values with Nothing as the state.
            Me.GetWebPart2Async(webPartPage, storageKey, storage, behavior, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPart2Async(ByVal webPartPage As String, ByVal storageKey As Guid, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior, ByVal userState As Object)
            If (Me.GetWebPart2OperationCompleted Is Nothing) Then
                Me.GetWebPart2OperationCompleted = AddressOf Me.OnGetWebPart2OperationCompleted
            End If
            ' Sends the four values and routes the completion through
            ' OnGetWebPart2OperationCompleted.
            Me.InvokeAsync("GetWebPart2", New Object() {webPartPage, storageKey, storage, behavior}, Me.GetWebPart2OperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebPart2OperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebPart2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' ValueResultCompletedEventArgs wraps the Results for GetWebPart2Completed
                ' handlers.
                RaiseEvent GetWebPart2Completed(Me, New ValueResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetCustomControlList", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCustomControlList() As System.Xml.XmlNode
            ' No parameters, so an empty array is sent and only the reply carries data.
            Dim results() As Object = Invoke("GetCustomControlList", New Object(-1) {})
            ' The result is cast to XmlNode. The caller gets the node itself, not a string to
            ' parse.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetCustomControlList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' An empty argument array, then callback and state.
            Return BeginInvoke("GetCustomControlList", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetCustomControlList(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = EndInvoke(asyncResult)
            ' The XmlNode from EndInvoke is returned as it is: Nothing stays Nothing, and a value
            ' of another type throws InvalidCastException.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetCustomControlListAsync()
            ' The only remaining argument is the state, so Nothing is forwarded.
            Me.GetCustomControlListAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetCustomControlListAsync(ByVal userState As Object)
            If (Me.GetCustomControlListOperationCompleted Is Nothing) Then
                Me.GetCustomControlListOperationCompleted = AddressOf Me.OnGetCustomControlListOperationCompleted
            End If
            ' The empty array must be kept even though there is nothing to send.
            Me.InvokeAsync("GetCustomControlList", New Object(-1) {}, Me.GetCustomControlListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCustomControlListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCustomControlListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' NodeResultCompletedEventArgs passes the Results to GetCustomControlListCompleted
                ' handlers.
                RaiseEvent GetCustomControlListCompleted(Me, New NodeResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetSafeAssemblyInfo", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSafeAssemblyInfo() As System.Xml.XmlNode
            ' Takes no parameters, so only the reply element is read back.
            Dim results() As Object = Invoke("GetSafeAssemblyInfo", New Object(-1) {})
            ' The result is cast to XmlNode, like GetCustomControlList.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetSafeAssemblyInfo(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' An empty argument array followed by callback and state.
            Return BeginInvoke("GetSafeAssemblyInfo", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetSafeAssemblyInfo(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = EndInvoke(asyncResult)
            ' Returns the first reply element as an XmlNode.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSafeAssemblyInfoAsync()
            ' Forwards Nothing as the state.
            Me.GetSafeAssemblyInfoAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSafeAssemblyInfoAsync(ByVal userState As Object)
            If (Me.GetSafeAssemblyInfoOperationCompleted Is Nothing) Then
                Me.GetSafeAssemblyInfoOperationCompleted = AddressOf Me.OnGetSafeAssemblyInfoOperationCompleted
            End If
            ' Sends an empty array and completes through OnGetSafeAssemblyInfoOperationCompleted.
            Me.InvokeAsync("GetSafeAssemblyInfo", New Object(-1) {}, Me.GetSafeAssemblyInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSafeAssemblyInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSafeAssemblyInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' ElementResultCompletedEventArgs carries the Results for
                ' GetSafeAssemblyInfoCompleted handlers.
                RaiseEvent GetSafeAssemblyInfoCompleted(Me, New ElementResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPartProperties", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPartProperties(ByVal strWebPartXML As String, ByVal storage As Storage) As System.Xml.XmlNode
            ' The XML string goes first and the storage enum second.
            Dim results() As Object = Invoke("GetWebPartProperties", New Object() {strWebPartXML, storage})
            ' The properties come back as an XmlNode rather than a string.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebPartProperties(ByVal strWebPartXML As String, ByVal storage As Storage, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The same two values, then callback and state.
            Return BeginInvoke("GetWebPartProperties", New Object() {strWebPartXML, storage}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebPartProperties(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = EndInvoke(asyncResult)
            ' Casts the first element of EndInvoke's array to XmlNode.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPartPropertiesAsync(ByVal strWebPartXML As String, ByVal storage As Storage)
            ' Forwards the XML and storage with a Nothing state.
            Me.GetWebPartPropertiesAsync(strWebPartXML, storage, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPartPropertiesAsync(ByVal strWebPartXML As String, ByVal storage As Storage, ByVal userState As Object)
            If (Me.GetWebPartPropertiesOperationCompleted Is Nothing) Then
                Me.GetWebPartPropertiesOperationCompleted = AddressOf Me.OnGetWebPartPropertiesOperationCompleted
            End If
            ' Sends the two values and routes the completion through the field filled above.
            Me.InvokeAsync("GetWebPartProperties", New Object() {strWebPartXML, storage}, Me.GetWebPartPropertiesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebPartPropertiesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebPartPropertiesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' AttributeResultCompletedEventArgs wraps the Results for
                ' GetWebPartPropertiesCompleted handlers.
                RaiseEvent GetWebPartPropertiesCompleted(Me, New AttributeResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPartProperties2", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPartProperties2(ByVal strWebPartXML As String, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior) As System.Xml.XmlNode
            ' Three values: the XML, storage and behavior.
            Dim results() As Object = Invoke("GetWebPartProperties2", New Object() {strWebPartXML, storage, behavior})
            ' This returns the same XmlNode shape as GetWebPartProperties, with behavior sent as
            ' the third value.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebPartProperties2(ByVal strWebPartXML As String, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The same three values as GetWebPartProperties2, then callback and state.
            Return BeginInvoke("GetWebPartProperties2", New Object() {strWebPartXML, storage, behavior}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebPartProperties2(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = EndInvoke(asyncResult)
            ' Returns the first reply element cast to XmlNode.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPartProperties2Async(ByVal strWebPartXML As String, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior)
            ' Forwards the three values with Nothing as the state.
            Me.GetWebPartProperties2Async(strWebPartXML, storage, behavior, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPartProperties2Async(ByVal strWebPartXML As String, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior, ByVal userState As Object)
            If (Me.GetWebPartProperties2OperationCompleted Is Nothing) Then
                Me.GetWebPartProperties2OperationCompleted = AddressOf Me.OnGetWebPartProperties2OperationCompleted
            End If
            ' Sends the three values and completes through
            ' OnGetWebPartProperties2OperationCompleted.
            Me.InvokeAsync("GetWebPartProperties2", New Object() {strWebPartXML, storage, behavior}, Me.GetWebPartProperties2OperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebPartProperties2OperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebPartProperties2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' FragmentResultCompletedEventArgs passes the Results to
                ' GetWebPartProperties2Completed handlers.
                RaiseEvent GetWebPartProperties2Completed(Me, New FragmentResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/SaveWebPart", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SaveWebPart(ByVal webpartPage As String, ByVal storageKey As Guid, ByVal strWebPartXml As String, ByVal storage As Storage)
            ' This operation returns nothing, so the result array from Invoke is ignored. Success
            ' is shown only by the absence of an exception.
            Me.Invoke("SaveWebPart", New Object() {webpartPage, storageKey, strWebPartXml, storage})
        End Sub
        
        '''<remarks/>
        Public Function BeginSaveWebPart(ByVal webpartPage As String, ByVal storageKey As Guid, ByVal strWebPartXml As String, ByVal storage As Storage, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Four values in the same order as SaveWebPart: page, key, XML and storage.
            Return BeginInvoke("SaveWebPart", New Object() {webpartPage, storageKey, strWebPartXml, storage}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndSaveWebPart(ByVal asyncResult As System.IAsyncResult)
            ' Call this even though no value comes back, because it is where a failure of the call
            ' is rethrown.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveWebPartAsync(ByVal webpartPage As String, ByVal storageKey As Guid, ByVal strWebPartXml As String, ByVal storage As Storage)
            ' Forwards the four values with a Nothing state.
            Me.SaveWebPartAsync(webpartPage, storageKey, strWebPartXml, storage, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveWebPartAsync(ByVal webpartPage As String, ByVal storageKey As Guid, ByVal strWebPartXml As String, ByVal storage As Storage, ByVal userState As Object)
            If (Me.SaveWebPartOperationCompleted Is Nothing) Then
                Me.SaveWebPartOperationCompleted = AddressOf Me.OnSaveWebPartOperationCompleted
            End If
            ' Sends the four values. The completion reports success or failure only, with no
            ' result.
            Me.InvokeAsync("SaveWebPart", New Object() {webpartPage, storageKey, strWebPartXml, storage}, Me.SaveWebPartOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveWebPartOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveWebPartCompletedEvent) Is Nothing) Then
                ' The cast still gives access to Error, Cancelled and UserState, although Results
                ' is not used for this operation.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Operations without a return value report through plain AsyncCompletedEventArgs,
                ' which carry no Results.
                RaiseEvent SaveWebPartCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/SaveWebPart2", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SaveWebPart2(ByVal webpartPage As String, ByVal storageKey As Guid, ByVal strWebPartXml As String, ByVal storage As Storage, ByVal allUsersScope As Boolean)
            ' allUsersScope is sent as the fifth value, after storage.
            Me.Invoke("SaveWebPart2", New Object() {webpartPage, storageKey, strWebPartXml, storage, allUsersScope})
        End Sub
        
        '''<remarks/>
        Public Function BeginSaveWebPart2(ByVal webpartPage As String, ByVal storageKey As Guid, ByVal strWebPartXml As String, ByVal storage As Storage, ByVal allUsersScope As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Five values in the same order as SaveWebPart2, ending with the allUsersScope
            ' Boolean.
            Return BeginInvoke("SaveWebPart2", New Object() {webpartPage, storageKey, strWebPartXml, storage, allUsersScope}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndSaveWebPart2(ByVal asyncResult As System.IAsyncResult)
            ' No value is returned, but calling this is the only way a Begin/End caller observes a
            ' failure of SaveWebPart2.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveWebPart2Async(ByVal webpartPage As String, ByVal storageKey As Guid, ByVal strWebPartXml As String, ByVal storage As Storage, ByVal allUsersScope As Boolean)
            ' Forwards all five values with Nothing as the state.
            Me.SaveWebPart2Async(webpartPage, storageKey, strWebPartXml, storage, allUsersScope, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveWebPart2Async(ByVal webpartPage As String, ByVal storageKey As Guid, ByVal strWebPartXml As String, ByVal storage As Storage, ByVal allUsersScope As Boolean, ByVal userState As Object)
            If (Me.SaveWebPart2OperationCompleted Is Nothing) Then
                Me.SaveWebPart2OperationCompleted = AddressOf Me.OnSaveWebPart2OperationCompleted
            End If
            ' Sends the five values and completes through OnSaveWebPart2OperationCompleted.
            Me.InvokeAsync("SaveWebPart2", New Object() {webpartPage, storageKey, strWebPartXml, storage, allUsersScope}, Me.SaveWebPart2OperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveWebPart2OperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveWebPart2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Plain AsyncCompletedEventArgs again, handed to handlers of the
                ' BaseCompletedEventHandler type.
                RaiseEvent SaveWebPart2Completed(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/DeleteWebPart", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteWebPart(ByVal webpartpage As String, ByVal storageKey As Guid, ByVal storage As Storage)
            ' This operation has no return value, so success is shown only by the absence of an
            ' exception.
            Me.Invoke("DeleteWebPart", New Object() {webpartpage, storageKey, storage})
        End Sub
        
        '''<remarks/>
        Public Function BeginDeleteWebPart(ByVal webpartpage As String, ByVal storageKey As Guid, ByVal storage As Storage, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Page, key and storage, in the same order as DeleteWebPart.
            Return BeginInvoke("DeleteWebPart", New Object() {webpartpage, storageKey, storage}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndDeleteWebPart(ByVal asyncResult As System.IAsyncResult)
            ' A failed delete surfaces here as an exception, because no value comes back to check.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteWebPartAsync(ByVal webpartpage As String, ByVal storageKey As Guid, ByVal storage As Storage)
            ' Forwards the three values with a Nothing state.
            Me.DeleteWebPartAsync(webpartpage, storageKey, storage, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteWebPartAsync(ByVal webpartpage As String, ByVal storageKey As Guid, ByVal storage As Storage, ByVal userState As Object)
            If (Me.DeleteWebPartOperationCompleted Is Nothing) Then
                Me.DeleteWebPartOperationCompleted = AddressOf Me.OnDeleteWebPartOperationCompleted
            End If
            ' Sends the page, the Guid key and storage. The outcome arrives only through
            ' DeleteWebPartCompleted.
            Me.InvokeAsync("DeleteWebPart", New Object() {webpartpage, storageKey, storage}, Me.DeleteWebPartOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteWebPartOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteWebPartCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only Error and Cancelled tell a handler whether the delete succeeded.
                RaiseEvent DeleteWebPartCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPartPageConnectionInfo", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPartPageConnectionInfo(ByVal strProviderId As String, ByVal strConsumerId As String, ByVal strProviderConnectionPointId As String, ByVal strConsumerConnectionPointId As String) As String
            ' The provider values come before the consumer values, both for the ids and for the
            ' connection point ids.
            Dim results() As Object = Invoke("GetWebPartPageConnectionInfo", New Object() {strProviderId, strConsumerId, strProviderConnectionPointId,  _
                        strConsumerConnectionPointId})
            ' The first reply element is cast to String; a reply of another type throws
            ' InvalidCastException.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebPartPageConnectionInfo(ByVal strProviderId As String, ByVal strConsumerId As String, ByVal strProviderConnectionPointId As String, ByVal strConsumerConnectionPointId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The four ids keep the order of the blocking form, then callback and state.
            Return BeginInvoke("GetWebPartPageConnectionInfo", New Object() {strProviderId, strConsumerId, strProviderConnectionPointId, strConsumerConnectionPointId}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebPartPageConnectionInfo(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' Returns the first element of EndInvoke's array as a String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPartPageConnectionInfoAsync(ByVal strProviderId As String, ByVal strConsumerId As String, ByVal strProviderConnectionPointId As String, ByVal strConsumerConnectionPointId As String)
            ' Forwards the four ids with Nothing as the state.
            Me.GetWebPartPageConnectionInfoAsync(strProviderId, strConsumerId, strProviderConnectionPointId, strConsumerConnectionPointId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPartPageConnectionInfoAsync(ByVal strProviderId As String, ByVal strConsumerId As String, ByVal strProviderConnectionPointId As String, ByVal strConsumerConnectionPointId As String, ByVal userState As Object)
            If (Me.GetWebPartPageConnectionInfoOperationCompleted Is Nothing) Then
                Me.GetWebPartPageConnectionInfoOperationCompleted = AddressOf Me.OnGetWebPartPageConnectionInfoOperationCompleted
            End If
            ' Sends the four ids in provider-then-consumer order and routes the completion through
            ' the field above.
            Me.InvokeAsync("GetWebPartPageConnectionInfo", New Object() {strProviderId, strConsumerId, strProviderConnectionPointId, strConsumerConnectionPointId}, Me.GetWebPartPageConnectionInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebPartPageConnectionInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebPartPageConnectionInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' ContentResultCompletedEventArgs carries the Results for
                ' GetWebPartPageConnectionInfoCompleted handlers.
                RaiseEvent GetWebPartPageConnectionInfoCompleted(Me, New ContentResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPartCrossPageCompatibility", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPartCrossPageCompatibility(ByVal webPartPage As String, ByVal connectionPointId As String, ByVal providerId As String, ByVal providerClass As String, ByVal consumerId As String, ByVal consumerClass As String) As String
            ' The six values keep the order webPartPage, connectionPointId, then the provider
            ' pair, then the consumer pair.
            Dim results() As Object = Invoke("GetWebPartCrossPageCompatibility", New Object() {webPartPage, connectionPointId, providerId, providerClass,  _
                        consumerId, consumerClass})
            ' The reply is cast from the first result element to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebPartCrossPageCompatibility(ByVal webPartPage As String, ByVal connectionPointId As String, ByVal providerId As String, ByVal providerClass As String, ByVal consumerId As String, ByVal consumerClass As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The same six values as the blocking form, then callback and state.
            Return BeginInvoke("GetWebPartCrossPageCompatibility", New Object() {webPartPage, connectionPointId, providerId, providerClass, consumerId, consumerClass}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebPartCrossPageCompatibility(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = EndInvoke(asyncResult)
            ' Casts the first element of EndInvoke's array to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPartCrossPageCompatibilityAsync(ByVal webPartPage As String, ByVal connectionPointId As String, ByVal providerId As String, ByVal providerClass As String, ByVal consumerId As String, ByVal consumerClass As String)
            ' Forwards all six values with a Nothing state.
            Me.GetWebPartCrossPageCompatibilityAsync(webPartPage, connectionPointId, providerId, providerClass, consumerId, consumerClass, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPartCrossPageCompatibilityAsync(ByVal webPartPage As String, ByVal connectionPointId As String, ByVal providerId As String, ByVal providerClass As String, ByVal consumerId As String, ByVal consumerClass As String, ByVal userState As Object)
            If (Me.GetWebPartCrossPageCompatibilityOperationCompleted Is Nothing) Then
                Me.GetWebPartCrossPageCompatibilityOperationCompleted = AddressOf Me.OnGetWebPartCrossPageCompatibilityOperationCompleted
            End If
            ' Sends the six values and completes through
            ' OnGetWebPartCrossPageCompatibilityOperationCompleted.
            Me.InvokeAsync("GetWebPartCrossPageCompatibility", New Object() {webPartPage, connectionPointId, providerId, providerClass, consumerId, consumerClass}, Me.GetWebPartCrossPageCompatibilityOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebPartCrossPageCompatibilityOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebPartCrossPageCompatibilityCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' ReasonResultCompletedEventArgs wraps the Results for
                ' GetWebPartCrossPageCompatibilityCompleted handlers.
                RaiseEvent GetWebPartCrossPageCompatibilityCompleted(Me, New ReasonResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' The base CancelAsync is protected, and this makes it callable from outside. It
            ' cancels only the pending call started with the same userState, and that call's
            ' completed event then reports Cancelled.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an address counts as local for the credential rule. It must parse as an
        ''' absolute Uri whose host equals localhost, compared ordinally and ignoring case, and
        ''' whose port is 1024 or higher. The constructor and the ServiceUrl setter both call it.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A null or empty address is treated as not local, so an unset address never turns
            ' default credentials on.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' For Nothing, the method returns here before the Uri constructor, which would
                ' otherwise throw ArgumentNullException.
                Return false
            End If
            ' New Uri throws UriFormatException for a relative or malformed address, and nothing
            ' in this class catches it.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Port is the explicit port or, if none is given, the scheme's default. An http
            ' address on localhost with no port gives 80 and fails the test, while port 8080 on
            ' the same host passes. The host test is a plain name match, so a loopback IP or the
            ' machine's own name does not count as local.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Both conditions held, so the address counts as local.
                Return true
            End If
            ' Any other host, or localhost on a port below 1024, counts as not local.
            Return false
        End Function
    End Class
    
End Namespace
