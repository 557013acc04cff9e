' Acts as a SOAP client for the SharePoint web part pages service. Each service operation is
' offered three ways: a blocking call, a Begin/End pair, and an event-based Async call. All three
' hand the operation name and an ordered argument array to the SoapHttpClientProtocol base, which
' builds the SOAP message from the attributes on the blocking method. Event-based calls cache one
' completion delegate per operation, and that delegate turns the base's untyped completion
' arguments into the operation's public Completed event. The endpoint URL comes from application
' settings, and the shadowed Url and UseDefaultCredentials properties keep default credentials on
' only while the URL stays local and the caller hasn't chosen otherwise. Every outgoing request
' passes through GetWebRequest, which adds a forms-auth acceptance header controlled by the
' IHttpWebRequestConfiguration flag.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting.WebPartPagesManagement
    
    ''' <summary>
    ''' The binding name and namespace in these attributes must match the service description,
    ''' because the base class uses them to build the SOAP action and element namespaces for every
    ''' operation below. DebuggerStepThrough makes step-into skip the members of this class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WebPartPagesWebServiceSoap", [Namespace]:="http://microsoft.com/sharepoint/webpartpages")>  _
    Public Class WebPartPagesWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements IHttpWebRequestConfiguration
        
        ''' <summary>
        ''' Backs the write-only IncludeFormsAuthAcceptedHeader property. It starts False, so until
        ''' a caller sets it every request carries the header value "f". It is read afresh in
        ''' GetWebRequest for each request, so a change affects only requests built after it.
        ''' </summary>
        Private _IncludeFormsAuthAcceptedHeader As Boolean
        
        ''' <summary>
        ''' Completion delegate for GetWebPartPageDocumentAsync. It stays Nothing until that method
        ''' first runs, then points at OnGetWebPartPageDocumentOperationCompleted for the life of
        ''' the proxy.
        ''' </summary>
        Private GetWebPartPageDocumentOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback used by GetWebPartPageAsync. It is filled on first use and reused for
        ''' every later event-based GetWebPartPage call.
        ''' </summary>
        Private GetWebPartPageOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Lazily created callback that routes completed RenderWebPartForEdit async calls to the
        ''' RenderWebPartForEditCompleted event.
        ''' </summary>
        Private RenderWebPartForEditOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the delegate that GetXmlDataFromDataSourceAsync passes to InvokeAsync. It is
        ''' created only when that overload is first called.
        ''' </summary>
        Private GetXmlDataFromDataSourceOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion callback for the GetFormCapabilityFromDataSourceControl async call. It
        ''' is assigned once and never cleared.
        ''' </summary>
        Private GetFormCapabilityFromDataSourceControlOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate that GetExpandedListViewXmlAsync passes to the base. It points at the handler
        ''' that raises GetExpandedListViewXmlCompleted.
        ''' </summary>
        Private GetExpandedListViewXmlOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for GetDataFromDataSourceControlAsync. It stays Nothing until that
        ''' operation is first started asynchronously.
        ''' </summary>
        Private GetDataFromDataSourceControlOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for the parameterless FetchLegalWorkflowActions operation when it is
        ''' started through the event-based overloads.
        ''' </summary>
        Private FetchLegalWorkflowActionsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for ValidateWorkflowMarkupAndCreateSupportObjectsAsync. It is
        ''' created on first call and reused for all later calls.
        ''' </summary>
        Private ValidateWorkflowMarkupAndCreateSupportObjectsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback that forwards finished AssociateWorkflowMarkup async calls to the matching
        ''' Completed event.
        ''' </summary>
        Private AssociateWorkflowMarkupOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Lazily assigned callback for RemoveWorkflowAssociationAsync. Its pattern mirrors the
        ''' AssociateWorkflowMarkup field.
        ''' </summary>
        Private RemoveWorkflowAssociationOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for ConvertWebPartFormatAsync. It is set on first use.
        ''' </summary>
        Private ConvertWebPartFormatOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached delegate that routes GetAssemblyMetaData async completions to
        ''' GetAssemblyMetaDataCompleted.
        ''' </summary>
        Private GetAssemblyMetaDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback used by GetBindingResourceDataAsync. It is created the first time
        ''' that overload runs.
        ''' </summary>
        Private GetBindingResourceDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for ExecuteProxyUpdatesAsync completions. It is filled lazily and reused across
        ''' calls.
        ''' </summary>
        Private ExecuteProxyUpdatesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for AddWebPartToZoneAsync. Its handler carries the Guid result into
        ''' AddWebPartToZoneCompletedEventArgs.
        ''' </summary>
        Private AddWebPartToZoneOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for AddWebPartAsync. It is created on first use, like the other
        ''' callbacks in this list.
        ''' </summary>
        Private AddWebPartOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback that GetWebPartAsync hands to InvokeAsync. It points at
        ''' OnGetWebPartOperationCompleted.
        ''' </summary>
        Private GetWebPartOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion callback for the GetWebPart2 variant, which differs from GetWebPart by
        ''' its extra behavior argument.
        ''' </summary>
        Private GetWebPart2OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for the parameterless GetCustomControlList operation when it is
        ''' called asynchronously.
        ''' </summary>
        Private GetCustomControlListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Lazily created callback routing GetSafeAssemblyInfo async results to their event.
        ''' </summary>
        Private GetSafeAssemblyInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for GetWebPartPropertiesAsync. It is filled on first call.
        ''' </summary>
        Private GetWebPartPropertiesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for GetWebPartProperties2Async, kept separate from the
        ''' GetWebPartProperties field so the two events stay distinct.
        ''' </summary>
        Private GetWebPartProperties2OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for SaveWebPartAsync. Its handler raises a plain
        ''' AsyncCompletedEventArgs because the operation returns nothing.
        ''' </summary>
        Private SaveWebPartOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for SaveWebPart2Async completions. Like SaveWebPart, it carries no result
        ''' value.
        ''' </summary>
        Private SaveWebPart2OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion callback for DeleteWebPartAsync, which also has no result.
        ''' </summary>
        Private DeleteWebPartOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetWebPartPageConnectionInfoAsync. It is created on first use.
        ''' </summary>
        Private GetWebPartPageConnectionInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for GetWebPartCrossPageCompatibilityAsync, the operation with the
        ''' longest argument list here.
        ''' </summary>
        Private GetWebPartCrossPageCompatibilityOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether the credential choice belongs to the caller rather than to the local-URL
        ''' default. The Url setter only undoes UseDefaultCredentials while this is False. The
        ''' constructor leaves it False only when the configured URL is local, and any later write
        ''' to UseDefaultCredentials sets it True.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' Runs the SoapHttpClientProtocol constructor first, so base state exists before the
            ' shadowed Url setter below reads MyBase.Url.
            MyBase.New
            ' The endpoint comes from the application settings entry. The assignment goes through
            ' the shadowed Url setter, so its local-to-remote credential check already applies to
            ' this first value.
            Me.Url = My.MySettings.Default.Pelvera_SharePoint_Remoting_WebpartManagement_WebPartPagesWebService
            ' For a localhost URL on a port of 1024 or higher, default credentials are turned on
            ' automatically. Any other URL leaves the base default in place and marks the choice
            ' as the caller's.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed UseDefaultCredentials setter, which also sets the
                ' explicit flag to True as a side effect.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local URL, the flag is set True, so later URL changes never touch
                ' UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows rather than Overrides the base property. Code that holds this proxy through a
        ''' SoapHttpClientProtocol or WebClientProtocol reference reaches the base Url directly and
        ''' skips the credential check in the setter.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reading the URL adds no logic; the base property is the only storage.
                Return MyBase.Url
            End Get
            Set
                ' All three tests must hold: the old URL is local, credentials were set
                ' automatically, and the new URL is not local. Example: moving from localhost:8080
                ' to a remote host after construction clears default credentials. Moving from one
                ' local port to another, or any move after the caller set UseDefaultCredentials,
                ' changes nothing. IsLocalFileSystemWebService parses both URLs, so a value that
                ' the Uri class can't parse throws here before the URL is stored.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' MyBase is used on purpose. Going through Me.UseDefaultCredentials would also
                    ' mark the flag as explicit, and this automatic reset is not the caller's
                    ' choice.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The URL is stored only after the check, because the check has to compare the old
                ' base URL with the incoming value.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed for the same reason as Url. Only writes made through this type update the
        ''' explicit flag. Writes through a base-typed reference change the credentials without
        ''' telling the Url setter.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reading passes straight through to the base value.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base property applies the process's default credentials to later requests
                ' when True.
                MyBase.UseDefaultCredentials = value
                ' The flag is set for True and False alike. Any caller assignment, even one
                ' repeating the current value, stops the Url setter from changing credentials
                ' afterwards.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event GetWebPartPageDocumentCompleted As GetWebPartPageDocumentCompletedEventHandler
        
        '''<remarks/>
        Public Event GetWebPartPageCompleted As GetWebPartPageCompletedEventHandler
        
        '''<remarks/>
        Public Event RenderWebPartForEditCompleted As RenderWebPartForEditCompletedEventHandler
        
        '''<remarks/>
        Public Event GetXmlDataFromDataSourceCompleted As GetXmlDataFromDataSourceCompletedEventHandler
        
        '''<remarks/>
        Public Event GetFormCapabilityFromDataSourceControlCompleted As GetFormCapabilityFromDataSourceControlCompletedEventHandler
        
        '''<remarks/>
        Public Event GetExpandedListViewXmlCompleted As GetExpandedListViewXmlCompletedEventHandler
        
        '''<remarks/>
        Public Event GetDataFromDataSourceControlCompleted As GetDataFromDataSourceControlCompletedEventHandler
        
        '''<remarks/>
        Public Event FetchLegalWorkflowActionsCompleted As FetchLegalWorkflowActionsCompletedEventHandler
        
        '''<remarks/>
        Public Event ValidateWorkflowMarkupAndCreateSupportObjectsCompleted As ValidateWorkflowMarkupAndCreateSupportObjectsCompletedEventHandler
        
        '''<remarks/>
        Public Event AssociateWorkflowMarkupCompleted As AssociateWorkflowMarkupCompletedEventHandler
        
        '''<remarks/>
        Public Event RemoveWorkflowAssociationCompleted As RemoveWorkflowAssociationCompletedEventHandler
        
        '''<remarks/>
        Public Event ConvertWebPartFormatCompleted As ConvertWebPartFormatCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAssemblyMetaDataCompleted As GetAssemblyMetaDataCompletedEventHandler
        
        '''<remarks/>
        Public Event GetBindingResourceDataCompleted As GetBindingResourceDataCompletedEventHandler
        
        '''<remarks/>
        Public Event ExecuteProxyUpdatesCompleted As ExecuteProxyUpdatesCompletedEventHandler
        
        '''<remarks/>
        Public Event AddWebPartToZoneCompleted As AddWebPartToZoneCompletedEventHandler
        
        '''<remarks/>
        Public Event AddWebPartCompleted As AddWebPartCompletedEventHandler
        
        '''<remarks/>
        Public Event GetWebPartCompleted As GetWebPartCompletedEventHandler
        
        '''<remarks/>
        Public Event GetWebPart2Completed As GetWebPart2CompletedEventHandler
        
        '''<remarks/>
        Public Event GetCustomControlListCompleted As GetCustomControlListCompletedEventHandler
        
        '''<remarks/>
        Public Event GetSafeAssemblyInfoCompleted As GetSafeAssemblyInfoCompletedEventHandler
        
        '''<remarks/>
        Public Event GetWebPartPropertiesCompleted As GetWebPartPropertiesCompletedEventHandler
        
        '''<remarks/>
        Public Event GetWebPartProperties2Completed As GetWebPartProperties2CompletedEventHandler
        
        '''<remarks/>
        Public Event SaveWebPartCompleted As SaveWebPartCompletedEventHandler
        
        '''<remarks/>
        Public Event SaveWebPart2Completed As SaveWebPart2CompletedEventHandler
        
        '''<remarks/>
        Public Event DeleteWebPartCompleted As DeleteWebPartCompletedEventHandler
        
        '''<remarks/>
        Public Event GetWebPartPageConnectionInfoCompleted As GetWebPartPageConnectionInfoCompletedEventHandler
        
        '''<remarks/>
        Public Event GetWebPartCrossPageCompatibilityCompleted As GetWebPartCrossPageCompatibilityCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPartPageDocument", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPartPageDocument(ByVal documentName As String) As String
            ' Invoke finds the operation's SOAP metadata by this name, so the string must match
            ' the method carrying the SoapDocumentMethod attribute. The array must list arguments
            ' in that method's parameter order. A SOAP fault from the server surfaces here as an
            ' exception, not as a return value.
            Dim results() As Object = Me.Invoke("GetWebPartPageDocument", New Object() {documentName})
            ' The base returns the response's output values as an array whose first slot holds the
            ' operation's return value. With Option Strict Off, CType converts it to the String
            ' this operation declares.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebPartPageDocument(ByVal documentName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Sends the same request without blocking. The IAsyncResult must later go to
            ' EndGetWebPartPageDocument, which is where any transport or SOAP error is rethrown.
            Return Me.BeginInvoke("GetWebPartPageDocument", New Object() {documentName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebPartPageDocument(ByVal asyncResult As System.IAsyncResult) As String
            ' EndInvoke waits if the call is still running, then yields the same results array the
            ' blocking call gets, so index 0 is again the return value.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPartPageDocumentAsync(ByVal documentName As String)
            ' Passing Nothing as userState means the completion event carries no caller token. To
            ' tell apart several concurrent calls, use the two-argument overload with a distinct
            ' state per call.
            Me.GetWebPartPageDocumentAsync(documentName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPartPageDocumentAsync(ByVal documentName As String, ByVal userState As Object)
            ' The completion delegate is created on first use and kept in the field, so later
            ' async calls reuse it instead of allocating a new one.
            If (Me.GetWebPartPageDocumentOperationCompleted Is Nothing) Then
                Me.GetWebPartPageDocumentOperationCompleted = AddressOf Me.OnGetWebPartPageDocumentOperationCompleted
            End If
            ' InvokeAsync returns at once. When the response arrives, the base posts the cached
            ' delegate through the synchronization context captured at this call, so a call
            ' started on a UI thread completes on that thread. The base also tracks pending calls
            ' by userState, which is what CancelAsync matches against.
            Me.InvokeAsync("GetWebPartPageDocument", New Object() {documentName}, Me.GetWebPartPageDocumentOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Adapts the base's untyped completion callback to the typed public event. It is reached
        ''' only through the delegate cached in GetWebPartPageDocumentOperationCompleted.
        ''' </summary>
        Private Sub OnGetWebPartPageDocumentOperationCompleted(ByVal arg As Object)
            ' GetWebPartPageDocumentCompletedEvent is the hidden backing field VB creates for the
            ' event. Checking it skips building event arguments when no handler is attached, and
            ' the response is then simply dropped.
            If (Not (Me.GetWebPartPageDocumentCompletedEvent) Is Nothing) Then
                ' The base always hands this callback an InvokeCompletedEventArgs, which holds the
                ' results array, any error, the cancelled flag and the caller's userState.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' All four values are copied across unchanged. A failed or cancelled call
                ' therefore still raises the event, and handlers must check Error and Cancelled
                ' before reading the result.
                RaiseEvent GetWebPartPageDocumentCompleted(Me, New GetWebPartPageDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPartPage", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPartPage(ByVal documentName As String, ByVal behavior As SPWebServiceBehavior) As String
            ' behavior is an SPWebServiceBehavior value. The serializer writes it as an element
            ' after documentName, because that is its position in this method's signature.
            Dim results() As Object = Me.Invoke("GetWebPartPage", New Object() {documentName, behavior})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebPartPage(ByVal documentName As String, ByVal behavior As SPWebServiceBehavior, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Each BeginGetWebPartPage call needs exactly one matching EndGetWebPartPage call to
            ' collect the string or the error.
            Return Me.BeginInvoke("GetWebPartPage", New Object() {documentName, behavior}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebPartPage(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPartPageAsync(ByVal documentName As String, ByVal behavior As SPWebServiceBehavior)
            ' Forwards to the three-argument overload with no userState, so the completion event's
            ' UserState is Nothing.
            Me.GetWebPartPageAsync(documentName, behavior, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPartPageAsync(ByVal documentName As String, ByVal behavior As SPWebServiceBehavior, ByVal userState As Object)
            ' Same lazy caching as the other operations. The field is shared by every
            ' GetWebPartPageAsync call on this proxy instance.
            If (Me.GetWebPartPageOperationCompleted Is Nothing) Then
                Me.GetWebPartPageOperationCompleted = AddressOf Me.OnGetWebPartPageOperationCompleted
            End If
            ' The argument array repeats the blocking call's order exactly; swapping documentName
            ' and behavior would send them under the wrong element names.
            Me.InvokeAsync("GetWebPartPage", New Object() {documentName, behavior}, Me.GetWebPartPageOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebPartPageOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebPartPageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args receive the raw results array; the typed result property on
                ' GetWebPartPageCompletedEventArgs is expected to read index 0 of it.
                RaiseEvent GetWebPartPageCompleted(Me, New GetWebPartPageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/RenderWebPartForEdit", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RenderWebPartForEdit(ByVal webPartXml As String) As String
            ' webPartXml travels as a string parameter, so the serializer escapes its markup as
            ' element text rather than inserting it as child XML. The server receives the original
            ' characters.
            Dim results() As Object = Me.Invoke("RenderWebPartForEdit", New Object() {webPartXml})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginRenderWebPartForEdit(ByVal webPartXml As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Non-blocking form of RenderWebPartForEdit; the rendered string is available only
            ' through EndRenderWebPartForEdit.
            Return Me.BeginInvoke("RenderWebPartForEdit", New Object() {webPartXml}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndRenderWebPartForEdit(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RenderWebPartForEditAsync(ByVal webPartXml As String)
            ' Convenience overload that leaves userState as Nothing.
            Me.RenderWebPartForEditAsync(webPartXml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RenderWebPartForEditAsync(ByVal webPartXml As String, ByVal userState As Object)
            ' The handler is bound once; this check prevents repeated AddressOf allocations on
            ' busy editors that render often.
            If (Me.RenderWebPartForEditOperationCompleted Is Nothing) Then
                Me.RenderWebPartForEditOperationCompleted = AddressOf Me.OnRenderWebPartForEditOperationCompleted
            End If
            ' The rendered result is delivered later on the RenderWebPartForEditCompleted event,
            ' not returned here.
            Me.InvokeAsync("RenderWebPartForEdit", New Object() {webPartXml}, Me.RenderWebPartForEditOperationCompleted, userState)
        End Sub
        
        Private Sub OnRenderWebPartForEditOperationCompleted(ByVal arg As Object)
            ' With no subscriber to RenderWebPartForEditCompleted, a finished call, including a
            ' failed one, goes unnoticed.
            If (Not (Me.RenderWebPartForEditCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RenderWebPartForEditCompleted(Me, New RenderWebPartForEditCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetXmlDataFromDataSource", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetXmlDataFromDataSource(ByVal queryXml As String) As String
            ' queryXml is sent as escaped text in a single element. The returned string is
            ' whatever XML text the server produced; it is not parsed here.
            Dim results() As Object = Me.Invoke("GetXmlDataFromDataSource", New Object() {queryXml})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetXmlDataFromDataSource(ByVal queryXml As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begins the request on the base's asynchronous path. The callback, if given, runs
            ' when the response or an error is ready.
            Return Me.BeginInvoke("GetXmlDataFromDataSource", New Object() {queryXml}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetXmlDataFromDataSource(ByVal asyncResult As System.IAsyncResult) As String
            ' Any fault or network error from the request is thrown from this call, not from
            ' BeginGetXmlDataFromDataSource.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetXmlDataFromDataSourceAsync(ByVal queryXml As String)
            ' Delegates to the userState overload with Nothing.
            Me.GetXmlDataFromDataSourceAsync(queryXml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetXmlDataFromDataSourceAsync(ByVal queryXml As String, ByVal userState As Object)
            ' First async call for this operation fills the cached callback; later calls skip
            ' straight to InvokeAsync.
            If (Me.GetXmlDataFromDataSourceOperationCompleted Is Nothing) Then
                Me.GetXmlDataFromDataSourceOperationCompleted = AddressOf Me.OnGetXmlDataFromDataSourceOperationCompleted
            End If
            Me.InvokeAsync("GetXmlDataFromDataSource", New Object() {queryXml}, Me.GetXmlDataFromDataSourceOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetXmlDataFromDataSourceOperationCompleted(ByVal arg As Object)
            ' The backing-field check keeps the cast and allocation from running when nobody
            ' listens.
            If (Not (Me.GetXmlDataFromDataSourceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetXmlDataFromDataSourceCompleted(Me, New GetXmlDataFromDataSourceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetFormCapabilityFromDataSourceControl", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFormCapabilityFromDataSourceControl(ByVal dscXml As String) As String
            ' dscXml is passed as one escaped string and the service's answer comes back as a
            ' string as well.
            Dim results() As Object = Me.Invoke("GetFormCapabilityFromDataSourceControl", New Object() {dscXml})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetFormCapabilityFromDataSourceControl(ByVal dscXml As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin half of the asynchronous pair; the string result is read with
            ' EndGetFormCapabilityFromDataSourceControl.
            Return Me.BeginInvoke("GetFormCapabilityFromDataSourceControl", New Object() {dscXml}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetFormCapabilityFromDataSourceControl(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetFormCapabilityFromDataSourceControlAsync(ByVal dscXml As String)
            ' Forwards with no userState.
            Me.GetFormCapabilityFromDataSourceControlAsync(dscXml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetFormCapabilityFromDataSourceControlAsync(ByVal dscXml As String, ByVal userState As Object)
            ' Caches the handler that converts the base callback into
            ' GetFormCapabilityFromDataSourceControlCompleted.
            If (Me.GetFormCapabilityFromDataSourceControlOperationCompleted Is Nothing) Then
                Me.GetFormCapabilityFromDataSourceControlOperationCompleted = AddressOf Me.OnGetFormCapabilityFromDataSourceControlOperationCompleted
            End If
            Me.InvokeAsync("GetFormCapabilityFromDataSourceControl", New Object() {dscXml}, Me.GetFormCapabilityFromDataSourceControlOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFormCapabilityFromDataSourceControlOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFormCapabilityFromDataSourceControlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are passed through, so handlers see server faults here
                ' instead of an exception.
                RaiseEvent GetFormCapabilityFromDataSourceControlCompleted(Me, New GetFormCapabilityFromDataSourceControlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetExpandedListViewXml", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetExpandedListViewXml(ByVal webId As String, ByVal listViewXml As String, ByVal listGuid As String, ByVal listUrl As String, ByVal listDisplayName As String, ByVal hasConnection As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal hasConnectionSpecified As Boolean, ByVal partialView As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal partialViewSpecified As Boolean) As String
            ' hasConnectionSpecified and partialViewSpecified are excluded from the XML by
            ' XmlIgnore. The serializer uses them only to decide whether hasConnection and
            ' partialView are written at all. Example: hasConnection True with
            ' hasConnectionSpecified False omits the hasConnection element entirely.
            Dim results() As Object = Me.Invoke("GetExpandedListViewXml", New Object() {webId, listViewXml, listGuid, listUrl, listDisplayName, hasConnection, hasConnectionSpecified, partialView, partialViewSpecified})
            ' Returns the expanded list view XML as text; index 0 is the operation's return value.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetExpandedListViewXml(ByVal webId As String, ByVal listViewXml As String, ByVal listGuid As String, ByVal listUrl As String, ByVal listDisplayName As String, ByVal hasConnection As Boolean, ByVal hasConnectionSpecified As Boolean, ByVal partialView As Boolean, ByVal partialViewSpecified As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The Begin form lacks the XmlIgnore attributes, but it still works because the base
            ' serializes by the operation name. It uses the blocking method's parameter metadata,
            ' so the Specified flags keep their meaning here too.
            Return Me.BeginInvoke("GetExpandedListViewXml", New Object() {webId, listViewXml, listGuid, listUrl, listDisplayName, hasConnection, hasConnectionSpecified, partialView, partialViewSpecified}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetExpandedListViewXml(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetExpandedListViewXmlAsync(ByVal webId As String, ByVal listViewXml As String, ByVal listGuid As String, ByVal listUrl As String, ByVal listDisplayName As String, ByVal hasConnection As Boolean, ByVal hasConnectionSpecified As Boolean, ByVal partialView As Boolean, ByVal partialViewSpecified As Boolean)
            ' All nine values are forwarded in the same order; only the trailing userState is
            ' added, as Nothing.
            Me.GetExpandedListViewXmlAsync(webId, listViewXml, listGuid, listUrl, listDisplayName, hasConnection, hasConnectionSpecified, partialView, partialViewSpecified, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetExpandedListViewXmlAsync(ByVal webId As String, ByVal listViewXml As String, ByVal listGuid As String, ByVal listUrl As String, ByVal listDisplayName As String, ByVal hasConnection As Boolean, ByVal hasConnectionSpecified As Boolean, ByVal partialView As Boolean, ByVal partialViewSpecified As Boolean, ByVal userState As Object)
            ' Lazy creation of the completion delegate for this operation.
            If (Me.GetExpandedListViewXmlOperationCompleted Is Nothing) Then
                Me.GetExpandedListViewXmlOperationCompleted = AddressOf Me.OnGetExpandedListViewXmlOperationCompleted
            End If
            ' The array order must stay aligned with the blocking method's signature, where each
            ' Specified flag sits directly after the value it controls.
            Me.InvokeAsync("GetExpandedListViewXml", New Object() {webId, listViewXml, listGuid, listUrl, listDisplayName, hasConnection, hasConnectionSpecified, partialView, partialViewSpecified}, Me.GetExpandedListViewXmlOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetExpandedListViewXmlOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetExpandedListViewXmlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState flow unchanged into the typed event
                ' arguments.
                RaiseEvent GetExpandedListViewXmlCompleted(Me, New GetExpandedListViewXmlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetDataFromDataSourceControl", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDataFromDataSourceControl(ByVal dscXml As String, ByVal contextUrl As String) As String
            ' dscXml comes first and contextUrl second, matching the element order the serializer
            ' derives from this signature.
            Dim results() As Object = Me.Invoke("GetDataFromDataSourceControl", New Object() {dscXml, contextUrl})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetDataFromDataSourceControl(ByVal dscXml As String, ByVal contextUrl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form. Errors are held until EndGetDataFromDataSourceControl is called.
            Return Me.BeginInvoke("GetDataFromDataSourceControl", New Object() {dscXml, contextUrl}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetDataFromDataSourceControl(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetDataFromDataSourceControlAsync(ByVal dscXml As String, ByVal contextUrl As String)
            ' Overload without userState.
            Me.GetDataFromDataSourceControlAsync(dscXml, contextUrl, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetDataFromDataSourceControlAsync(ByVal dscXml As String, ByVal contextUrl As String, ByVal userState As Object)
            ' Creates the completion delegate on the first asynchronous call only.
            If (Me.GetDataFromDataSourceControlOperationCompleted Is Nothing) Then
                Me.GetDataFromDataSourceControlOperationCompleted = AddressOf Me.OnGetDataFromDataSourceControlOperationCompleted
            End If
            Me.InvokeAsync("GetDataFromDataSourceControl", New Object() {dscXml, contextUrl}, Me.GetDataFromDataSourceControlOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDataFromDataSourceControlOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDataFromDataSourceControlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed arguments wrap the base results so handlers can read the string
                ' without indexing the array themselves.
                RaiseEvent GetDataFromDataSourceControlCompleted(Me, New GetDataFromDataSourceControlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/FetchLegalWorkflowActions", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FetchLegalWorkflowActions() As String
            ' New Object(-1) {} is a zero-length array, because VB array bounds give the upper
            ' index; the request carries no parameter elements.
            Dim results() As Object = Me.Invoke("FetchLegalWorkflowActions", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginFetchLegalWorkflowActions(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Even with no parameters the base needs an array, so an empty one is passed instead
            ' of Nothing.
            Return Me.BeginInvoke("FetchLegalWorkflowActions", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndFetchLegalWorkflowActions(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The result string comes from index 0 of the response array like the other string
            ' operations.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FetchLegalWorkflowActionsAsync()
            ' The parameterless Async call becomes the userState overload with Nothing.
            Me.FetchLegalWorkflowActionsAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FetchLegalWorkflowActionsAsync(ByVal userState As Object)
            ' Caches the handler for FetchLegalWorkflowActionsCompleted on first use.
            If (Me.FetchLegalWorkflowActionsOperationCompleted Is Nothing) Then
                Me.FetchLegalWorkflowActionsOperationCompleted = AddressOf Me.OnFetchLegalWorkflowActionsOperationCompleted
            End If
            ' Uses the same empty argument array as the blocking call.
            Me.InvokeAsync("FetchLegalWorkflowActions", New Object(-1) {}, Me.FetchLegalWorkflowActionsOperationCompleted, userState)
        End Sub
        
        Private Sub OnFetchLegalWorkflowActionsOperationCompleted(ByVal arg As Object)
            If (Not (Me.FetchLegalWorkflowActionsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FetchLegalWorkflowActionsCompleted(Me, New FetchLegalWorkflowActionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/ValidateWorkflowMarkupAndCreateSupportObjects", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateWorkflowMarkupAndCreateSupportObjects(ByVal workflowMarkupText As String, ByVal rulesText As String, ByVal configBlob As String, ByVal flag As String) As String
            ' Four strings are sent in this order; a caller that swaps rulesText and configBlob
            ' silently sends each under the other's element name.
            Dim results() As Object = Me.Invoke("ValidateWorkflowMarkupAndCreateSupportObjects", New Object() {workflowMarkupText, rulesText, configBlob, flag})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginValidateWorkflowMarkupAndCreateSupportObjects(ByVal workflowMarkupText As String, ByVal rulesText As String, ByVal configBlob As String, ByVal flag As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the validation request asynchronously;
            ' EndValidateWorkflowMarkupAndCreateSupportObjects returns its string result.
            Return Me.BeginInvoke("ValidateWorkflowMarkupAndCreateSupportObjects", New Object() {workflowMarkupText, rulesText, configBlob, flag}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndValidateWorkflowMarkupAndCreateSupportObjects(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateWorkflowMarkupAndCreateSupportObjectsAsync(ByVal workflowMarkupText As String, ByVal rulesText As String, ByVal configBlob As String, ByVal flag As String)
            ' Passes Nothing as userState.
            Me.ValidateWorkflowMarkupAndCreateSupportObjectsAsync(workflowMarkupText, rulesText, configBlob, flag, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidateWorkflowMarkupAndCreateSupportObjectsAsync(ByVal workflowMarkupText As String, ByVal rulesText As String, ByVal configBlob As String, ByVal flag As String, ByVal userState As Object)
            ' One delegate per proxy instance serves every asynchronous validation call.
            If (Me.ValidateWorkflowMarkupAndCreateSupportObjectsOperationCompleted Is Nothing) Then
                Me.ValidateWorkflowMarkupAndCreateSupportObjectsOperationCompleted = AddressOf Me.OnValidateWorkflowMarkupAndCreateSupportObjectsOperationCompleted
            End If
            Me.InvokeAsync("ValidateWorkflowMarkupAndCreateSupportObjects", New Object() {workflowMarkupText, rulesText, configBlob, flag}, Me.ValidateWorkflowMarkupAndCreateSupportObjectsOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateWorkflowMarkupAndCreateSupportObjectsOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateWorkflowMarkupAndCreateSupportObjectsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event carries any fault as Error rather than throwing on the posting thread.
                RaiseEvent ValidateWorkflowMarkupAndCreateSupportObjectsCompleted(Me, New ValidateWorkflowMarkupAndCreateSupportObjectsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/AssociateWorkflowMarkup", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AssociateWorkflowMarkup(ByVal configUrl As String, ByVal configVersion As String) As String
            ' AssociateWorkflowMarkup and RemoveWorkflowAssociation take identical parameters.
            ' Only the operation name string chooses which server action runs, so the name here
            ' must not be copied from the other method.
            Dim results() As Object = Me.Invoke("AssociateWorkflowMarkup", New Object() {configUrl, configVersion})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginAssociateWorkflowMarkup(ByVal configUrl As String, ByVal configVersion As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Asynchronous start of the association request.
            Return Me.BeginInvoke("AssociateWorkflowMarkup", New Object() {configUrl, configVersion}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndAssociateWorkflowMarkup(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AssociateWorkflowMarkupAsync(ByVal configUrl As String, ByVal configVersion As String)
            ' Overload with no userState.
            Me.AssociateWorkflowMarkupAsync(configUrl, configVersion, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AssociateWorkflowMarkupAsync(ByVal configUrl As String, ByVal configVersion As String, ByVal userState As Object)
            ' Lazily caches the association completion handler.
            If (Me.AssociateWorkflowMarkupOperationCompleted Is Nothing) Then
                Me.AssociateWorkflowMarkupOperationCompleted = AddressOf Me.OnAssociateWorkflowMarkupOperationCompleted
            End If
            Me.InvokeAsync("AssociateWorkflowMarkup", New Object() {configUrl, configVersion}, Me.AssociateWorkflowMarkupOperationCompleted, userState)
        End Sub
        
        Private Sub OnAssociateWorkflowMarkupOperationCompleted(ByVal arg As Object)
            If (Not (Me.AssociateWorkflowMarkupCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AssociateWorkflowMarkupCompleted(Me, New AssociateWorkflowMarkupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/RemoveWorkflowAssociation", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RemoveWorkflowAssociation(ByVal configUrl As String, ByVal configVersion As String) As String
            ' Same argument shape as AssociateWorkflowMarkup; the operation name is the only
            ' difference on the wire besides the SOAP action.
            Dim results() As Object = Me.Invoke("RemoveWorkflowAssociation", New Object() {configUrl, configVersion})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginRemoveWorkflowAssociation(ByVal configUrl As String, ByVal configVersion As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form of the removal; results and errors come back through
            ' EndRemoveWorkflowAssociation.
            Return Me.BeginInvoke("RemoveWorkflowAssociation", New Object() {configUrl, configVersion}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndRemoveWorkflowAssociation(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RemoveWorkflowAssociationAsync(ByVal configUrl As String, ByVal configVersion As String)
            ' Forwards with userState Nothing.
            Me.RemoveWorkflowAssociationAsync(configUrl, configVersion, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RemoveWorkflowAssociationAsync(ByVal configUrl As String, ByVal configVersion As String, ByVal userState As Object)
            ' The removal callback is created once per proxy.
            If (Me.RemoveWorkflowAssociationOperationCompleted Is Nothing) Then
                Me.RemoveWorkflowAssociationOperationCompleted = AddressOf Me.OnRemoveWorkflowAssociationOperationCompleted
            End If
            Me.InvokeAsync("RemoveWorkflowAssociation", New Object() {configUrl, configVersion}, Me.RemoveWorkflowAssociationOperationCompleted, userState)
        End Sub
        
        Private Sub OnRemoveWorkflowAssociationOperationCompleted(ByVal arg As Object)
            If (Not (Me.RemoveWorkflowAssociationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RemoveWorkflowAssociationCompleted(Me, New RemoveWorkflowAssociationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/ConvertWebPartFormat", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConvertWebPartFormat(ByVal inputFormat As String, ByVal formatConversionOption As FormatConversionOption) As String
            ' formatConversionOption is a FormatConversionOption enum, which the XML serializer
            ' writes by member name rather than by number.
            Dim results() As Object = Me.Invoke("ConvertWebPartFormat", New Object() {inputFormat, formatConversionOption})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginConvertWebPartFormat(ByVal inputFormat As String, ByVal formatConversionOption As FormatConversionOption, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the conversion without blocking.
            Return Me.BeginInvoke("ConvertWebPartFormat", New Object() {inputFormat, formatConversionOption}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndConvertWebPartFormat(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConvertWebPartFormatAsync(ByVal inputFormat As String, ByVal formatConversionOption As FormatConversionOption)
            ' Forwards without userState.
            Me.ConvertWebPartFormatAsync(inputFormat, formatConversionOption, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConvertWebPartFormatAsync(ByVal inputFormat As String, ByVal formatConversionOption As FormatConversionOption, ByVal userState As Object)
            ' Caches the conversion completion delegate.
            If (Me.ConvertWebPartFormatOperationCompleted Is Nothing) Then
                Me.ConvertWebPartFormatOperationCompleted = AddressOf Me.OnConvertWebPartFormatOperationCompleted
            End If
            Me.InvokeAsync("ConvertWebPartFormat", New Object() {inputFormat, formatConversionOption}, Me.ConvertWebPartFormatOperationCompleted, userState)
        End Sub
        
        Private Sub OnConvertWebPartFormatOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConvertWebPartFormatCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the converted string result together with error and cancellation state.
                RaiseEvent ConvertWebPartFormatCompleted(Me, New ConvertWebPartFormatCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetAssemblyMetaData", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAssemblyMetaData(ByVal assemblyName As String, ByVal baseTypes As String) As String
            ' assemblyName and baseTypes are both plain strings sent in this order; the response
            ' is returned as unparsed text.
            Dim results() As Object = Me.Invoke("GetAssemblyMetaData", New Object() {assemblyName, baseTypes})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetAssemblyMetaData(ByVal assemblyName As String, ByVal baseTypes As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Asynchronous metadata request, finished by EndGetAssemblyMetaData.
            Return Me.BeginInvoke("GetAssemblyMetaData", New Object() {assemblyName, baseTypes}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetAssemblyMetaData(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAssemblyMetaDataAsync(ByVal assemblyName As String, ByVal baseTypes As String)
            ' Overload that supplies no userState.
            Me.GetAssemblyMetaDataAsync(assemblyName, baseTypes, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAssemblyMetaDataAsync(ByVal assemblyName As String, ByVal baseTypes As String, ByVal userState As Object)
            ' Creates the metadata completion delegate the first time only.
            If (Me.GetAssemblyMetaDataOperationCompleted Is Nothing) Then
                Me.GetAssemblyMetaDataOperationCompleted = AddressOf Me.OnGetAssemblyMetaDataOperationCompleted
            End If
            Me.InvokeAsync("GetAssemblyMetaData", New Object() {assemblyName, baseTypes}, Me.GetAssemblyMetaDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAssemblyMetaDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAssemblyMetaDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAssemblyMetaDataCompleted(Me, New GetAssemblyMetaDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetBindingResourceData", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetBindingResourceData(ByVal ResourceName As String) As String
            ' In wrapped literal style, the serializer uses each parameter name as its element
            ' name. The capitalised ResourceName is therefore what goes on the wire, and renaming
            ' the parameter would change the request.
            Dim results() As Object = Me.Invoke("GetBindingResourceData", New Object() {ResourceName})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetBindingResourceData(ByVal ResourceName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form of the resource lookup.
            Return Me.BeginInvoke("GetBindingResourceData", New Object() {ResourceName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetBindingResourceData(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetBindingResourceDataAsync(ByVal ResourceName As String)
            ' Calls the userState overload with Nothing.
            Me.GetBindingResourceDataAsync(ResourceName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetBindingResourceDataAsync(ByVal ResourceName As String, ByVal userState As Object)
            ' The resource callback is cached after the first asynchronous call.
            If (Me.GetBindingResourceDataOperationCompleted Is Nothing) Then
                Me.GetBindingResourceDataOperationCompleted = AddressOf Me.OnGetBindingResourceDataOperationCompleted
            End If
            Me.InvokeAsync("GetBindingResourceData", New Object() {ResourceName}, Me.GetBindingResourceDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetBindingResourceDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetBindingResourceDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetBindingResourceDataCompleted(Me, New GetBindingResourceDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/ExecuteProxyUpdates", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExecuteProxyUpdates(ByVal updateData As String) As String
            ' updateData is escaped as text inside its element; the server's reply is returned as
            ' a string.
            Dim results() As Object = Me.Invoke("ExecuteProxyUpdates", New Object() {updateData})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginExecuteProxyUpdates(ByVal updateData As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begins the update request asynchronously.
            Return Me.BeginInvoke("ExecuteProxyUpdates", New Object() {updateData}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndExecuteProxyUpdates(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ExecuteProxyUpdatesAsync(ByVal updateData As String)
            ' Forwards with no userState.
            Me.ExecuteProxyUpdatesAsync(updateData, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ExecuteProxyUpdatesAsync(ByVal updateData As String, ByVal userState As Object)
            ' Caches the update completion delegate on first use.
            If (Me.ExecuteProxyUpdatesOperationCompleted Is Nothing) Then
                Me.ExecuteProxyUpdatesOperationCompleted = AddressOf Me.OnExecuteProxyUpdatesOperationCompleted
            End If
            Me.InvokeAsync("ExecuteProxyUpdates", New Object() {updateData}, Me.ExecuteProxyUpdatesOperationCompleted, userState)
        End Sub
        
        Private Sub OnExecuteProxyUpdatesOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExecuteProxyUpdatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExecuteProxyUpdatesCompleted(Me, New ExecuteProxyUpdatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/AddWebPartToZone", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddWebPartToZone(ByVal pageUrl As String, ByVal webPartXml As String, ByVal storage As Storage, ByVal zoneId As String, ByVal zoneIndex As Integer) As System.Guid
            ' Five arguments are sent in signature order. zoneIndex is an Integer and storage a
            ' Storage enum written by member name.
            Dim results() As Object = Me.Invoke("AddWebPartToZone", New Object() {pageUrl, webPartXml, storage, zoneId, zoneIndex})
            ' This operation returns a Guid, the same type that GetWebPart, SaveWebPart and
            ' DeleteWebPart take as storageKey. CType unboxes it from the results array.
            Return CType(results(0),System.Guid)
        End Function
        
        '''<remarks/>
        Public Function BeginAddWebPartToZone(ByVal pageUrl As String, ByVal webPartXml As String, ByVal storage As Storage, ByVal zoneId As String, ByVal zoneIndex As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Asynchronous form. The Guid is obtained from EndAddWebPartToZone.
            Return Me.BeginInvoke("AddWebPartToZone", New Object() {pageUrl, webPartXml, storage, zoneId, zoneIndex}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndAddWebPartToZone(ByVal asyncResult As System.IAsyncResult) As System.Guid
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Converts index 0 to a Guid just like the blocking call.
            Return CType(results(0),System.Guid)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AddWebPartToZoneAsync(ByVal pageUrl As String, ByVal webPartXml As String, ByVal storage As Storage, ByVal zoneId As String, ByVal zoneIndex As Integer)
            ' Forwards all five arguments plus a Nothing userState.
            Me.AddWebPartToZoneAsync(pageUrl, webPartXml, storage, zoneId, zoneIndex, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AddWebPartToZoneAsync(ByVal pageUrl As String, ByVal webPartXml As String, ByVal storage As Storage, ByVal zoneId As String, ByVal zoneIndex As Integer, ByVal userState As Object)
            ' Caches the zone-add callback the first time it is needed.
            If (Me.AddWebPartToZoneOperationCompleted Is Nothing) Then
                Me.AddWebPartToZoneOperationCompleted = AddressOf Me.OnAddWebPartToZoneOperationCompleted
            End If
            Me.InvokeAsync("AddWebPartToZone", New Object() {pageUrl, webPartXml, storage, zoneId, zoneIndex}, Me.AddWebPartToZoneOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddWebPartToZoneOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddWebPartToZoneCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Guid result reaches handlers through AddWebPartToZoneCompletedEventArgs,
                ' built from the raw results array.
                RaiseEvent AddWebPartToZoneCompleted(Me, New AddWebPartToZoneCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/AddWebPart", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddWebPart(ByVal pageUrl As String, ByVal webPartXml As String, ByVal storage As Storage) As System.Guid
            ' Like AddWebPartToZone but without zone arguments; a Guid is again the result.
            Dim results() As Object = Me.Invoke("AddWebPart", New Object() {pageUrl, webPartXml, storage})
            Return CType(results(0),System.Guid)
        End Function
        
        '''<remarks/>
        Public Function BeginAddWebPart(ByVal pageUrl As String, ByVal webPartXml As String, ByVal storage As Storage, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form of AddWebPart.
            Return Me.BeginInvoke("AddWebPart", New Object() {pageUrl, webPartXml, storage}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndAddWebPart(ByVal asyncResult As System.IAsyncResult) As System.Guid
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The Guid is unboxed from the first slot of the results.
            Return CType(results(0),System.Guid)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AddWebPartAsync(ByVal pageUrl As String, ByVal webPartXml As String, ByVal storage As Storage)
            ' Supplies Nothing as userState.
            Me.AddWebPartAsync(pageUrl, webPartXml, storage, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AddWebPartAsync(ByVal pageUrl As String, ByVal webPartXml As String, ByVal storage As Storage, ByVal userState As Object)
            ' Lazy cache of the add completion handler.
            If (Me.AddWebPartOperationCompleted Is Nothing) Then
                Me.AddWebPartOperationCompleted = AddressOf Me.OnAddWebPartOperationCompleted
            End If
            Me.InvokeAsync("AddWebPart", New Object() {pageUrl, webPartXml, storage}, Me.AddWebPartOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddWebPartOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddWebPartCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddWebPartCompleted(Me, New AddWebPartCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPart", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPart(ByVal pageurl As String, ByVal storageKey As System.Guid, ByVal storage As Storage) As String
            ' The parameter is spelled pageurl in lower case, so the request element is named that
            ' way too. This differs from pageUrl in other operations, and XML names are
            ' case-sensitive.
            Dim results() As Object = Me.Invoke("GetWebPart", New Object() {pageurl, storageKey, storage})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebPart(ByVal pageurl As String, ByVal storageKey As System.Guid, ByVal storage As Storage, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form. The storageKey Guid is serialized as its standard text form.
            Return Me.BeginInvoke("GetWebPart", New Object() {pageurl, storageKey, storage}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebPart(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the web part XML as a string from index 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPartAsync(ByVal pageurl As String, ByVal storageKey As System.Guid, ByVal storage As Storage)
            ' Forwards with no userState.
            Me.GetWebPartAsync(pageurl, storageKey, storage, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPartAsync(ByVal pageurl As String, ByVal storageKey As System.Guid, ByVal storage As Storage, ByVal userState As Object)
            ' Creates the GetWebPart completion handler on first use.
            If (Me.GetWebPartOperationCompleted Is Nothing) Then
                Me.GetWebPartOperationCompleted = AddressOf Me.OnGetWebPartOperationCompleted
            End If
            Me.InvokeAsync("GetWebPart", New Object() {pageurl, storageKey, storage}, Me.GetWebPartOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebPartOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebPartCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWebPartCompleted(Me, New GetWebPartCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPart2", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPart2(ByVal pageurl As String, ByVal storageKey As System.Guid, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior) As String
            ' Adds an SPWebServiceBehavior argument after storage; otherwise the request matches
            ' GetWebPart, including the lower-case pageurl element.
            Dim results() As Object = Me.Invoke("GetWebPart2", New Object() {pageurl, storageKey, storage, behavior})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebPart2(ByVal pageurl As String, ByVal storageKey As System.Guid, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form of GetWebPart2.
            Return Me.BeginInvoke("GetWebPart2", New Object() {pageurl, storageKey, storage, behavior}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebPart2(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPart2Async(ByVal pageurl As String, ByVal storageKey As System.Guid, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior)
            ' Overload without userState.
            Me.GetWebPart2Async(pageurl, storageKey, storage, behavior, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPart2Async(ByVal pageurl As String, ByVal storageKey As System.Guid, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior, ByVal userState As Object)
            ' Separate cached delegate so GetWebPart2 completions raise their own event, not
            ' GetWebPartCompleted.
            If (Me.GetWebPart2OperationCompleted Is Nothing) Then
                Me.GetWebPart2OperationCompleted = AddressOf Me.OnGetWebPart2OperationCompleted
            End If
            Me.InvokeAsync("GetWebPart2", New Object() {pageurl, storageKey, storage, behavior}, Me.GetWebPart2OperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebPart2OperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebPart2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWebPart2Completed(Me, New GetWebPart2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetCustomControlList", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCustomControlList() As System.Xml.XmlNode
            ' The result is typed as an XmlNode, so callers receive parsed XML from the response
            ' instead of a string that needs loading.
            Dim results() As Object = Me.Invoke("GetCustomControlList", New Object(-1) {})
            ' CType converts the deserialized node from index 0. No parsing happens here.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetCustomControlList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Parameterless Begin call, using an empty argument array.
            Return Me.BeginInvoke("GetCustomControlList", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetCustomControlList(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the node produced by the serializer for the asynchronous call.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetCustomControlListAsync()
            ' Forwards to the userState overload with Nothing.
            Me.GetCustomControlListAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetCustomControlListAsync(ByVal userState As Object)
            ' Lazily caches the control-list callback.
            If (Me.GetCustomControlListOperationCompleted Is Nothing) Then
                Me.GetCustomControlListOperationCompleted = AddressOf Me.OnGetCustomControlListOperationCompleted
            End If
            Me.InvokeAsync("GetCustomControlList", New Object(-1) {}, Me.GetCustomControlListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCustomControlListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCustomControlListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCustomControlListCompleted(Me, New GetCustomControlListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetSafeAssemblyInfo", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSafeAssemblyInfo() As System.Xml.XmlNode
            ' Also returns an XmlNode and takes no arguments, so the request body contains only
            ' the empty wrapper element.
            Dim results() As Object = Me.Invoke("GetSafeAssemblyInfo", New Object(-1) {})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetSafeAssemblyInfo(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form with an empty argument array.
            Return Me.BeginInvoke("GetSafeAssemblyInfo", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetSafeAssemblyInfo(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSafeAssemblyInfoAsync()
            ' Overload supplying no userState.
            Me.GetSafeAssemblyInfoAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSafeAssemblyInfoAsync(ByVal userState As Object)
            ' Creates the safe-assembly callback on first use.
            If (Me.GetSafeAssemblyInfoOperationCompleted Is Nothing) Then
                Me.GetSafeAssemblyInfoOperationCompleted = AddressOf Me.OnGetSafeAssemblyInfoOperationCompleted
            End If
            Me.InvokeAsync("GetSafeAssemblyInfo", New Object(-1) {}, Me.GetSafeAssemblyInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSafeAssemblyInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSafeAssemblyInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSafeAssemblyInfoCompleted(Me, New GetSafeAssemblyInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPartProperties", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPartProperties(ByVal pageUrl As String, ByVal storage As Storage) As System.Xml.XmlNode
            ' pageUrl and storage are sent; the reply is deserialized into an XmlNode rather than
            ' a string.
            Dim results() As Object = Me.Invoke("GetWebPartProperties", New Object() {pageUrl, storage})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebPartProperties(ByVal pageUrl As String, ByVal storage As Storage, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Asynchronous property request.
            Return Me.BeginInvoke("GetWebPartProperties", New Object() {pageUrl, storage}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebPartProperties(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The node is taken from index 0 of the results.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPartPropertiesAsync(ByVal pageUrl As String, ByVal storage As Storage)
            ' Forwards with Nothing as userState.
            Me.GetWebPartPropertiesAsync(pageUrl, storage, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPartPropertiesAsync(ByVal pageUrl As String, ByVal storage As Storage, ByVal userState As Object)
            ' Caches the properties completion delegate.
            If (Me.GetWebPartPropertiesOperationCompleted Is Nothing) Then
                Me.GetWebPartPropertiesOperationCompleted = AddressOf Me.OnGetWebPartPropertiesOperationCompleted
            End If
            Me.InvokeAsync("GetWebPartProperties", New Object() {pageUrl, storage}, Me.GetWebPartPropertiesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebPartPropertiesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebPartPropertiesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWebPartPropertiesCompleted(Me, New GetWebPartPropertiesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPartProperties2", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPartProperties2(ByVal pageUrl As String, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior) As System.Xml.XmlNode
            ' Same as GetWebPartProperties with an SPWebServiceBehavior appended as the third
            ' element.
            Dim results() As Object = Me.Invoke("GetWebPartProperties2", New Object() {pageUrl, storage, behavior})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebPartProperties2(ByVal pageUrl As String, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form of GetWebPartProperties2.
            Return Me.BeginInvoke("GetWebPartProperties2", New Object() {pageUrl, storage, behavior}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebPartProperties2(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPartProperties2Async(ByVal pageUrl As String, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior)
            ' Overload without userState.
            Me.GetWebPartProperties2Async(pageUrl, storage, behavior, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPartProperties2Async(ByVal pageUrl As String, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior, ByVal userState As Object)
            ' Its own cached delegate, so completions raise GetWebPartProperties2Completed.
            If (Me.GetWebPartProperties2OperationCompleted Is Nothing) Then
                Me.GetWebPartProperties2OperationCompleted = AddressOf Me.OnGetWebPartProperties2OperationCompleted
            End If
            Me.InvokeAsync("GetWebPartProperties2", New Object() {pageUrl, storage, behavior}, Me.GetWebPartProperties2OperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebPartProperties2OperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebPartProperties2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWebPartProperties2Completed(Me, New GetWebPartProperties2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/SaveWebPart", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SaveWebPart(ByVal pageUrl As String, ByVal storageKey As System.Guid, ByVal webPartXml As String, ByVal storage As Storage)
            ' The service returns nothing, so the results array is discarded. Failures still
            ' throw, because Invoke raises any SOAP fault or transport error.
            Me.Invoke("SaveWebPart", New Object() {pageUrl, storageKey, webPartXml, storage})
        End Sub
        
        '''<remarks/>
        Public Function BeginSaveWebPart(ByVal pageUrl As String, ByVal storageKey As System.Guid, ByVal webPartXml As String, ByVal storage As Storage, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form of the save. The IAsyncResult must still go to EndSaveWebPart, or errors
            ' are never observed.
            Return Me.BeginInvoke("SaveWebPart", New Object() {pageUrl, storageKey, webPartXml, storage}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndSaveWebPart(ByVal asyncResult As System.IAsyncResult)
            ' EndInvoke blocks until completion and rethrows any failure. Its empty results are
            ' ignored.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveWebPartAsync(ByVal pageUrl As String, ByVal storageKey As System.Guid, ByVal webPartXml As String, ByVal storage As Storage)
            ' Forwards with userState Nothing.
            Me.SaveWebPartAsync(pageUrl, storageKey, webPartXml, storage, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveWebPartAsync(ByVal pageUrl As String, ByVal storageKey As System.Guid, ByVal webPartXml As String, ByVal storage As Storage, ByVal userState As Object)
            ' Caches the save completion delegate.
            If (Me.SaveWebPartOperationCompleted Is Nothing) Then
                Me.SaveWebPartOperationCompleted = AddressOf Me.OnSaveWebPartOperationCompleted
            End If
            ' Argument order matches the blocking signature: pageUrl, storageKey, webPartXml,
            ' storage.
            Me.InvokeAsync("SaveWebPart", New Object() {pageUrl, storageKey, webPartXml, storage}, Me.SaveWebPartOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveWebPartOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveWebPartCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' With no return value there is nothing to wrap, so a plain
                ' AsyncCompletedEventArgs carries only error, cancellation and userState.
                RaiseEvent SaveWebPartCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/SaveWebPart2", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SaveWebPart2(ByVal pageUrl As String, ByVal storageKey As System.Guid, ByVal webPartXml As String, ByVal storage As Storage, ByVal allowTypeChange As Boolean)
            ' Like SaveWebPart with allowTypeChange appended. The Boolean is always written, since
            ' no Specified flag accompanies it.
            Me.Invoke("SaveWebPart2", New Object() {pageUrl, storageKey, webPartXml, storage, allowTypeChange})
        End Sub
        
        '''<remarks/>
        Public Function BeginSaveWebPart2(ByVal pageUrl As String, ByVal storageKey As System.Guid, ByVal webPartXml As String, ByVal storage As Storage, ByVal allowTypeChange As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form of SaveWebPart2.
            Return Me.BeginInvoke("SaveWebPart2", New Object() {pageUrl, storageKey, webPartXml, storage, allowTypeChange}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndSaveWebPart2(ByVal asyncResult As System.IAsyncResult)
            ' Call this to complete the save and surface any error; there is no result to return.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveWebPart2Async(ByVal pageUrl As String, ByVal storageKey As System.Guid, ByVal webPartXml As String, ByVal storage As Storage, ByVal allowTypeChange As Boolean)
            ' Overload that adds a Nothing userState.
            Me.SaveWebPart2Async(pageUrl, storageKey, webPartXml, storage, allowTypeChange, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveWebPart2Async(ByVal pageUrl As String, ByVal storageKey As System.Guid, ByVal webPartXml As String, ByVal storage As Storage, ByVal allowTypeChange As Boolean, ByVal userState As Object)
            ' Separate delegate for SaveWebPart2 completions.
            If (Me.SaveWebPart2OperationCompleted Is Nothing) Then
                Me.SaveWebPart2OperationCompleted = AddressOf Me.OnSaveWebPart2OperationCompleted
            End If
            Me.InvokeAsync("SaveWebPart2", New Object() {pageUrl, storageKey, webPartXml, storage, allowTypeChange}, Me.SaveWebPart2OperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveWebPart2OperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveWebPart2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised with AsyncCompletedEventArgs, as for SaveWebPart, because no result
                ' exists.
                RaiseEvent SaveWebPart2Completed(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/DeleteWebPart", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteWebPart(ByVal pageUrl As String, ByVal storageKey As System.Guid, ByVal storage As Storage)
            ' No return value; success is signalled only by returning without an exception.
            Me.Invoke("DeleteWebPart", New Object() {pageUrl, storageKey, storage})
        End Sub
        
        '''<remarks/>
        Public Function BeginDeleteWebPart(ByVal pageUrl As String, ByVal storageKey As System.Guid, ByVal storage As Storage, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form of the delete.
            Return Me.BeginInvoke("DeleteWebPart", New Object() {pageUrl, storageKey, storage}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndDeleteWebPart(ByVal asyncResult As System.IAsyncResult)
            ' Rethrows any failure of the delete; otherwise completes silently.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteWebPartAsync(ByVal pageUrl As String, ByVal storageKey As System.Guid, ByVal storage As Storage)
            ' Forwards with userState Nothing.
            Me.DeleteWebPartAsync(pageUrl, storageKey, storage, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteWebPartAsync(ByVal pageUrl As String, ByVal storageKey As System.Guid, ByVal storage As Storage, ByVal userState As Object)
            ' Caches the delete completion delegate.
            If (Me.DeleteWebPartOperationCompleted Is Nothing) Then
                Me.DeleteWebPartOperationCompleted = AddressOf Me.OnDeleteWebPartOperationCompleted
            End If
            Me.InvokeAsync("DeleteWebPart", New Object() {pageUrl, storageKey, storage}, Me.DeleteWebPartOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteWebPartOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteWebPartCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers learn the outcome only through Error and Cancelled, since the event has
                ' no result.
                RaiseEvent DeleteWebPartCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPartPageConnectionInfo", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPartPageConnectionInfo(ByVal sourcePageUrl As String, ByVal sourcePageContents As String, ByVal providerPartID As String, ByVal lcid As String) As String
            ' All four values, including lcid, are strings and are sent as given, with no
            ' formatting applied here.
            Dim results() As Object = Me.Invoke("GetWebPartPageConnectionInfo", New Object() {sourcePageUrl, sourcePageContents, providerPartID, lcid})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebPartPageConnectionInfo(ByVal sourcePageUrl As String, ByVal sourcePageContents As String, ByVal providerPartID As String, ByVal lcid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form of the connection-info request.
            Return Me.BeginInvoke("GetWebPartPageConnectionInfo", New Object() {sourcePageUrl, sourcePageContents, providerPartID, lcid}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebPartPageConnectionInfo(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPartPageConnectionInfoAsync(ByVal sourcePageUrl As String, ByVal sourcePageContents As String, ByVal providerPartID As String, ByVal lcid As String)
            ' Overload supplying Nothing as userState.
            Me.GetWebPartPageConnectionInfoAsync(sourcePageUrl, sourcePageContents, providerPartID, lcid, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPartPageConnectionInfoAsync(ByVal sourcePageUrl As String, ByVal sourcePageContents As String, ByVal providerPartID As String, ByVal lcid As String, ByVal userState As Object)
            ' Creates the connection-info callback once.
            If (Me.GetWebPartPageConnectionInfoOperationCompleted Is Nothing) Then
                Me.GetWebPartPageConnectionInfoOperationCompleted = AddressOf Me.OnGetWebPartPageConnectionInfoOperationCompleted
            End If
            Me.InvokeAsync("GetWebPartPageConnectionInfo", New Object() {sourcePageUrl, sourcePageContents, providerPartID, lcid}, Me.GetWebPartPageConnectionInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebPartPageConnectionInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebPartPageConnectionInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWebPartPageConnectionInfoCompleted(Me, New GetWebPartPageConnectionInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPartCrossPageCompatibility", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPartCrossPageCompatibility(ByVal sourcePageUrl As String, ByVal sourcePageContents As String, ByVal targetPageUrl As String, ByVal targetPageContents As String, ByVal providerPartID As String, ByVal lcid As String) As String
            ' Six strings in signature order. Source and target pairs sit next to each other, so
            ' swapping source and target arguments is not caught and changes the question asked.
            Dim results() As Object = Me.Invoke("GetWebPartCrossPageCompatibility", New Object() {sourcePageUrl, sourcePageContents, targetPageUrl, targetPageContents, providerPartID, lcid})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebPartCrossPageCompatibility(ByVal sourcePageUrl As String, ByVal sourcePageContents As String, ByVal targetPageUrl As String, ByVal targetPageContents As String, ByVal providerPartID As String, ByVal lcid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form of the compatibility request.
            Return Me.BeginInvoke("GetWebPartCrossPageCompatibility", New Object() {sourcePageUrl, sourcePageContents, targetPageUrl, targetPageContents, providerPartID, lcid}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebPartCrossPageCompatibility(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPartCrossPageCompatibilityAsync(ByVal sourcePageUrl As String, ByVal sourcePageContents As String, ByVal targetPageUrl As String, ByVal targetPageContents As String, ByVal providerPartID As String, ByVal lcid As String)
            ' Forwards all six arguments with a Nothing userState.
            Me.GetWebPartCrossPageCompatibilityAsync(sourcePageUrl, sourcePageContents, targetPageUrl, targetPageContents, providerPartID, lcid, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPartCrossPageCompatibilityAsync(ByVal sourcePageUrl As String, ByVal sourcePageContents As String, ByVal targetPageUrl As String, ByVal targetPageContents As String, ByVal providerPartID As String, ByVal lcid As String, ByVal userState As Object)
            ' Caches the compatibility completion delegate.
            If (Me.GetWebPartCrossPageCompatibilityOperationCompleted Is Nothing) Then
                Me.GetWebPartCrossPageCompatibilityOperationCompleted = AddressOf Me.OnGetWebPartCrossPageCompatibilityOperationCompleted
            End If
            Me.InvokeAsync("GetWebPartCrossPageCompatibility", New Object() {sourcePageUrl, sourcePageContents, targetPageUrl, targetPageContents, providerPartID, lcid}, Me.GetWebPartCrossPageCompatibilityOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebPartCrossPageCompatibilityOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebPartCrossPageCompatibilityCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Last of the typed completion adapters. It follows the same copy-through pattern
                ' as the others.
                RaiseEvent GetWebPartCrossPageCompatibilityCompleted(Me, New GetWebPartCrossPageCompatibilityCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels a pending event-based call that was started with this same userState. Its
            ' Completed event then fires with Cancelled set. Begin/End calls are not affected.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL is treated as a local development endpoint. Both the constructor
        ''' and the Url setter call it, so it governs when default credentials are applied or
        ''' withdrawn.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing, or the String.Empty reference, counts as non-local without any parsing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws a UriFormatException for relative or malformed text. That
            ' exception propagates out of the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both conditions are needed. For example, a localhost URL on port 8080 gives True. A
            ' localhost URL with no port uses the scheme default of 80, which is below 1024, so it
            ' gives False. A named server on port 8080 also gives False because the host differs.
            ' The host comparison ignores case.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Every other URL is treated as remote.
            Return false
        End Function
        
        '''<remarks/>
        Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            ' Stays Nothing if the base call throws. In that case the method logs the error and
            ' rethrows it.
            Dim w As System.Net.WebRequest = Nothing
            ' The base class calls this override for every request it sends, whether blocking,
            ' Begin/End or event-based.
            Try
                ' The base creates the request for the given uri and applies this proxy's
                ' settings, such as credentials and timeout.
                w = MyBase.GetWebRequest(uri)
                ' The flag is read per request, so the value set through
                ' IncludeFormsAuthAcceptedHeader just before a call is the one that applies.
                If Me._IncludeFormsAuthAcceptedHeader Then
                    ' "t" announces that the client accepts forms-based authentication. The header
                    ' name is fixed and sent in both branches.
                    w.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "t")

                Else
                    ' The header is sent with "f" whenever the flag is False, including when it
                    ' was never set.
                    w.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f")
                End If
            Catch e As Exception
                ' A failure while creating the request or adding the header is logged. A failed
                ' creation is rethrown; if only the header failed, the request still goes out
                ' without it.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteDataRequest.SoapExtension", "GetWebRequest", "Failed to add header:" & e.Message)
                ' A bare Throw keeps the original exception and stack trace after logging.
                If w Is Nothing Then Throw
            End Try
            ' Returns the request that was built, possibly without the header.
            Return w
        End Function

        ''' <summary>
        ''' Write-only, because the interface only configures the proxy. The stored value is
        ''' consumed solely by GetWebRequest when building later requests.
        ''' </summary>
        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean Implements IHttpWebRequestConfiguration.IncludeFormsAuthAcceptedHeader
            Set(ByVal value As Boolean)
                ' Only stores the value; requests already sent are unaffected.
                Me._IncludeFormsAuthAcceptedHeader = value
            End Set
        End Property
    End Class
End Namespace
