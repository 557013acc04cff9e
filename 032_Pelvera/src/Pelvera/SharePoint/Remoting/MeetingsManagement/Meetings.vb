' Wraps a remote meetings SOAP service. Each operation packs its arguments into an object array in
' parameter order and passes that array, with the operation's own name, to the base Invoke,
' BeginInvoke or InvokeAsync. Operations with a reply read an XmlNode from index 0 of the result.
' The event-based path caches one SendOrPostCallback per operation and sends completion through a
' private handler that raises a typed Completed event. The constructor, the shadowed Url and
' UseDefaultCredentials properties and IsLocalFileSystemWebService share one flag that decides
' whether a URL change may switch default credentials off, so the constructor reads Url before it
' fixes that flag.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.MeetingsManagement
    
    ''' <summary>
    ''' Client for the meetings SOAP service. Every operation comes in four forms: blocking,
    ''' Begin/End, an event-based ...Async call, and a private completion handler that raises the
    ''' matching ...Completed event. The binding name and namespace must match the service
    ''' description, or requests go to elements the server does not recognise.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="MeetingsSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/meetings/")>  _
    Public Class Meetings
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One cached completion delegate per operation, each set lazily by its ...Async method so
        ''' repeated calls do not allocate a new delegate.
        ''' </summary>
        Private CreateWorkspaceOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Stays Nothing until the first DeleteWorkspaceAsync call. The check and assignment there
        ''' take no lock, so two threads making that first call at once may each store a delegate,
        ''' and both delegates point at OnDeleteWorkspaceOperationCompleted.
        ''' </summary>
        Private DeleteWorkspaceOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by GetMeetingWorkspacesAsync. Its handler passes the base results array into
        ''' GetMeetingWorkspacesCompletedEventArgs, so the XmlNode reply reaches subscribers through
        ''' that type.
        ''' </summary>
        Private GetMeetingWorkspacesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by SetWorkspaceTitleAsync. Its handler raises plain AsyncCompletedEventArgs
        ''' because the operation returns no value.
        ''' </summary>
        Private SetWorkspaceTitleOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by AddMeetingFromICalAsync. Its handler passes the results array into
        ''' AddMeetingFromICalCompletedEventArgs.
        ''' </summary>
        Private AddMeetingFromICalOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by AddMeetingAsync and bound to OnAddMeetingOperationCompleted, the only handler
        ''' that raises AddMeetingCompleted.
        ''' </summary>
        Private AddMeetingOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by UpdateMeetingFromICalAsync. The reply of that operation reaches subscribers
        ''' inside UpdateMeetingFromICalCompletedEventArgs.
        ''' </summary>
        Private UpdateMeetingFromICalOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by UpdateMeetingAsync. UpdateMeeting has no return value, so its handler carries
        ''' only the error, the cancellation and the userState.
        ''' </summary>
        Private UpdateMeetingOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by RemoveMeetingAsync. Like the handlers of the other operations without a reply,
        ''' its handler raises AsyncCompletedEventArgs.
        ''' </summary>
        Private RemoveMeetingOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by SetAttendeeResponseAsync and bound to OnSetAttendeeResponseOperationCompleted.
        ''' </summary>
        Private SetAttendeeResponseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by GetMeetingsInformationAsync. The reply travels to subscribers in
        ''' GetMeetingsInformationCompletedEventArgs.
        ''' </summary>
        Private GetMeetingsInformationOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by RestoreMeetingAsync. It is the last of twelve cached delegates, one for each
        ''' operation the class exposes.
        ''' </summary>
        Private RestoreMeetingOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials are the constructor's own choice for a local
        ''' endpoint. It becomes True once the caller assigns UseDefaultCredentials through this
        ''' class, and from then on Url changes leave the credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The endpoint comes from application settings. A local endpoint gets default credentials
        ''' that a later Url change can still undo. Any other endpoint marks the choice as explicit,
        ''' so Url changes never alter credentials.
        ''' </summary>
        Public Sub New()
            ' Base construction runs first, so the base Url and credential properties hold their
            ' own defaults before the shadowed setters below read or change them.
            MyBase.New
            ' This assignment goes through the shadowed Url setter, not straight to the base. The
            ' flag still holds its field default of False, so the setter would drop default
            ' credentials only if the base URL already in place were judged local and the
            ' configured one were not.
            Me.Url = My.MySettings.Default.Pelvera_SharePoint_Remoting_MeetingsManagement_Meetings
            ' Me.Url reads MyBase.Url, so this test sees the value just stored. For example, a
            ' localhost URL on port 8080 passes both checks and takes this branch. A localhost URL
            ' under http with no port has port 80 and goes to Else, as does any URL naming another
            ' host.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This line must stay after the one above. Assigning through the shadowed
                ' UseDefaultCredentials property sets the flag to True, and this resets it.
                ' Without that reset, a later Url change could never withdraw the credentials the
                ' constructor turned on.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' With a non-local endpoint at construction, the base UseDefaultCredentials keeps
                ' whatever the base class set, and the flag is locked. The Url setter's credential
                ' branch can then never run on this instance, even if Url later points at
                ' localhost, so a caller wanting default credentials there must set them directly.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that switching endpoints can withdraw default credentials the
        ''' constructor enabled. Reads pass straight through.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reads perform no check. Credential handling happens only when a value is
                ' assigned.
                Return MyBase.Url
            End Get
            Set
                ' The old URL must be tested before the assignment below. Once MyBase.Url holds
                ' the new value, the move away from a local endpoint can no longer be detected.
                ' Default credentials are dropped only when the old URL is local, the new one is
                ' not, and the caller never set UseDefaultCredentials. For example, with the
                ' constructor-set port 8080 on localhost and a new URL on port 80,
                ' credentials go off. Moving the other way never turns them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property rather than the shadowed one, which keeps
                    ' useDefaultCredentialsSetExplicitly False. Going through
                    ' Me.UseDefaultCredentials would mark the choice as the caller's and stop
                    ' every later Url change from touching credentials. A second move from local
                    ' to non-local simply writes False again.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The URL is stored last and without condition, so the URL changes even when
                ' credentials do not. The new value is parsed only when the old URL is local and
                ' the flag is False, because AndAlso stops at the first failed test. A malformed
                ' value therefore throws before this line in that case, leaving the old URL in
                ' place, and in every other case it is stored unchecked.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows is not an override. A caller holding this object as SoapHttpClientProtocol sets
        ''' the base property directly, which leaves the explicit-set flag unchanged. The same
        ''' applies to Url, whose credential check is then skipped.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Returns the base value however it was last written: by the constructor, by the
                ' Url setter turning it off, or through a base-typed reference.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' The flag is set on every write, True or False, even when the value does not
                ' change. From then on the Url setter's condition fails at its second test, so a
                ' URL change never again switches credentials on this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' VB backs this event with a hidden CreateWorkspaceCompletedEvent field, which
        ''' OnCreateWorkspaceOperationCompleted tests for Nothing before raising. A handler attached
        ''' after a call has completed does not see that call.
        ''' </summary>
        Public Event CreateWorkspaceCompleted As CreateWorkspaceCompletedEventHandler
        
        ''' <summary>
        ''' Raised with plain AsyncCompletedEventArgs because DeleteWorkspace returns nothing. A
        ''' failed call still raises it, with Error filled.
        ''' </summary>
        Public Event DeleteWorkspaceCompleted As DeleteWorkspaceCompletedEventHandler
        
        ''' <summary>
        ''' Raised only for calls started with GetMeetingWorkspacesAsync. The blocking form and the
        ''' Begin/End pair never raise it.
        ''' </summary>
        Public Event GetMeetingWorkspacesCompleted As GetMeetingWorkspacesCompletedEventHandler
        
        ''' <summary>
        ''' Raised with AsyncCompletedEventArgs. A server rejection of the new title arrives here in
        ''' Error rather than as an exception.
        ''' </summary>
        Public Event SetWorkspaceTitleCompleted As SetWorkspaceTitleCompletedEventHandler
        
        ''' <summary>
        ''' Raised once for each AddMeetingFromICalAsync call that completes, fails or is cancelled,
        ''' as long as a handler is attached at that moment.
        ''' </summary>
        Public Event AddMeetingFromICalCompleted As AddMeetingFromICalCompletedEventHandler
        
        ''' <summary>
        ''' Carries AddMeetingCompletedEventArgs built from the base results array of the finished
        ''' call.
        ''' </summary>
        Public Event AddMeetingCompleted As AddMeetingCompletedEventHandler
        
        Public Event UpdateMeetingFromICalCompleted As UpdateMeetingFromICalCompletedEventHandler
        
        ''' <summary>
        ''' No result object is attached because UpdateMeeting returns nothing. Only Error,
        ''' Cancelled and UserState are meaningful.
        ''' </summary>
        Public Event UpdateMeetingCompleted As UpdateMeetingCompletedEventHandler
        
        ''' <summary>
        ''' Raised with AsyncCompletedEventArgs for calls started with RemoveMeetingAsync.
        ''' </summary>
        Public Event RemoveMeetingCompleted As RemoveMeetingCompletedEventHandler
        
        Public Event SetAttendeeResponseCompleted As SetAttendeeResponseCompletedEventHandler
        
        ''' <summary>
        ''' Carries GetMeetingsInformationCompletedEventArgs built from the base results array.
        ''' </summary>
        Public Event GetMeetingsInformationCompleted As GetMeetingsInformationCompletedEventHandler
        
        ''' <summary>
        ''' Raised with AsyncCompletedEventArgs for calls started with RestoreMeetingAsync.
        ''' </summary>
        Public Event RestoreMeetingCompleted As RestoreMeetingCompletedEventHandler
        
        ''' <summary>
        ''' Wrapped literal style serialises each argument as a child element named after its
        ''' parameter, inside an element named after the method. Renaming a parameter or reordering
        ''' the array below changes the request the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/meetings/CreateWorkspace", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateWorkspace(ByVal title As String, ByVal templateName As String, ByVal lcid As UInteger, ByVal timeZoneInformation As TimeZoneInf) As System.Xml.XmlNode
            ' The array order must match the parameter order of the method signature. results(0)
            ' is the single return element. It is cast without checking, so a reply of another
            ' type raises InvalidCastException.
            Dim results() As Object = Me.Invoke("CreateWorkspace", New Object() {title, templateName, lcid, timeZoneInformation})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Returns at once. The callback may run on another thread, and End... must still be called
        ''' to get the result or the error.
        ''' </summary>
        Public Function BeginCreateWorkspace(ByVal title As String, ByVal templateName As String, ByVal lcid As UInteger, ByVal timeZoneInformation As TimeZoneInf, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Builds the same four-element array as CreateWorkspace and CreateWorkspaceAsync. Each
            ' form builds its own copy, so a change to the argument list must be made in all three
            ' places or the forms will send different requests.
            Return Me.BeginInvoke("CreateWorkspace", New Object() {title, templateName, lcid, timeZoneInformation}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Pass the IAsyncResult returned by the matching Begin call. A SOAP fault or transport
        ''' failure from the request is thrown here, not from Begin.
        ''' </summary>
        Public Function EndCreateWorkspace(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' EndInvoke waits for the request if it has not finished yet, then returns the
            ' deserialised response values or rethrows the failure.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Only the first element is read. For this wrapped operation it holds the single reply
            ' element, deserialised as an XmlNode.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState. Calls started this way cannot be told apart from one
        ''' another in the completion event.
        ''' </summary>
        Public Overloads Sub CreateWorkspaceAsync(ByVal title As String, ByVal templateName As String, ByVal lcid As UInteger, ByVal timeZoneInformation As TimeZoneInf)
            Me.CreateWorkspaceAsync(title, templateName, lcid, timeZoneInformation, Nothing)
        End Sub
        
        ''' <summary>
        ''' The completion delegate is created on first use and reused afterwards. userState is how
        ''' CancelAsync and the completion event tell concurrent calls apart.
        ''' </summary>
        Public Overloads Sub CreateWorkspaceAsync(ByVal title As String, ByVal templateName As String, ByVal lcid As UInteger, ByVal timeZoneInformation As TimeZoneInf, ByVal userState As Object)
            If (Me.CreateWorkspaceOperationCompleted Is Nothing) Then
                Me.CreateWorkspaceOperationCompleted = AddressOf Me.OnCreateWorkspaceOperationCompleted
            End If
            ' InvokeAsync returns at once. The cached delegate is posted through the base class's
            ' async operation, which uses the synchronization context current at this call.
            ' Started from a UI thread, the CreateWorkspaceCompleted event therefore arrives on
            ' that thread.
            Me.InvokeAsync("CreateWorkspace", New Object() {title, templateName, lcid, timeZoneInformation}, Me.CreateWorkspaceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' arg is the InvokeCompletedEventArgs the base class passes when the request ends. This
        ''' handler only repackages it into the typed event arguments.
        ''' </summary>
        Private Sub OnCreateWorkspaceOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the result and any error of the finished call are dropped
            ' without notice.
            If (Not (Me.CreateWorkspaceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied from the base class
                ' arguments. A failed or cancelled call reaches subscribers here rather than as an
                ' exception.
                RaiseEvent CreateWorkspaceCompleted(Me, New CreateWorkspaceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The base class finds this attribute through the method name string passed to Invoke.
        ''' That string must therefore equal the name of the method carrying the attribute, or the
        ''' call fails before any request is sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/meetings/DeleteWorkspace", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteWorkspace()
            ' An array with upper bound -1 has zero elements, so the request carries no
            ' parameters.
            Me.Invoke("DeleteWorkspace", New Object(-1) {})
        End Sub
        
        ''' <summary>
        ''' Returns the IAsyncResult to pass to EndDeleteWorkspace. The callback, if one is given,
        ''' receives the same object.
        ''' </summary>
        Public Function BeginDeleteWorkspace(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteWorkspace", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Sub EndDeleteWorkspace(ByVal asyncResult As System.IAsyncResult)
            ' The returned array is discarded because the operation has no result. The call is
            ' still needed to finish the request and to rethrow any SOAP fault or transport error.
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub DeleteWorkspaceAsync()
            Me.DeleteWorkspaceAsync(Nothing)
        End Sub
        
        Public Overloads Sub DeleteWorkspaceAsync(ByVal userState As Object)
            If (Me.DeleteWorkspaceOperationCompleted Is Nothing) Then
                Me.DeleteWorkspaceOperationCompleted = AddressOf Me.OnDeleteWorkspaceOperationCompleted
            End If
            ' This is the same empty array as in the blocking and Begin forms. All three must
            ' change together if the request ever gains a parameter.
            Me.InvokeAsync("DeleteWorkspace", New Object(-1) {}, Me.DeleteWorkspaceOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteWorkspaceOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the call's outcome is dropped. There is no other place where a
            ' fault from DeleteWorkspaceAsync becomes visible.
            If (Not (Me.DeleteWorkspaceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' This operation returns nothing, so plain AsyncCompletedEventArgs carry only
                ' error, cancellation and userState.
                RaiseEvent DeleteWorkspaceCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' recurring is written as a Boolean element named after the parameter. The reply comes
        ''' back as an untyped XmlNode for the caller to navigate.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/meetings/GetMeetingWorkspaces", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMeetingWorkspaces(ByVal recurring As Boolean) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetMeetingWorkspaces", New Object() {recurring})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetMeetingWorkspaces(ByVal recurring As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetMeetingWorkspaces", New Object() {recurring}, callback, asyncState)
        End Function
        
        Public Function EndGetMeetingWorkspaces(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' The CType fails with InvalidCastException if index 0 holds anything other than an
            ' XmlNode.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub GetMeetingWorkspacesAsync(ByVal recurring As Boolean)
            Me.GetMeetingWorkspacesAsync(recurring, Nothing)
        End Sub
        
        Public Overloads Sub GetMeetingWorkspacesAsync(ByVal recurring As Boolean, ByVal userState As Object)
            If (Me.GetMeetingWorkspacesOperationCompleted Is Nothing) Then
                Me.GetMeetingWorkspacesOperationCompleted = AddressOf Me.OnGetMeetingWorkspacesOperationCompleted
            End If
            Me.InvokeAsync("GetMeetingWorkspaces", New Object() {recurring}, Me.GetMeetingWorkspacesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Follows the same pattern as the CreateWorkspace handler: the results array is passed
        ''' untouched into the typed event arguments.
        ''' </summary>
        Private Sub OnGetMeetingWorkspacesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetMeetingWorkspacesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetMeetingWorkspacesCompleted(Me, New GetMeetingWorkspacesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/meetings/SetWorkspaceTitle", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SetWorkspaceTitle(ByVal title As String)
            ' The result array from Invoke is ignored because nothing is returned. A server
            ' rejection reaches the caller as a SoapException thrown from this line.
            Me.Invoke("SetWorkspaceTitle", New Object() {title})
        End Sub
        
        Public Function BeginSetWorkspaceTitle(ByVal title As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SetWorkspaceTitle", New Object() {title}, callback, asyncState)
        End Function
        
        Public Sub EndSetWorkspaceTitle(ByVal asyncResult As System.IAsyncResult)
            ' On the Begin/End path this is the only place where a fault from SetWorkspaceTitle
            ' surfaces, so skipping it hides failures.
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub SetWorkspaceTitleAsync(ByVal title As String)
            Me.SetWorkspaceTitleAsync(title, Nothing)
        End Sub
        
        Public Overloads Sub SetWorkspaceTitleAsync(ByVal title As String, ByVal userState As Object)
            If (Me.SetWorkspaceTitleOperationCompleted Is Nothing) Then
                Me.SetWorkspaceTitleOperationCompleted = AddressOf Me.OnSetWorkspaceTitleOperationCompleted
            End If
            Me.InvokeAsync("SetWorkspaceTitle", New Object() {title}, Me.SetWorkspaceTitleOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetWorkspaceTitleOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetWorkspaceTitleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetWorkspaceTitleCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/meetings/AddMeetingFromICal", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddMeetingFromICal(ByVal organizerEmail As String, ByVal icalText As String) As System.Xml.XmlNode
            ' The organizer address and iCalendar text are sent as plain strings, with no format
            ' check before the request.
            Dim results() As Object = Me.Invoke("AddMeetingFromICal", New Object() {organizerEmail, icalText})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginAddMeetingFromICal(ByVal organizerEmail As String, ByVal icalText As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' organizerEmail and icalText are both strings, and only their positions in the array
            ' keep them apart. A swap compiles and is sent exactly as given.
            Return Me.BeginInvoke("AddMeetingFromICal", New Object() {organizerEmail, icalText}, callback, asyncState)
        End Function
        
        Public Function EndAddMeetingFromICal(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub AddMeetingFromICalAsync(ByVal organizerEmail As String, ByVal icalText As String)
            Me.AddMeetingFromICalAsync(organizerEmail, icalText, Nothing)
        End Sub
        
        Public Overloads Sub AddMeetingFromICalAsync(ByVal organizerEmail As String, ByVal icalText As String, ByVal userState As Object)
            If (Me.AddMeetingFromICalOperationCompleted Is Nothing) Then
                Me.AddMeetingFromICalOperationCompleted = AddressOf Me.OnAddMeetingFromICalOperationCompleted
            End If
            Me.InvokeAsync("AddMeetingFromICal", New Object() {organizerEmail, icalText}, Me.AddMeetingFromICalOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddMeetingFromICalOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddMeetingFromICalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddMeetingFromICalCompleted(Me, New AddMeetingFromICalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The XML serializer writes each Date as a dateTime whose suffix follows the value's Kind:
        ''' Z for Utc, an offset for Local, and none for Unspecified. Two equal clock times of
        ''' different Kind therefore produce different request text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/meetings/AddMeeting", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddMeeting(ByVal organizerEmail As String, ByVal uid As String, ByVal sequence As UInteger, ByVal utcDateStamp As Date, ByVal title As String, ByVal location As String, ByVal utcDateStart As Date, ByVal utcDateEnd As Date, ByVal nonGregorian As Boolean) As System.Xml.XmlNode
            ' sequence is a UInteger, so it is sent as an unsigned 32-bit value in the range 0 to
            ' 4294967295 and cannot be negative.
            Dim results() As Object = Me.Invoke("AddMeeting", New Object() {organizerEmail, uid, sequence, utcDateStamp, title, location, utcDateStart, utcDateEnd, nonGregorian})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginAddMeeting(ByVal organizerEmail As String, ByVal uid As String, ByVal sequence As UInteger, ByVal utcDateStamp As Date, ByVal title As String, ByVal location As String, ByVal utcDateStart As Date, ByVal utcDateEnd As Date, ByVal nonGregorian As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The order must match AddMeeting exactly. utcDateStamp, utcDateStart and utcDateEnd
            ' are all Date, so swapping any two of them compiles and sends the wrong times.
            Return Me.BeginInvoke("AddMeeting", New Object() {organizerEmail, uid, sequence, utcDateStamp, title, location, utcDateStart, utcDateEnd, nonGregorian}, callback, asyncState)
        End Function
        
        Public Function EndAddMeeting(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub AddMeetingAsync(ByVal organizerEmail As String, ByVal uid As String, ByVal sequence As UInteger, ByVal utcDateStamp As Date, ByVal title As String, ByVal location As String, ByVal utcDateStart As Date, ByVal utcDateEnd As Date, ByVal nonGregorian As Boolean)
            Me.AddMeetingAsync(organizerEmail, uid, sequence, utcDateStamp, title, location, utcDateStart, utcDateEnd, nonGregorian, Nothing)
        End Sub
        
        Public Overloads Sub AddMeetingAsync(ByVal organizerEmail As String, ByVal uid As String, ByVal sequence As UInteger, ByVal utcDateStamp As Date, ByVal title As String, ByVal location As String, ByVal utcDateStart As Date, ByVal utcDateEnd As Date, ByVal nonGregorian As Boolean, ByVal userState As Object)
            If (Me.AddMeetingOperationCompleted Is Nothing) Then
                Me.AddMeetingOperationCompleted = AddressOf Me.OnAddMeetingOperationCompleted
            End If
            Me.InvokeAsync("AddMeeting", New Object() {organizerEmail, uid, sequence, utcDateStamp, title, location, utcDateStart, utcDateEnd, nonGregorian}, Me.AddMeetingOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddMeetingOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddMeetingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddMeetingCompleted(Me, New AddMeetingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/meetings/UpdateMeetingFromICal", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateMeetingFromICal(ByVal icalText As String, ByVal ignoreAttendees As Boolean) As System.Xml.XmlNode
            ' ignoreAttendees is a value type, so an explicit element is sent for both True and
            ' False. No state exists in which it is left out.
            Dim results() As Object = Me.Invoke("UpdateMeetingFromICal", New Object() {icalText, ignoreAttendees})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginUpdateMeetingFromICal(ByVal icalText As String, ByVal ignoreAttendees As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UpdateMeetingFromICal", New Object() {icalText, ignoreAttendees}, callback, asyncState)
        End Function
        
        Public Function EndUpdateMeetingFromICal(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub UpdateMeetingFromICalAsync(ByVal icalText As String, ByVal ignoreAttendees As Boolean)
            Me.UpdateMeetingFromICalAsync(icalText, ignoreAttendees, Nothing)
        End Sub
        
        Public Overloads Sub UpdateMeetingFromICalAsync(ByVal icalText As String, ByVal ignoreAttendees As Boolean, ByVal userState As Object)
            If (Me.UpdateMeetingFromICalOperationCompleted Is Nothing) Then
                Me.UpdateMeetingFromICalOperationCompleted = AddressOf Me.OnUpdateMeetingFromICalOperationCompleted
            End If
            Me.InvokeAsync("UpdateMeetingFromICal", New Object() {icalText, ignoreAttendees}, Me.UpdateMeetingFromICalOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateMeetingFromICalOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateMeetingFromICalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateMeetingFromICalCompleted(Me, New UpdateMeetingFromICalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/meetings/UpdateMeeting", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UpdateMeeting(ByVal uid As String, ByVal sequence As UInteger, ByVal utcDateStamp As Date, ByVal title As String, ByVal location As String, ByVal utcDateStart As Date, ByVal utcDateEnd As Date, ByVal nonGregorian As Boolean)
            ' These eight values follow the same relative order as in AddMeeting, without
            ' organizerEmail. The array is matched to parameters by position, not by name, so
            ' reusing AddMeeting's array would shift every value by one.
            Me.Invoke("UpdateMeeting", New Object() {uid, sequence, utcDateStamp, title, location, utcDateStart, utcDateEnd, nonGregorian})
        End Sub
        
        Public Function BeginUpdateMeeting(ByVal uid As String, ByVal sequence As UInteger, ByVal utcDateStamp As Date, ByVal title As String, ByVal location As String, ByVal utcDateStart As Date, ByVal utcDateEnd As Date, ByVal nonGregorian As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UpdateMeeting", New Object() {uid, sequence, utcDateStamp, title, location, utcDateStart, utcDateEnd, nonGregorian}, callback, asyncState)
        End Function
        
        Public Sub EndUpdateMeeting(ByVal asyncResult As System.IAsyncResult)
            ' Finishes the call and rethrows any fault. The returned array has nothing to read.
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub UpdateMeetingAsync(ByVal uid As String, ByVal sequence As UInteger, ByVal utcDateStamp As Date, ByVal title As String, ByVal location As String, ByVal utcDateStart As Date, ByVal utcDateEnd As Date, ByVal nonGregorian As Boolean)
            Me.UpdateMeetingAsync(uid, sequence, utcDateStamp, title, location, utcDateStart, utcDateEnd, nonGregorian, Nothing)
        End Sub
        
        Public Overloads Sub UpdateMeetingAsync(ByVal uid As String, ByVal sequence As UInteger, ByVal utcDateStamp As Date, ByVal title As String, ByVal location As String, ByVal utcDateStart As Date, ByVal utcDateEnd As Date, ByVal nonGregorian As Boolean, ByVal userState As Object)
            If (Me.UpdateMeetingOperationCompleted Is Nothing) Then
                Me.UpdateMeetingOperationCompleted = AddressOf Me.OnUpdateMeetingOperationCompleted
            End If
            Me.InvokeAsync("UpdateMeeting", New Object() {uid, sequence, utcDateStamp, title, location, utcDateStart, utcDateEnd, nonGregorian}, Me.UpdateMeetingOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateMeetingOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateMeetingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateMeetingCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/meetings/RemoveMeeting", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub RemoveMeeting(ByVal recurrenceId As UInteger, ByVal uid As String, ByVal sequence As UInteger, ByVal utcDateStamp As Date, ByVal cancelMeeting As Boolean)
            ' recurrenceId comes before uid here, and recurrenceId and sequence are both UInteger.
            ' Exchanging those two compiles and silently sends each value in the other's place.
            Me.Invoke("RemoveMeeting", New Object() {recurrenceId, uid, sequence, utcDateStamp, cancelMeeting})
        End Sub
        
        Public Function BeginRemoveMeeting(ByVal recurrenceId As UInteger, ByVal uid As String, ByVal sequence As UInteger, ByVal utcDateStamp As Date, ByVal cancelMeeting As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("RemoveMeeting", New Object() {recurrenceId, uid, sequence, utcDateStamp, cancelMeeting}, callback, asyncState)
        End Function
        
        Public Sub EndRemoveMeeting(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub RemoveMeetingAsync(ByVal recurrenceId As UInteger, ByVal uid As String, ByVal sequence As UInteger, ByVal utcDateStamp As Date, ByVal cancelMeeting As Boolean)
            Me.RemoveMeetingAsync(recurrenceId, uid, sequence, utcDateStamp, cancelMeeting, Nothing)
        End Sub
        
        Public Overloads Sub RemoveMeetingAsync(ByVal recurrenceId As UInteger, ByVal uid As String, ByVal sequence As UInteger, ByVal utcDateStamp As Date, ByVal cancelMeeting As Boolean, ByVal userState As Object)
            If (Me.RemoveMeetingOperationCompleted Is Nothing) Then
                Me.RemoveMeetingOperationCompleted = AddressOf Me.OnRemoveMeetingOperationCompleted
            End If
            Me.InvokeAsync("RemoveMeeting", New Object() {recurrenceId, uid, sequence, utcDateStamp, cancelMeeting}, Me.RemoveMeetingOperationCompleted, userState)
        End Sub
        
        Private Sub OnRemoveMeetingOperationCompleted(ByVal arg As Object)
            If (Not (Me.RemoveMeetingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RemoveMeetingCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/meetings/SetAttendeeResponse", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SetAttendeeResponse(ByVal attendeeEmail As String, ByVal recurrenceId As UInteger, ByVal uid As String, ByVal sequence As UInteger, ByVal utcDateTimeOrganizerCriticalChange As Date, ByVal utcDateTimeAttendeeCriticalChange As Date, ByVal response As AttendeeResponse)
            ' Two Date values sit side by side, and their position in the array alone decides
            ' which is sent as the organizer change and which as the attendee change.
            Me.Invoke("SetAttendeeResponse", New Object() {attendeeEmail, recurrenceId, uid, sequence, utcDateTimeOrganizerCriticalChange, utcDateTimeAttendeeCriticalChange, response})
        End Sub
        
        Public Function BeginSetAttendeeResponse(ByVal attendeeEmail As String, ByVal recurrenceId As UInteger, ByVal uid As String, ByVal sequence As UInteger, ByVal utcDateTimeOrganizerCriticalChange As Date, ByVal utcDateTimeAttendeeCriticalChange As Date, ByVal response As AttendeeResponse, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SetAttendeeResponse", New Object() {attendeeEmail, recurrenceId, uid, sequence, utcDateTimeOrganizerCriticalChange, utcDateTimeAttendeeCriticalChange, response}, callback, asyncState)
        End Function
        
        Public Sub EndSetAttendeeResponse(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub SetAttendeeResponseAsync(ByVal attendeeEmail As String, ByVal recurrenceId As UInteger, ByVal uid As String, ByVal sequence As UInteger, ByVal utcDateTimeOrganizerCriticalChange As Date, ByVal utcDateTimeAttendeeCriticalChange As Date, ByVal response As AttendeeResponse)
            Me.SetAttendeeResponseAsync(attendeeEmail, recurrenceId, uid, sequence, utcDateTimeOrganizerCriticalChange, utcDateTimeAttendeeCriticalChange, response, Nothing)
        End Sub
        
        Public Overloads Sub SetAttendeeResponseAsync(ByVal attendeeEmail As String, ByVal recurrenceId As UInteger, ByVal uid As String, ByVal sequence As UInteger, ByVal utcDateTimeOrganizerCriticalChange As Date, ByVal utcDateTimeAttendeeCriticalChange As Date, ByVal response As AttendeeResponse, ByVal userState As Object)
            If (Me.SetAttendeeResponseOperationCompleted Is Nothing) Then
                Me.SetAttendeeResponseOperationCompleted = AddressOf Me.OnSetAttendeeResponseOperationCompleted
            End If
            Me.InvokeAsync("SetAttendeeResponse", New Object() {attendeeEmail, recurrenceId, uid, sequence, utcDateTimeOrganizerCriticalChange, utcDateTimeAttendeeCriticalChange, response}, Me.SetAttendeeResponseOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetAttendeeResponseOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetAttendeeResponseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetAttendeeResponseCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/meetings/GetMeetingsInformation", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMeetingsInformation(ByVal requestFlags As UInteger, ByVal lcid As UInteger) As System.Xml.XmlNode
            ' requestFlags and lcid are both UInteger and adjacent, so the compiler cannot catch a
            ' swap between them.
            Dim results() As Object = Me.Invoke("GetMeetingsInformation", New Object() {requestFlags, lcid})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetMeetingsInformation(ByVal requestFlags As UInteger, ByVal lcid As UInteger, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetMeetingsInformation", New Object() {requestFlags, lcid}, callback, asyncState)
        End Function
        
        Public Function EndGetMeetingsInformation(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub GetMeetingsInformationAsync(ByVal requestFlags As UInteger, ByVal lcid As UInteger)
            Me.GetMeetingsInformationAsync(requestFlags, lcid, Nothing)
        End Sub
        
        Public Overloads Sub GetMeetingsInformationAsync(ByVal requestFlags As UInteger, ByVal lcid As UInteger, ByVal userState As Object)
            If (Me.GetMeetingsInformationOperationCompleted Is Nothing) Then
                Me.GetMeetingsInformationOperationCompleted = AddressOf Me.OnGetMeetingsInformationOperationCompleted
            End If
            Me.InvokeAsync("GetMeetingsInformation", New Object() {requestFlags, lcid}, Me.GetMeetingsInformationOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetMeetingsInformationOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetMeetingsInformationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetMeetingsInformationCompleted(Me, New GetMeetingsInformationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/meetings/RestoreMeeting", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/meetings/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub RestoreMeeting(ByVal uid As String)
            ' uid alone is sent. An empty or Nothing value is passed on as it is, with no check
            ' here.
            Me.Invoke("RestoreMeeting", New Object() {uid})
        End Sub
        
        Public Function BeginRestoreMeeting(ByVal uid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("RestoreMeeting", New Object() {uid}, callback, asyncState)
        End Function
        
        Public Sub EndRestoreMeeting(ByVal asyncResult As System.IAsyncResult)
            ' Finishes the RestoreMeeting call. The empty result is discarded, but any fault is
            ' rethrown here.
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub RestoreMeetingAsync(ByVal uid As String)
            Me.RestoreMeetingAsync(uid, Nothing)
        End Sub
        
        Public Overloads Sub RestoreMeetingAsync(ByVal uid As String, ByVal userState As Object)
            If (Me.RestoreMeetingOperationCompleted Is Nothing) Then
                Me.RestoreMeetingOperationCompleted = AddressOf Me.OnRestoreMeetingOperationCompleted
            End If
            Me.InvokeAsync("RestoreMeeting", New Object() {uid}, Me.RestoreMeetingOperationCompleted, userState)
        End Sub
        
        Private Sub OnRestoreMeetingOperationCompleted(ByVal arg As Object)
            If (Not (Me.RestoreMeetingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RestoreMeetingCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class. userState must be the same object passed to the ...Async
        ''' call being cancelled, and the matching completion event then reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' This is Shadows, not Overrides, so calling CancelAsync through a
            ' SoapHttpClientProtocol reference reaches the base method directly. The effect is the
            ' same because this method only forwards.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' True only when the URL names a port of 1024 or above and its host is localhost.
        ''' Null returns False before any parsing.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws UriFormatException for relative or malformed text. That
            ' exception reaches the caller of the constructor or of the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Port is the explicit port or the scheme default. A localhost URL under https with no
            ' port gives 443 and fails, while port 1024 is the lowest that passes. Only the host
            ' name localhost, in any letter case, counts, so a loopback IP address or the
            ' machine's own name yields False.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
