' Client proxy for a SOAP list-management service: each of its 28 remote operations is offered as
' a blocking call, a Begin/End pair and an event-based Async call, and all three hand the
' operation name and an argument array to the base protocol class. Outgoing requests pass through
' GetWebRequest, which adds a forms-auth acceptance header chosen by
' IncludeFormsAuthAcceptedHeader, and responses are read with text normalization off. The
' constructor, the shadowing Url and UseDefaultCredentials properties and
' IsLocalFileSystemWebService share one flag: default credentials are switched on for a localhost
' endpoint and off again when the address moves away, unless the caller chose them.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports Pelvera.SharePoint.Remoting.RequestManagement


Namespace Pelvera.SharePoint.Remoting.ListManagement
    
    ''' <summary>
    ''' The binding attribute ties the proxy to the ListsSoap binding in the service namespace, and
    ''' the SOAP action and request and response namespaces on every operation repeat that same
    ''' namespace, so they have to be changed together. The base SoapHttpClientProtocol supplies
    ''' Invoke, BeginInvoke, EndInvoke, InvokeAsync and CancelAsync, which every operation below
    ''' relies on. The step-through attribute makes the debugger step over this class's methods
    ''' rather than into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ListsSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class Lists
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration
        
        ''' <summary>
        ''' Decides which value GetWebRequest puts in the forms-auth acceptance header. It is
        ''' written only through IncludeFormsAuthAcceptedHeader and starts as False, so a proxy that
        ''' never sets it sends "f" on every request.
        ''' </summary>
        Private includeAuthFormsHeader As Boolean
        
        ''' <summary>
        ''' Completion delegates, one per operation. Each stays Nothing until the first call of its
        ''' operation's Async overload, which binds it to the matching On...OperationCompleted
        ''' method and keeps it, so later async calls of that operation reuse the same delegate
        ''' instead of creating a new one each time.
        ''' </summary>
        Private GetListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetListAndViewOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Its handler raises plain AsyncCompletedEventArgs rather than a result-carrying type,
        ''' because DeleteList returns no value.
        ''' </summary>
        Private DeleteListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AddListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AddListFromFeatureOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetListCollectionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetListItemsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetListItemChangesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetListItemChangesSinceTokenOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateListItemsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AddDiscussionBoardItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetVersionCollectionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AddAttachmentOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAttachmentCollectionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Like the DeleteList delegate, its handler has no return value to pass on and raises
        ''' plain AsyncCompletedEventArgs.
        ''' </summary>
        Private DeleteAttachmentOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckOutFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UndoCheckOutOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckInFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetListContentTypesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetListContentTypeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateContentTypeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateContentTypeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteContentTypeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateContentTypeXmlDocumentOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateContentTypesXmlDocumentOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteContentTypeXmlDocumentOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ApplyContentTypeToListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has set UseDefaultCredentials through the shadowing property, and
        ''' also from construction on when the configured address is not a localhost one. While it
        ''' is False, the Url setter may switch default credentials off by itself. It starts False,
        ''' and the constructor depends on that while it assigns Url.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Protected Overrides Function GetReaderForMessage(ByVal message As System.Web.Services.Protocols.SoapClientMessage, ByVal bufferSize As Integer) As System.Xml.XmlReader
            ' The base class builds the reader over the response stream; this override only
            ' adjusts the reader it gets back.
            Dim reader As System.Xml.XmlReader = MyBase.GetReaderForMessage(message, bufferSize)
            ' Normalization is a property of XmlTextReader only, so a reader of any other type is
            ' returned exactly as the base produced it.
            If (TypeOf (reader) Is System.Xml.XmlTextReader) Then
                Dim textReader As System.Xml.XmlTextReader = CType(reader, System.Xml.XmlTextReader)
                ' With normalization off, whitespace inside attribute values is kept as received
                ' and character references outside the legal XML character range are not rejected.
                ' Response text of that kind then reaches the XmlNode results below instead of
                ' making the parse fail.
                textReader.Normalization = false
                Return textReader
            Else
                Return reader
            End If
        End Function
        
        Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            ' Starts as Nothing so the catch block can tell a failure of the base call, which
            ' leaves no request, from a failure of the header step, which leaves a usable one.
            Dim request As System.Net.WebRequest = Nothing
            
            Try
                ' The base builds the HTTP request with this proxy's own settings. Invoke,
                ' BeginInvoke and InvokeAsync all get their requests through this override, so the
                ' header below goes out with every operation, whichever calling style is used.
                request = MyBase.GetWebRequest(uri)
                ' The flag is read at the moment the request is built: True sends "t" and False
                ' sends "f". The header is present either way, so the server always gets an
                ' explicit answer rather than none.
                If (Me.includeAuthFormsHeader) Then
                    request.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "t")
                Else
                    request.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f")
                End If
            Catch exp As Exception
                ' Any exception raised while building the request or adding the header is written
                ' to the active error log. It is rethrown when no request was obtained; otherwise
                ' the call goes on with the request that was obtained.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListRequest.SoapExtension", "GetWebRequest", "Failed to add header:" + exp.Message)
                If (request Is Nothing) Then
                    Throw
                End If
            End Try
            Return request
        End Function
        
        '''<remarks/>
        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration.IncludeFormsAuthAcceptedHeader
            Set
                ' The value is only stored here. It affects requests built after this point,
                ' because GetWebRequest reads it per request. There is no getter, so callers
                ' cannot read the current setting back.
                Me.includeAuthFormsHeader = value
            End Set
        End Property
        
        '''<remarks/>
        Public Sub New()
            ' Base construction runs first, so the base Url and credential properties exist before
            ' this constructor assigns them.
            MyBase.New
            ' This assignment goes through the shadowing Url setter. At this point the explicit
            ' flag is still False, so the setter's switch-off branch can fire only if the base
            ' already held a localhost address; otherwise it just stores the configured address.
            Me.Url = My.MySettings.Default.Pelvera_Office_SharePoint_Remoting_ListManagement_Lists
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowing UseDefaultCredentials setter, which also marks
                ' the choice as explicit, so the next line has to clear that mark again.
                Me.UseDefaultCredentials = true
                ' The order matters: if these two lines were swapped, the flag would stay True and
                ' a later move of Url to a remote host would leave default credentials on.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local address the choice counts as made, so later Url changes never
                ' alter UseDefaultCredentials on their own.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Property Url() As String
            Get
                ' The value is read straight from the base; the shadowing exists only for the
                ' setter's extra logic.
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property, not the shadowing one, so the explicit flag
                    ' stays False. Moving back to a local address later does not switch default
                    ' credentials on again; only the constructor does that.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new address is stored only after the check, because the check must see the
                ' old one.
                MyBase.Url = value
            End Set
        End Property
        
        '''<remarks/>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Shadows hides the base member only for calls made through this type. Code that
                ' holds the object as SoapHttpClientProtocol reaches the base property directly,
                ' and the flag bookkeeping below is then skipped.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment, even of the value already in place, marks the choice as the
                ' caller's. From then on the Url setter leaves credentials alone for the lifetime
                ' of this proxy.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event GetListCompleted As GetListCompletedEventHandler
        
        '''<remarks/>
        Public Event GetListAndViewCompleted As GetListAndViewCompletedEventHandler
        
        '''<remarks/>
        Public Event DeleteListCompleted As DeleteListCompletedEventHandler
        
        '''<remarks/>
        Public Event AddListCompleted As AddListCompletedEventHandler
        
        '''<remarks/>
        Public Event AddListFromFeatureCompleted As AddListFromFeatureCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateListCompleted As UpdateListCompletedEventHandler
        
        '''<remarks/>
        Public Event GetListCollectionCompleted As GetListCollectionCompletedEventHandler
        
        '''<remarks/>
        Public Event GetListItemsCompleted As GetListItemsCompletedEventHandler
        
        '''<remarks/>
        Public Event GetListItemChangesCompleted As GetListItemChangesCompletedEventHandler
        
        '''<remarks/>
        Public Event GetListItemChangesSinceTokenCompleted As GetListItemChangesSinceTokenCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateListItemsCompleted As UpdateListItemsCompletedEventHandler
        
        '''<remarks/>
        Public Event AddDiscussionBoardItemCompleted As AddDiscussionBoardItemCompletedEventHandler
        
        '''<remarks/>
        Public Event GetVersionCollectionCompleted As GetVersionCollectionCompletedEventHandler
        
        '''<remarks/>
        Public Event AddAttachmentCompleted As AddAttachmentCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAttachmentCollectionCompleted As GetAttachmentCollectionCompletedEventHandler
        
        '''<remarks/>
        Public Event DeleteAttachmentCompleted As DeleteAttachmentCompletedEventHandler
        
        '''<remarks/>
        Public Event CheckOutFileCompleted As CheckOutFileCompletedEventHandler
        
        '''<remarks/>
        Public Event UndoCheckOutCompleted As UndoCheckOutCompletedEventHandler
        
        '''<remarks/>
        Public Event CheckInFileCompleted As CheckInFileCompletedEventHandler
        
        '''<remarks/>
        Public Event GetListContentTypesCompleted As GetListContentTypesCompletedEventHandler
        
        '''<remarks/>
        Public Event GetListContentTypeCompleted As GetListContentTypeCompletedEventHandler
        
        '''<remarks/>
        Public Event CreateContentTypeCompleted As CreateContentTypeCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateContentTypeCompleted As UpdateContentTypeCompletedEventHandler
        
        '''<remarks/>
        Public Event DeleteContentTypeCompleted As DeleteContentTypeCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateContentTypeXmlDocumentCompleted As UpdateContentTypeXmlDocumentCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateContentTypesXmlDocumentCompleted As UpdateContentTypesXmlDocumentCompletedEventHandler
        
        '''<remarks/>
        Public Event DeleteContentTypeXmlDocumentCompleted As DeleteContentTypeXmlDocumentCompletedEventHandler
        
        '''<remarks/>
        Public Event ApplyContentTypeToListCompleted As ApplyContentTypeToListCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetList(ByVal listName As String) As System.Xml.XmlNode
            ' Invoke looks up this method's SOAP attribute by the name string and serializes the
            ' array entries in parameter order. The string must therefore equal the method name
            ' exactly, and the array must follow the declared parameter order.
            Dim results() As Object = Me.Invoke("GetList", New Object() {listName})
            ' results(0) holds the deserialized return element. A SOAP fault is thrown as a
            ' SoapException out of Invoke, so this line is not reached on failure.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetList(ByVal listName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' BeginInvoke finds the same GetList metadata through the same name string, so the
            ' request is identical to the blocking one. callback and asyncState are passed through
            ' untouched and come back on the IAsyncResult.
            Return Me.BeginInvoke("GetList", New Object() {listName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetList(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' asyncResult must be the one BeginGetList returned. EndInvoke waits if the call is
            ' still running and rethrows any failure here rather than inside the callback.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetListAsync(ByVal listName As String)
            ' The short overload passes Nothing as userState, so the completion event reports a
            ' UserState of Nothing and callers cannot tell such calls apart by their state.
            Me.GetListAsync(listName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetListAsync(ByVal listName As String, ByVal userState As Object)
            ' The delegate is created lazily here rather than in the constructor. Two threads
            ' making the first call at once may each assign one, which does no harm because both
            ' point at the same handler.
            If (Me.GetListOperationCompleted Is Nothing) Then
                Me.GetListOperationCompleted = AddressOf Me.OnGetListOperationCompleted
            End If
            ' InvokeAsync returns at once, and the outcome arrives later through the stored
            ' delegate. A userState object still held by another pending call on this proxy makes
            ' InvokeAsync throw, so overlapping calls need distinct state objects.
            Me.InvokeAsync("GetList", New Object() {listName}, Me.GetListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetListOperationCompleted(ByVal arg As Object)
            ' GetListCompletedEvent is the hidden backing field Visual Basic creates for the
            ' event. When no handler is attached the result is dropped without building any event
            ' arguments.
            If (Not (Me.GetListCompletedEvent) Is Nothing) Then
                ' The base passes the callback's argument as Object; for InvokeAsync it is an
                ' InvokeCompletedEventArgs, which carries Results, Error, Cancelled and UserState.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is passed on together with the error and cancel flags.
                ' Extracting the node from it is left to GetListCompletedEventArgs, so when Error
                ' is set a handler should check it before reading the result.
                RaiseEvent GetListCompleted(Me, New GetListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListAndView", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListAndView(ByVal listName As String, ByVal viewName As String) As System.Xml.XmlNode
            ' The array holds two strings in declared order, listName then viewName. Swapping them
            ' would send each value under the other parameter's element without any local error.
            Dim results() As Object = Me.Invoke("GetListAndView", New Object() {listName, viewName})
            ' When the view name is given, the returned node comes from the same single request
            ' that also describes the list; the conversion is a direct cast with no check of the
            ' node's content.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetListAndView(ByVal listName As String, ByVal viewName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same operation name and argument order as the blocking call, so both routes produce
            ' the same request body.
            Return Me.BeginInvoke("GetListAndView", New Object() {listName, viewName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetListAndView(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' If the call failed, EndInvoke throws here and nothing is cast.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetListAndViewAsync(ByVal listName As String, ByVal viewName As String)
            ' The state is forwarded as Nothing; passing the three-argument overload a state
            ' object instead lets handlers match results to requests.
            Me.GetListAndViewAsync(listName, viewName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetListAndViewAsync(ByVal listName As String, ByVal viewName As String, ByVal userState As Object)
            If (Me.GetListAndViewOperationCompleted Is Nothing) Then
                Me.GetListAndViewOperationCompleted = AddressOf Me.OnGetListAndViewOperationCompleted
            End If
            ' Both view and list arguments travel in the array; the completion handler receives
            ' only the Results array, not these inputs, so callers needing them must carry them in
            ' userState.
            Me.InvokeAsync("GetListAndView", New Object() {listName, viewName}, Me.GetListAndViewOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetListAndViewOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListAndViewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' GetListAndViewCompletedEventArgs receives the raw results; the node is extracted
                ' there, not here.
                RaiseEvent GetListAndViewCompleted(Me, New GetListAndViewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteList(ByVal listName As String)
            ' DeleteList declares no return value, so the array returned by Invoke is ignored.
            ' Failure shows up only as an exception thrown from this call.
            Me.Invoke("DeleteList", New Object() {listName})
        End Sub
        
        '''<remarks/>
        Public Function BeginDeleteList(ByVal listName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The async start is the same as for operations with results; only the End method
            ' differs.
            Return Me.BeginInvoke("DeleteList", New Object() {listName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndDeleteList(ByVal asyncResult As System.IAsyncResult)
            ' EndInvoke still has to be called: it is the only place a failed delete becomes
            ' visible in the Begin/End style, and it releases the call's wait handle state. Its
            ' empty result is thrown away.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteListAsync(ByVal listName As String)
            ' The short form again supplies Nothing as state, so the completion event for a delete
            ' started this way reports a UserState of Nothing.
            Me.DeleteListAsync(listName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteListAsync(ByVal listName As String, ByVal userState As Object)
            If (Me.DeleteListOperationCompleted Is Nothing) Then
                Me.DeleteListOperationCompleted = AddressOf Me.OnDeleteListOperationCompleted
            End If
            ' The completion comes back through DeleteListOperationCompleted like every other
            ' operation, even though no value is returned.
            Me.InvokeAsync("DeleteList", New Object() {listName}, Me.DeleteListOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteListOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' With no result to carry, the plain AsyncCompletedEventArgs is used; handlers
                ' learn the outcome only from Error and Cancelled, and there is no Result property
                ' to read.
                RaiseEvent DeleteListCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AddList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddList(ByVal listName As String, ByVal description As String, ByVal templateID As Integer) As System.Xml.XmlNode
            ' templateID is an Integer boxed into the Object array and written as an integer
            ' element, while listName and description go as strings. For example AddList("Tasks",
            ' "Team tasks", 107) sends three elements in exactly that order.
            Dim results() As Object = Me.Invoke("AddList", New Object() {listName, description, templateID})
            ' The cast expects the response element to deserialize as an XmlNode, as declared on
            ' this method.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginAddList(ByVal listName As String, ByVal description As String, ByVal templateID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The Integer is boxed again here, separately from the blocking call's array; each
            ' call builds its own array, so concurrent calls do not share arguments.
            Return Me.BeginInvoke("AddList", New Object() {listName, description, templateID}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndAddList(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast of the first result slot, matching the blocking AddList.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AddListAsync(ByVal listName As String, ByVal description As String, ByVal templateID As Integer)
            Me.AddListAsync(listName, description, templateID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AddListAsync(ByVal listName As String, ByVal description As String, ByVal templateID As Integer, ByVal userState As Object)
            If (Me.AddListOperationCompleted Is Nothing) Then
                Me.AddListOperationCompleted = AddressOf Me.OnAddListOperationCompleted
            End If
            ' The three arguments are captured in a new array per call, so changing the caller's
            ' variables after this returns does not affect the request.
            Me.InvokeAsync("AddList", New Object() {listName, description, templateID}, Me.AddListOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddListOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' AddListCompletedEventArgs gets the same four values every completion handler in
                ' this class forwards.
                RaiseEvent AddListCompleted(Me, New AddListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AddListFromFeature", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddListFromFeature(ByVal listName As String, ByVal description As String, ByVal featureID As System.Guid, ByVal templateID As Integer) As System.Xml.XmlNode
            ' featureID is a Guid value type; it is boxed into the array and serialized as text in
            ' its standard hyphenated form. templateID still follows it as the last element, so
            ' the order differs from AddList by one inserted argument.
            Dim results() As Object = Me.Invoke("AddListFromFeature", New Object() {listName, description, featureID, templateID})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginAddListFromFeature(ByVal listName As String, ByVal description As String, ByVal featureID As System.Guid, ByVal templateID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Four arguments in the same order as the blocking call; getting the Guid and Integer
            ' in the wrong positions would be caught only when the serializer meets a mismatched
            ' type.
            Return Me.BeginInvoke("AddListFromFeature", New Object() {listName, description, featureID, templateID}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndAddListFromFeature(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' A failure raised by the service is rethrown here, before the cast.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AddListFromFeatureAsync(ByVal listName As String, ByVal description As String, ByVal featureID As System.Guid, ByVal templateID As Integer)
            ' Forwards all four arguments plus a Nothing state to the full overload.
            Me.AddListFromFeatureAsync(listName, description, featureID, templateID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AddListFromFeatureAsync(ByVal listName As String, ByVal description As String, ByVal featureID As System.Guid, ByVal templateID As Integer, ByVal userState As Object)
            If (Me.AddListFromFeatureOperationCompleted Is Nothing) Then
                Me.AddListFromFeatureOperationCompleted = AddressOf Me.OnAddListFromFeatureOperationCompleted
            End If
            ' The Guid is boxed once more into this call's own array; no argument values are
            ' cached between calls.
            Me.InvokeAsync("AddListFromFeature", New Object() {listName, description, featureID, templateID}, Me.AddListFromFeatureOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddListFromFeatureOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddListFromFeatureCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Completion is raised only when AddListFromFeatureCompleted has a handler, like
                ' every handler here.
                RaiseEvent AddListFromFeatureCompleted(Me, New AddListFromFeatureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateList(ByVal listName As String, ByVal listProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal listVersion As String) As System.Xml.XmlNode
            ' Four of the six arguments are XmlNode fragments. They are written into the request
            ' as literal XML at their parameter positions, so their content must already have the
            ' shape the service expects; nothing here checks it. listVersion is passed as plain
            ' text.
            Dim results() As Object = Me.Invoke("UpdateList", New Object() {listName, listProperties, newFields, updateFields, deleteFields, listVersion})
            ' The returned node is taken as is; reading the updated list's details from it is up
            ' to the caller.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginUpdateList(ByVal listName As String, ByVal listProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal listVersion As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The same six-entry array is built for the Begin route, in the same order.
            Return Me.BeginInvoke("UpdateList", New Object() {listName, listProperties, newFields, updateFields, deleteFields, listVersion}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndUpdateList(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast of the single result after EndInvoke has confirmed success.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateListAsync(ByVal listName As String, ByVal listProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal listVersion As String)
            ' Six arguments plus Nothing as state.
            Me.UpdateListAsync(listName, listProperties, newFields, updateFields, deleteFields, listVersion, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateListAsync(ByVal listName As String, ByVal listProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal listVersion As String, ByVal userState As Object)
            If (Me.UpdateListOperationCompleted Is Nothing) Then
                Me.UpdateListOperationCompleted = AddressOf Me.OnUpdateListOperationCompleted
            End If
            ' The XmlNode arguments are held by reference in the array until the request is
            ' serialized, so editing those nodes before the asynchronous call sends them could
            ' change what is sent.
            Me.InvokeAsync("UpdateList", New Object() {listName, listProperties, newFields, updateFields, deleteFields, listVersion}, Me.UpdateListOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateListOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UpdateListCompletedEventArgs receives the raw results together with the outcome
                ' flags.
                RaiseEvent UpdateListCompleted(Me, New UpdateListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListCollection() As System.Xml.XmlNode
            ' New Object(-1) {} declares an array whose upper bound is -1, which means zero
            ' elements: this operation takes no arguments, and Invoke is given an empty array
            ' rather than Nothing.
            Dim results() As Object = Me.Invoke("GetListCollection", New Object(-1) {})
            ' Even with no arguments, the response still has one return element, in slot 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetListCollection(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The zero-length array is built fresh for each call, here for the Begin route.
            Return Me.BeginInvoke("GetListCollection", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetListCollection(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The collection node comes from the first result slot.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetListCollectionAsync()
            ' With no operation arguments, the only value forwarded is the Nothing state.
            Me.GetListCollectionAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetListCollectionAsync(ByVal userState As Object)
            If (Me.GetListCollectionOperationCompleted Is Nothing) Then
                Me.GetListCollectionOperationCompleted = AddressOf Me.OnGetListCollectionOperationCompleted
            End If
            ' Again an empty argument array; the completion delegate is the only
            ' operation-specific object passed.
            Me.InvokeAsync("GetListCollection", New Object(-1) {}, Me.GetListCollectionOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetListCollectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListCollectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The collection node reaches handlers through
                ' GetListCollectionCompletedEventArgs.
                RaiseEvent GetListCollectionCompleted(Me, New GetListCollectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListItems", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListItems(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal webID As String) As System.Xml.XmlNode
            ' Seven arguments in declared order. rowLimit is a String, so a limit such as 100 is
            ' sent as the text "100" with no numeric check here, and query, viewFields and
            ' queryOptions are inserted as literal XML.
            Dim results() As Object = Me.Invoke("GetListItems", New Object() {listName, viewName, query, viewFields, rowLimit, queryOptions, webID})
            ' The item data comes back as a single node in slot 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetListItems(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal webID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same seven entries in the same order; keeping this array in step with the blocking
            ' one is what makes both routes send the same request.
            Return Me.BeginInvoke("GetListItems", New Object() {listName, viewName, query, viewFields, rowLimit, queryOptions, webID}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetListItems(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Any failure of the query is rethrown by EndInvoke before this cast.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetListItemsAsync(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal webID As String)
            ' All seven query arguments are forwarded with a Nothing state.
            Me.GetListItemsAsync(listName, viewName, query, viewFields, rowLimit, queryOptions, webID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetListItemsAsync(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal webID As String, ByVal userState As Object)
            If (Me.GetListItemsOperationCompleted Is Nothing) Then
                Me.GetListItemsOperationCompleted = AddressOf Me.OnGetListItemsOperationCompleted
            End If
            ' The query nodes are referenced, not copied, by this array until the request is
            ' written.
            Me.InvokeAsync("GetListItems", New Object() {listName, viewName, query, viewFields, rowLimit, queryOptions, webID}, Me.GetListItemsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetListItemsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListItemsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive the items through GetListItemsCompletedEventArgs.
                RaiseEvent GetListItemsCompleted(Me, New GetListItemsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListItemChanges", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListItemChanges(ByVal listName As String, ByVal viewFields As System.Xml.XmlNode, ByVal since As String, ByVal contains As System.Xml.XmlNode) As System.Xml.XmlNode
            ' since is passed as text with no date parsing or formatting here, so a date must
            ' already be turned into the text form the service expects. contains is an XmlNode
            ' filter inserted as literal XML.
            Dim results() As Object = Me.Invoke("GetListItemChanges", New Object() {listName, viewFields, since, contains})
            ' The changes come back as one node in the first result slot.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetListItemChanges(ByVal listName As String, ByVal viewFields As System.Xml.XmlNode, ByVal since As String, ByVal contains As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The four arguments are in the same order as the blocking call: listName, viewFields,
            ' since, contains.
            Return Me.BeginInvoke("GetListItemChanges", New Object() {listName, viewFields, since, contains}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetListItemChanges(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast follows EndInvoke, which rethrows failures first.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetListItemChangesAsync(ByVal listName As String, ByVal viewFields As System.Xml.XmlNode, ByVal since As String, ByVal contains As System.Xml.XmlNode)
            ' Forwards the four change-query arguments with a Nothing state.
            Me.GetListItemChangesAsync(listName, viewFields, since, contains, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetListItemChangesAsync(ByVal listName As String, ByVal viewFields As System.Xml.XmlNode, ByVal since As String, ByVal contains As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.GetListItemChangesOperationCompleted Is Nothing) Then
                Me.GetListItemChangesOperationCompleted = AddressOf Me.OnGetListItemChangesOperationCompleted
            End If
            ' The call's own argument array is handed to InvokeAsync, which serializes it when the
            ' request is sent.
            Me.InvokeAsync("GetListItemChanges", New Object() {listName, viewFields, since, contains}, Me.GetListItemChangesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetListItemChangesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListItemChangesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' GetListItemChangesCompletedEventArgs receives the raw results.
                RaiseEvent GetListItemChangesCompleted(Me, New GetListItemChangesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListItemChangesSinceToken", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListItemChangesSinceToken(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal changeToken As String, ByVal contains As System.Xml.XmlNode) As System.Xml.XmlNode
            ' The largest argument list in the class: eight entries, with changeToken seventh and
            ' contains eighth. The token is passed as an opaque string; nothing here reads or
            ' checks it.
            Dim results() As Object = Me.Invoke("GetListItemChangesSinceToken", New Object() {listName, viewName, query, viewFields, rowLimit, queryOptions, changeToken, contains})
            ' The result node is cast from slot 0; any new token in it must be read from that node
            ' by the caller.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetListItemChangesSinceToken(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal changeToken As String, ByVal contains As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The same eight-entry order as the blocking call; a slip here would move the token
            ' into the contains position.
            Return Me.BeginInvoke("GetListItemChangesSinceToken", New Object() {listName, viewName, query, viewFields, rowLimit, queryOptions, changeToken, contains}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetListItemChangesSinceToken(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast after EndInvoke succeeds.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetListItemChangesSinceTokenAsync(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal changeToken As String, ByVal contains As System.Xml.XmlNode)
            ' Eight arguments plus a Nothing state.
            Me.GetListItemChangesSinceTokenAsync(listName, viewName, query, viewFields, rowLimit, queryOptions, changeToken, contains, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetListItemChangesSinceTokenAsync(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal changeToken As String, ByVal contains As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.GetListItemChangesSinceTokenOperationCompleted Is Nothing) Then
                Me.GetListItemChangesSinceTokenOperationCompleted = AddressOf Me.OnGetListItemChangesSinceTokenOperationCompleted
            End If
            ' The eight-entry array is built per call, so overlapping calls with different tokens
            ' do not interfere in their arguments.
            Me.InvokeAsync("GetListItemChangesSinceToken", New Object() {listName, viewName, query, viewFields, rowLimit, queryOptions, changeToken, contains}, Me.GetListItemChangesSinceTokenOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetListItemChangesSinceTokenOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListItemChangesSinceTokenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The results reach handlers through
                ' GetListItemChangesSinceTokenCompletedEventArgs.
                RaiseEvent GetListItemChangesSinceTokenCompleted(Me, New GetListItemChangesSinceTokenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateListItems", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateListItems(ByVal listName As String, ByVal updates As System.Xml.XmlNode) As System.Xml.XmlNode
            ' updates is an XmlNode inserted as literal XML; one call carries whatever batch of
            ' changes that node describes, so there is no per-item call here.
            Dim results() As Object = Me.Invoke("UpdateListItems", New Object() {listName, updates})
            ' The single response node is returned to the caller without inspection.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginUpdateListItems(ByVal listName As String, ByVal updates As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Two arguments, listName then updates, as in the blocking call.
            Return Me.BeginInvoke("UpdateListItems", New Object() {listName, updates}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndUpdateListItems(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' A failure of the update is rethrown by EndInvoke before this cast.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateListItemsAsync(ByVal listName As String, ByVal updates As System.Xml.XmlNode)
            ' Forwards the list name and update node with a Nothing state.
            Me.UpdateListItemsAsync(listName, updates, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateListItemsAsync(ByVal listName As String, ByVal updates As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.UpdateListItemsOperationCompleted Is Nothing) Then
                Me.UpdateListItemsOperationCompleted = AddressOf Me.OnUpdateListItemsOperationCompleted
            End If
            ' The updates node is referenced by the array, not cloned, until it is serialized.
            Me.InvokeAsync("UpdateListItems", New Object() {listName, updates}, Me.UpdateListItemsOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateListItemsOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateListItemsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UpdateListItemsCompletedEventArgs gets the raw results and outcome flags.
                RaiseEvent UpdateListItemsCompleted(Me, New UpdateListItemsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AddDiscussionBoardItem", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddDiscussionBoardItem(ByVal listName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal message() As Byte) As System.Xml.XmlNode
            ' The base64Binary data type makes the serializer write message as base64 text; for
            ' example the three bytes 1, 2, 3 become "AQID". Because Begin and Async look up the
            ' same metadata by this name, they encode the bytes the same way although their own
            ' parameters carry no attribute.
            Dim results() As Object = Me.Invoke("AddDiscussionBoardItem", New Object() {listName, message})
            ' Result node from the first slot.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginAddDiscussionBoardItem(ByVal listName As String, ByVal message() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The byte array is passed by reference into the argument array; it is encoded only
            ' when the request is written.
            Return Me.BeginInvoke("AddDiscussionBoardItem", New Object() {listName, message}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndAddDiscussionBoardItem(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast after EndInvoke, which rethrows failures.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AddDiscussionBoardItemAsync(ByVal listName As String, ByVal message() As Byte)
            ' Forwards the name and bytes with a Nothing state.
            Me.AddDiscussionBoardItemAsync(listName, message, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AddDiscussionBoardItemAsync(ByVal listName As String, ByVal message() As Byte, ByVal userState As Object)
            If (Me.AddDiscussionBoardItemOperationCompleted Is Nothing) Then
                Me.AddDiscussionBoardItemOperationCompleted = AddressOf Me.OnAddDiscussionBoardItemOperationCompleted
            End If
            ' Changing the byte array's contents before the request is written could change what
            ' is sent, since it is not copied here.
            Me.InvokeAsync("AddDiscussionBoardItem", New Object() {listName, message}, Me.AddDiscussionBoardItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddDiscussionBoardItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddDiscussionBoardItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' AddDiscussionBoardItemCompletedEventArgs receives the raw results.
                RaiseEvent AddDiscussionBoardItemCompleted(Me, New AddDiscussionBoardItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetVersionCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVersionCollection(ByVal strlistID As String, ByVal strlistItemID As String, ByVal strFieldName As String) As System.Xml.XmlNode
            ' All three identifiers, including the list and item ID, are passed as strings; no
            ' conversion or validation happens before sending.
            Dim results() As Object = Me.Invoke("GetVersionCollection", New Object() {strlistID, strlistItemID, strFieldName})
            ' The version data is one node in slot 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetVersionCollection(ByVal strlistID As String, ByVal strlistItemID As String, ByVal strFieldName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The same three strings in the same order as the blocking call.
            Return Me.BeginInvoke("GetVersionCollection", New Object() {strlistID, strlistItemID, strFieldName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetVersionCollection(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast after a successful EndInvoke.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetVersionCollectionAsync(ByVal strlistID As String, ByVal strlistItemID As String, ByVal strFieldName As String)
            ' Three identifiers plus a Nothing state.
            Me.GetVersionCollectionAsync(strlistID, strlistItemID, strFieldName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetVersionCollectionAsync(ByVal strlistID As String, ByVal strlistItemID As String, ByVal strFieldName As String, ByVal userState As Object)
            If (Me.GetVersionCollectionOperationCompleted Is Nothing) Then
                Me.GetVersionCollectionOperationCompleted = AddressOf Me.OnGetVersionCollectionOperationCompleted
            End If
            ' Array order strlistID, strlistItemID, strFieldName mirrors the declaration.
            Me.InvokeAsync("GetVersionCollection", New Object() {strlistID, strlistItemID, strFieldName}, Me.GetVersionCollectionOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVersionCollectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetVersionCollectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' GetVersionCollectionCompletedEventArgs gets the raw results.
                RaiseEvent GetVersionCollectionCompleted(Me, New GetVersionCollectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AddAttachment", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddAttachment(ByVal listName As String, ByVal listItemID As String, ByVal fileName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal attachment() As Byte) As String
            ' The attachment bytes are base64-encoded through the attribute on this parameter, as
            ' with AddDiscussionBoardItem; fileName and listItemID are plain strings.
            Dim results() As Object = Me.Invoke("AddAttachment", New Object() {listName, listItemID, fileName, attachment})
            ' The return is a String, not a node, so the cast is to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginAddAttachment(ByVal listName As String, ByVal listItemID As String, ByVal fileName As String, ByVal attachment() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin route builds the same four-entry array; it shares this method's base64
            ' encoding through the name lookup.
            Return Me.BeginInvoke("AddAttachment", New Object() {listName, listItemID, fileName, attachment}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndAddAttachment(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The String result is cast after EndInvoke succeeds.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AddAttachmentAsync(ByVal listName As String, ByVal listItemID As String, ByVal fileName As String, ByVal attachment() As Byte)
            ' Forwards all four values with a Nothing state.
            Me.AddAttachmentAsync(listName, listItemID, fileName, attachment, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AddAttachmentAsync(ByVal listName As String, ByVal listItemID As String, ByVal fileName As String, ByVal attachment() As Byte, ByVal userState As Object)
            If (Me.AddAttachmentOperationCompleted Is Nothing) Then
                Me.AddAttachmentOperationCompleted = AddressOf Me.OnAddAttachmentOperationCompleted
            End If
            ' The byte array is referenced by this call's array until it is encoded.
            Me.InvokeAsync("AddAttachment", New Object() {listName, listItemID, fileName, attachment}, Me.AddAttachmentOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddAttachmentOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddAttachmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' AddAttachmentCompletedEventArgs receives the raw results, including the returned
                ' string.
                RaiseEvent AddAttachmentCompleted(Me, New AddAttachmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetAttachmentCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAttachmentCollection(ByVal listName As String, ByVal listItemID As String) As System.Xml.XmlNode
            ' Two strings, listName then listItemID, the same pair AddAttachment starts with.
            Dim results() As Object = Me.Invoke("GetAttachmentCollection", New Object() {listName, listItemID})
            ' The attachment list arrives as one node in the first slot.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetAttachmentCollection(ByVal listName As String, ByVal listItemID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same two-entry order as the blocking call.
            Return Me.BeginInvoke("GetAttachmentCollection", New Object() {listName, listItemID}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetAttachmentCollection(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast after EndInvoke.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAttachmentCollectionAsync(ByVal listName As String, ByVal listItemID As String)
            ' Forwards the two identifiers with a Nothing state.
            Me.GetAttachmentCollectionAsync(listName, listItemID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAttachmentCollectionAsync(ByVal listName As String, ByVal listItemID As String, ByVal userState As Object)
            If (Me.GetAttachmentCollectionOperationCompleted Is Nothing) Then
                Me.GetAttachmentCollectionOperationCompleted = AddressOf Me.OnGetAttachmentCollectionOperationCompleted
            End If
            ' Completion arrives through GetAttachmentCollectionOperationCompleted.
            Me.InvokeAsync("GetAttachmentCollection", New Object() {listName, listItemID}, Me.GetAttachmentCollectionOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAttachmentCollectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAttachmentCollectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' GetAttachmentCollectionCompletedEventArgs gets the raw results.
                RaiseEvent GetAttachmentCollectionCompleted(Me, New GetAttachmentCollectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteAttachment", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteAttachment(ByVal listName As String, ByVal listItemID As String, ByVal url As String)
            ' Visual Basic names are case-insensitive, so inside this method url is the parameter
            ' and hides the proxy's Url property; the value sent is the attachment's address
            ' argument, not the service endpoint.
            Me.Invoke("DeleteAttachment", New Object() {listName, listItemID, url})
        End Sub
        
        '''<remarks/>
        Public Function BeginDeleteAttachment(ByVal listName As String, ByVal listItemID As String, ByVal url As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The parameter url here also hides the Url property; the endpoint still comes from
            ' the base class, not from this argument.
            Return Me.BeginInvoke("DeleteAttachment", New Object() {listName, listItemID, url}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndDeleteAttachment(ByVal asyncResult As System.IAsyncResult)
            ' EndInvoke is the only place a failed deletion shows up in this style; there is
            ' nothing to return.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteAttachmentAsync(ByVal listName As String, ByVal listItemID As String, ByVal url As String)
            ' Forwards the three values with a Nothing state.
            Me.DeleteAttachmentAsync(listName, listItemID, url, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteAttachmentAsync(ByVal listName As String, ByVal listItemID As String, ByVal url As String, ByVal userState As Object)
            If (Me.DeleteAttachmentOperationCompleted Is Nothing) Then
                Me.DeleteAttachmentOperationCompleted = AddressOf Me.OnDeleteAttachmentOperationCompleted
            End If
            ' The completion for this void operation still goes through its own delegate.
            Me.InvokeAsync("DeleteAttachment", New Object() {listName, listItemID, url}, Me.DeleteAttachmentOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteAttachmentOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteAttachmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As with DeleteList, no result exists, so plain AsyncCompletedEventArgs is raised
                ' and only Error and Cancelled describe the outcome.
                RaiseEvent DeleteAttachmentCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CheckOutFile", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckOutFile(ByVal pageUrl As String, ByVal checkoutToLocal As String, ByVal lastmodified As String) As Boolean
            ' checkoutToLocal and lastmodified are passed as strings, not Boolean or date values,
            ' so they travel as text exactly as given.
            Dim results() As Object = Me.Invoke("CheckOutFile", New Object() {pageUrl, checkoutToLocal, lastmodified})
            ' The return is a Boolean, so the boxed result is converted with CType instead of cast
            ' to a node.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginCheckOutFile(ByVal pageUrl As String, ByVal checkoutToLocal As String, ByVal lastmodified As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same three string arguments in the same order.
            Return Me.BeginInvoke("CheckOutFile", New Object() {pageUrl, checkoutToLocal, lastmodified}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndCheckOutFile(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Boolean result after EndInvoke, which rethrows any failure.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckOutFileAsync(ByVal pageUrl As String, ByVal checkoutToLocal As String, ByVal lastmodified As String)
            ' Forwards the three values with a Nothing state.
            Me.CheckOutFileAsync(pageUrl, checkoutToLocal, lastmodified, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckOutFileAsync(ByVal pageUrl As String, ByVal checkoutToLocal As String, ByVal lastmodified As String, ByVal userState As Object)
            If (Me.CheckOutFileOperationCompleted Is Nothing) Then
                Me.CheckOutFileOperationCompleted = AddressOf Me.OnCheckOutFileOperationCompleted
            End If
            ' The check-out request is sent through its own completion delegate.
            Me.InvokeAsync("CheckOutFile", New Object() {pageUrl, checkoutToLocal, lastmodified}, Me.CheckOutFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckOutFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckOutFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' CheckOutFileCompletedEventArgs gets the raw results holding the Boolean.
                RaiseEvent CheckOutFileCompleted(Me, New CheckOutFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UndoCheckOut", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UndoCheckOut(ByVal pageUrl As String) As Boolean
            ' A single argument, the page URL; as with CheckOutFile the answer is a Boolean.
            Dim results() As Object = Me.Invoke("UndoCheckOut", New Object() {pageUrl})
            ' The boxed Boolean is converted with CType.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginUndoCheckOut(ByVal pageUrl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' One-entry argument array for the Begin route.
            Return Me.BeginInvoke("UndoCheckOut", New Object() {pageUrl}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndUndoCheckOut(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Boolean result after EndInvoke.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UndoCheckOutAsync(ByVal pageUrl As String)
            ' Forwards the URL with a Nothing state.
            Me.UndoCheckOutAsync(pageUrl, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UndoCheckOutAsync(ByVal pageUrl As String, ByVal userState As Object)
            If (Me.UndoCheckOutOperationCompleted Is Nothing) Then
                Me.UndoCheckOutOperationCompleted = AddressOf Me.OnUndoCheckOutOperationCompleted
            End If
            ' One-entry array handed to InvokeAsync.
            Me.InvokeAsync("UndoCheckOut", New Object() {pageUrl}, Me.UndoCheckOutOperationCompleted, userState)
        End Sub
        
        Private Sub OnUndoCheckOutOperationCompleted(ByVal arg As Object)
            If (Not (Me.UndoCheckOutCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UndoCheckOutCompletedEventArgs receives the raw results.
                RaiseEvent UndoCheckOutCompleted(Me, New UndoCheckOutCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CheckInFile", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckInFile(ByVal pageUrl As String, ByVal comment As String, ByVal CheckinType As String) As Boolean
            ' CheckinType is a String, so any check-in kind is sent as text with no check against
            ' allowed values here; comment can be any text.
            Dim results() As Object = Me.Invoke("CheckInFile", New Object() {pageUrl, comment, CheckinType})
            ' Boolean result converted with CType.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginCheckInFile(ByVal pageUrl As String, ByVal comment As String, ByVal CheckinType As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same three strings in the same order.
            Return Me.BeginInvoke("CheckInFile", New Object() {pageUrl, comment, CheckinType}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndCheckInFile(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Boolean result after EndInvoke.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckInFileAsync(ByVal pageUrl As String, ByVal comment As String, ByVal CheckinType As String)
            ' Forwards the three values with a Nothing state.
            Me.CheckInFileAsync(pageUrl, comment, CheckinType, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckInFileAsync(ByVal pageUrl As String, ByVal comment As String, ByVal CheckinType As String, ByVal userState As Object)
            If (Me.CheckInFileOperationCompleted Is Nothing) Then
                Me.CheckInFileOperationCompleted = AddressOf Me.OnCheckInFileOperationCompleted
            End If
            ' Completion arrives through CheckInFileOperationCompleted.
            Me.InvokeAsync("CheckInFile", New Object() {pageUrl, comment, CheckinType}, Me.CheckInFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckInFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckInFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' CheckInFileCompletedEventArgs receives the raw results.
                RaiseEvent CheckInFileCompleted(Me, New CheckInFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListContentTypes", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListContentTypes(ByVal listName As String, ByVal contentTypeId As String) As System.Xml.XmlNode
            ' The name string here, GetListContentTypes, differs from GetListContentType only by
            ' its final letter, so a typo would silently call the other operation with the same
            ' two arguments.
            Dim results() As Object = Me.Invoke("GetListContentTypes", New Object() {listName, contentTypeId})
            ' Result node from slot 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetListContentTypes(ByVal listName As String, ByVal contentTypeId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same two-entry order, listName then contentTypeId.
            Return Me.BeginInvoke("GetListContentTypes", New Object() {listName, contentTypeId}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetListContentTypes(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast after EndInvoke.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetListContentTypesAsync(ByVal listName As String, ByVal contentTypeId As String)
            ' Forwards the two values with a Nothing state.
            Me.GetListContentTypesAsync(listName, contentTypeId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetListContentTypesAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal userState As Object)
            If (Me.GetListContentTypesOperationCompleted Is Nothing) Then
                Me.GetListContentTypesOperationCompleted = AddressOf Me.OnGetListContentTypesOperationCompleted
            End If
            ' Completion goes through the plural operation's own delegate, separate from the
            ' singular one.
            Me.InvokeAsync("GetListContentTypes", New Object() {listName, contentTypeId}, Me.GetListContentTypesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetListContentTypesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListContentTypesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' GetListContentTypesCompletedEventArgs gets the raw results.
                RaiseEvent GetListContentTypesCompleted(Me, New GetListContentTypesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListContentType", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListContentType(ByVal listName As String, ByVal contentTypeId As String) As System.Xml.XmlNode
            ' The singular operation; it takes the same argument pair as the plural one, so only
            ' this name string decides which is called.
            Dim results() As Object = Me.Invoke("GetListContentType", New Object() {listName, contentTypeId})
            ' Result node from slot 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginGetListContentType(ByVal listName As String, ByVal contentTypeId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same pair in the same order.
            Return Me.BeginInvoke("GetListContentType", New Object() {listName, contentTypeId}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetListContentType(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast after EndInvoke.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetListContentTypeAsync(ByVal listName As String, ByVal contentTypeId As String)
            ' Forwards the two values with a Nothing state.
            Me.GetListContentTypeAsync(listName, contentTypeId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetListContentTypeAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal userState As Object)
            If (Me.GetListContentTypeOperationCompleted Is Nothing) Then
                Me.GetListContentTypeOperationCompleted = AddressOf Me.OnGetListContentTypeOperationCompleted
            End If
            ' Uses GetListContentTypeOperationCompleted, distinct from the plural operation's
            ' delegate.
            Me.InvokeAsync("GetListContentType", New Object() {listName, contentTypeId}, Me.GetListContentTypeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetListContentTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListContentTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' GetListContentTypeCompletedEventArgs receives the raw results.
                RaiseEvent GetListContentTypeCompleted(Me, New GetListContentTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CreateContentType", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateContentType(ByVal listName As String, ByVal displayName As String, ByVal parentType As String, ByVal fields As System.Xml.XmlNode, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal addToView As String) As String
            ' Six arguments: four strings and two XmlNode fragments inserted as literal XML.
            ' addToView is a String even though it reads as a yes/no choice, so it is sent as
            ' text.
            Dim results() As Object = Me.Invoke("CreateContentType", New Object() {listName, displayName, parentType, fields, contentTypeProperties, addToView})
            ' This operation returns a String, not a node.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginCreateContentType(ByVal listName As String, ByVal displayName As String, ByVal parentType As String, ByVal fields As System.Xml.XmlNode, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal addToView As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same six entries in the same order.
            Return Me.BeginInvoke("CreateContentType", New Object() {listName, displayName, parentType, fields, contentTypeProperties, addToView}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndCreateContentType(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' String result cast after EndInvoke.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CreateContentTypeAsync(ByVal listName As String, ByVal displayName As String, ByVal parentType As String, ByVal fields As System.Xml.XmlNode, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal addToView As String)
            ' Forwards all six arguments with a Nothing state.
            Me.CreateContentTypeAsync(listName, displayName, parentType, fields, contentTypeProperties, addToView, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreateContentTypeAsync(ByVal listName As String, ByVal displayName As String, ByVal parentType As String, ByVal fields As System.Xml.XmlNode, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal addToView As String, ByVal userState As Object)
            If (Me.CreateContentTypeOperationCompleted Is Nothing) Then
                Me.CreateContentTypeOperationCompleted = AddressOf Me.OnCreateContentTypeOperationCompleted
            End If
            ' The two XmlNode arguments are referenced, not copied, until the request is written.
            Me.InvokeAsync("CreateContentType", New Object() {listName, displayName, parentType, fields, contentTypeProperties, addToView}, Me.CreateContentTypeOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateContentTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateContentTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' CreateContentTypeCompletedEventArgs receives the raw results with the returned
                ' string.
                RaiseEvent CreateContentTypeCompleted(Me, New CreateContentTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateContentType", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateContentType(ByVal listName As String, ByVal contentTypeId As String, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal addToView As String) As System.Xml.XmlNode
            ' Seven arguments with the same trailing pattern as UpdateList (new, update and delete
            ' field nodes) but preceded by a content type ID and followed by addToView instead of
            ' a version.
            Dim results() As Object = Me.Invoke("UpdateContentType", New Object() {listName, contentTypeId, contentTypeProperties, newFields, updateFields, deleteFields, addToView})
            ' Result node from slot 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginUpdateContentType(ByVal listName As String, ByVal contentTypeId As String, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal addToView As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same seven entries in the same order.
            Return Me.BeginInvoke("UpdateContentType", New Object() {listName, contentTypeId, contentTypeProperties, newFields, updateFields, deleteFields, addToView}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndUpdateContentType(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast after EndInvoke.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateContentTypeAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal addToView As String)
            ' Forwards all seven arguments with a Nothing state.
            Me.UpdateContentTypeAsync(listName, contentTypeId, contentTypeProperties, newFields, updateFields, deleteFields, addToView, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateContentTypeAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal contentTypeProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal addToView As String, ByVal userState As Object)
            If (Me.UpdateContentTypeOperationCompleted Is Nothing) Then
                Me.UpdateContentTypeOperationCompleted = AddressOf Me.OnUpdateContentTypeOperationCompleted
            End If
            ' The seven-entry array is built per call.
            Me.InvokeAsync("UpdateContentType", New Object() {listName, contentTypeId, contentTypeProperties, newFields, updateFields, deleteFields, addToView}, Me.UpdateContentTypeOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateContentTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateContentTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UpdateContentTypeCompletedEventArgs gets the raw results.
                RaiseEvent UpdateContentTypeCompleted(Me, New UpdateContentTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteContentType", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteContentType(ByVal listName As String, ByVal contentTypeId As String) As System.Xml.XmlNode
            ' Unlike DeleteList, this delete returns a node, so it uses a result-carrying event
            ' args type in its async path.
            Dim results() As Object = Me.Invoke("DeleteContentType", New Object() {listName, contentTypeId})
            ' Result node from slot 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginDeleteContentType(ByVal listName As String, ByVal contentTypeId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same two-entry order.
            Return Me.BeginInvoke("DeleteContentType", New Object() {listName, contentTypeId}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndDeleteContentType(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast after EndInvoke.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DeleteContentTypeAsync(ByVal listName As String, ByVal contentTypeId As String)
            ' Forwards the two values with a Nothing state.
            Me.DeleteContentTypeAsync(listName, contentTypeId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteContentTypeAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal userState As Object)
            If (Me.DeleteContentTypeOperationCompleted Is Nothing) Then
                Me.DeleteContentTypeOperationCompleted = AddressOf Me.OnDeleteContentTypeOperationCompleted
            End If
            ' Completion arrives through DeleteContentTypeOperationCompleted.
            Me.InvokeAsync("DeleteContentType", New Object() {listName, contentTypeId}, Me.DeleteContentTypeOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteContentTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteContentTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' DeleteContentTypeCompletedEventArgs, not plain AsyncCompletedEventArgs, because
                ' a result exists here.
                RaiseEvent DeleteContentTypeCompleted(Me, New DeleteContentTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateContentTypeXmlDocument", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateContentTypeXmlDocument(ByVal listName As String, ByVal contentTypeId As String, ByVal newDocument As System.Xml.XmlNode) As System.Xml.XmlNode
            ' Singular form: it names one content type by ID, and newDocument is inserted as
            ' literal XML. The plural operation below differs by one letter in its name and drops
            ' the ID.
            Dim results() As Object = Me.Invoke("UpdateContentTypeXmlDocument", New Object() {listName, contentTypeId, newDocument})
            ' Result node from slot 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginUpdateContentTypeXmlDocument(ByVal listName As String, ByVal contentTypeId As String, ByVal newDocument As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Three entries, listName, contentTypeId, newDocument.
            Return Me.BeginInvoke("UpdateContentTypeXmlDocument", New Object() {listName, contentTypeId, newDocument}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndUpdateContentTypeXmlDocument(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast after EndInvoke.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateContentTypeXmlDocumentAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal newDocument As System.Xml.XmlNode)
            ' Forwards the three values with a Nothing state.
            Me.UpdateContentTypeXmlDocumentAsync(listName, contentTypeId, newDocument, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateContentTypeXmlDocumentAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal newDocument As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.UpdateContentTypeXmlDocumentOperationCompleted Is Nothing) Then
                Me.UpdateContentTypeXmlDocumentOperationCompleted = AddressOf Me.OnUpdateContentTypeXmlDocumentOperationCompleted
            End If
            ' newDocument is referenced by the array until the request is serialized.
            Me.InvokeAsync("UpdateContentTypeXmlDocument", New Object() {listName, contentTypeId, newDocument}, Me.UpdateContentTypeXmlDocumentOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateContentTypeXmlDocumentOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateContentTypeXmlDocumentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UpdateContentTypeXmlDocumentCompletedEventArgs gets the raw results.
                RaiseEvent UpdateContentTypeXmlDocumentCompleted(Me, New UpdateContentTypeXmlDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateContentTypesXmlDocument", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateContentTypesXmlDocument(ByVal listName As String, ByVal newDocument As System.Xml.XmlNode) As System.Xml.XmlNode
            ' Plural form: only listName and the document node, with no content type ID; the name
            ' string must keep its "Types" spelling to reach this operation.
            Dim results() As Object = Me.Invoke("UpdateContentTypesXmlDocument", New Object() {listName, newDocument})
            ' Result node from slot 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginUpdateContentTypesXmlDocument(ByVal listName As String, ByVal newDocument As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Two entries in the same order.
            Return Me.BeginInvoke("UpdateContentTypesXmlDocument", New Object() {listName, newDocument}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndUpdateContentTypesXmlDocument(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast after EndInvoke.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateContentTypesXmlDocumentAsync(ByVal listName As String, ByVal newDocument As System.Xml.XmlNode)
            ' Forwards the two values with a Nothing state.
            Me.UpdateContentTypesXmlDocumentAsync(listName, newDocument, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateContentTypesXmlDocumentAsync(ByVal listName As String, ByVal newDocument As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.UpdateContentTypesXmlDocumentOperationCompleted Is Nothing) Then
                Me.UpdateContentTypesXmlDocumentOperationCompleted = AddressOf Me.OnUpdateContentTypesXmlDocumentOperationCompleted
            End If
            ' Uses the plural operation's own completion delegate.
            Me.InvokeAsync("UpdateContentTypesXmlDocument", New Object() {listName, newDocument}, Me.UpdateContentTypesXmlDocumentOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateContentTypesXmlDocumentOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateContentTypesXmlDocumentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UpdateContentTypesXmlDocumentCompletedEventArgs gets the raw results.
                RaiseEvent UpdateContentTypesXmlDocumentCompleted(Me, New UpdateContentTypesXmlDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteContentTypeXmlDocument", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteContentTypeXmlDocument(ByVal listName As String, ByVal contentTypeId As String, ByVal documentUri As String) As System.Xml.XmlNode
            ' documentUri is a plain string naming the document to remove; it is passed as text
            ' with no URI parsing here.
            Dim results() As Object = Me.Invoke("DeleteContentTypeXmlDocument", New Object() {listName, contentTypeId, documentUri})
            ' Result node from slot 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginDeleteContentTypeXmlDocument(ByVal listName As String, ByVal contentTypeId As String, ByVal documentUri As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Three entries in the same order.
            Return Me.BeginInvoke("DeleteContentTypeXmlDocument", New Object() {listName, contentTypeId, documentUri}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndDeleteContentTypeXmlDocument(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast after EndInvoke.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DeleteContentTypeXmlDocumentAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal documentUri As String)
            ' Forwards the three values with a Nothing state.
            Me.DeleteContentTypeXmlDocumentAsync(listName, contentTypeId, documentUri, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteContentTypeXmlDocumentAsync(ByVal listName As String, ByVal contentTypeId As String, ByVal documentUri As String, ByVal userState As Object)
            If (Me.DeleteContentTypeXmlDocumentOperationCompleted Is Nothing) Then
                Me.DeleteContentTypeXmlDocumentOperationCompleted = AddressOf Me.OnDeleteContentTypeXmlDocumentOperationCompleted
            End If
            ' Completion arrives through DeleteContentTypeXmlDocumentOperationCompleted.
            Me.InvokeAsync("DeleteContentTypeXmlDocument", New Object() {listName, contentTypeId, documentUri}, Me.DeleteContentTypeXmlDocumentOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteContentTypeXmlDocumentOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteContentTypeXmlDocumentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' DeleteContentTypeXmlDocumentCompletedEventArgs gets the raw results.
                RaiseEvent DeleteContentTypeXmlDocumentCompleted(Me, New DeleteContentTypeXmlDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/ApplyContentTypeToList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ApplyContentTypeToList(ByVal webUrl As String, ByVal contentTypeId As String, ByVal listName As String) As System.Xml.XmlNode
            ' The argument order here is webUrl, contentTypeId, listName, with the list name last,
            ' unlike every other operation that takes one. Callers used to the other methods can
            ' easily swap the first and last values.
            Dim results() As Object = Me.Invoke("ApplyContentTypeToList", New Object() {webUrl, contentTypeId, listName})
            ' Result node from slot 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Function BeginApplyContentTypeToList(ByVal webUrl As String, ByVal contentTypeId As String, ByVal listName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The Begin route keeps the same unusual order.
            Return Me.BeginInvoke("ApplyContentTypeToList", New Object() {webUrl, contentTypeId, listName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndApplyContentTypeToList(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast after EndInvoke.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ApplyContentTypeToListAsync(ByVal webUrl As String, ByVal contentTypeId As String, ByVal listName As String)
            ' Forwards the three values in the same order with a Nothing state.
            Me.ApplyContentTypeToListAsync(webUrl, contentTypeId, listName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ApplyContentTypeToListAsync(ByVal webUrl As String, ByVal contentTypeId As String, ByVal listName As String, ByVal userState As Object)
            If (Me.ApplyContentTypeToListOperationCompleted Is Nothing) Then
                Me.ApplyContentTypeToListOperationCompleted = AddressOf Me.OnApplyContentTypeToListOperationCompleted
            End If
            ' The three-entry array keeps webUrl first.
            Me.InvokeAsync("ApplyContentTypeToList", New Object() {webUrl, contentTypeId, listName}, Me.ApplyContentTypeToListOperationCompleted, userState)
        End Sub
        
        Private Sub OnApplyContentTypeToListOperationCompleted(ByVal arg As Object)
            If (Not (Me.ApplyContentTypeToListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' ApplyContentTypeToListCompletedEventArgs gets the raw results.
                RaiseEvent ApplyContentTypeToListCompleted(Me, New ApplyContentTypeToListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards to the base, which cancels the pending InvokeAsync call started with this
            ' same userState; its completion handler then sees Cancelled set. Calls started
            ' through the Begin methods are not tracked by userState and are not affected.
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' Decides whether an address counts as local by its text alone. Used by the constructor
        ''' and the Url setter, each time on the old and the new address.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing, or the String.Empty instance, counts as not local and skips the Uri parse.
            If ((url Is Nothing) _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Any other string must be an absolute URI, because the Uri constructor throws for
            ' text it cannot parse as one, and that exception reaches the constructor or the Url
            ' setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024) _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Every address that fails either test is treated as remote.
            Return false
        End Function
    End Class
    
    
End Namespace
