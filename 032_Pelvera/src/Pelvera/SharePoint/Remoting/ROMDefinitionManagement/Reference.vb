' Provides a SOAP client proxy for a remote definition service, plus the header and data-contract
' classes that travel with its calls. Each remote operation comes in three calling styles: a
' blocking call, a Begin/End pair built on IAsyncResult, and an event-based Async overload that
' reports back through a matching Completed event. The request header is not passed as an
' argument; the caller fills the SPServiceHeaderValue or SPDefinitionHeaderValue property before
' calling, and the SOAP infrastructure reads that property when it builds the message. The Url and
' UseDefaultCredentials properties share one flag that decides whether default credentials are
' switched off when the endpoint moves away from a local address.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.ROMDefinitionManagement

    ''' <summary>
    ''' Client proxy for the remote service's SOAP binding. All network work goes through the base
    ''' Invoke, BeginInvoke and InvokeAsync helpers, and results come back as object arrays whose
    ''' first element holds the return value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code"),  _
     WebServiceBindingAttribute(Name:="SPDefinitionServiceSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class SPDefinitionService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Backing store for the header sent and received by Verify; it persists across calls until
        ''' it is replaced.
        ''' </summary>
        Private SPServiceHeaderValueField As SPServiceHeader
        
        ''' <summary>
        ''' Completion delegate for VerifyAsync, created on first use and reused; the other
        ''' OperationCompleted fields follow the same lazy pattern for their own operations.
        ''' </summary>
        Private VerifyOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backing store for the header attached to every operation except Verify; the same
        ''' instance is reused for each of those calls until it is replaced.
        ''' </summary>
        Private SPDefinitionHeaderValueField As SPDefinitionHeader
        
        Private ModifyRoleInheritanceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private HasUniqueAclOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateWebOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetWebDefinitionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateWebOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once a caller has chosen the credential mode, and false only while the
        ''' constructor's automatic choice for a local endpoint is still in effect; the Url setter
        ''' reads it to decide whether to undo that choice.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Sets the endpoint from application settings, then turns on default credentials only when
        ''' that endpoint is on localhost at a port of 1024 or above.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Goes through the shadowed Url setter, so the local-endpoint check there runs against
            ' whatever address the base class held before this assignment.
            Me.Url = My.MySettings.Default.Pelvera_Office_SharePoint_Remoting_ROMDefinitionManagement_SPDefinitionService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must come after the previous line, because the shadowed UseDefaultCredentials
                ' setter forces the flag to true; resetting it here marks the choice as automatic,
                ' so a later move to a remote Url can reverse it.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint is treated as if the caller had already chosen, so a later
                ' Url change never touches the credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' The Verify call reads this header before sending and, because its direction is InOut,
        ''' writes the header from the response back into it.
        ''' </summary>
        Public Property SPServiceHeaderValue() As SPServiceHeader
            Get
                Return Me.SPServiceHeaderValueField
            End Get
            Set
                Me.SPServiceHeaderValueField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Read by the serializer for ModifyRoleInheritance, HasUniqueAcl, CreateWeb,
        ''' GetWebDefinition, UpdateWeb and UpdateList. The caller must set it before those calls if
        ''' the service expects a header.
        ''' </summary>
        Public Property SPDefinitionHeaderValue() As SPDefinitionHeader
            Get
                Return Me.SPDefinitionHeaderValueField
            End Get
            Set
                Me.SPDefinitionHeaderValueField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Hides the base Url so that moving from a local endpoint to a remote one can drop
        ''' automatically enabled default credentials.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the explicit flag stays false; going
                    ' through the shadowed setter would mark the choice as explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Hides the base property so that any assignment by a caller, true or false, is recorded
        ''' as an explicit choice that later Url changes will respect.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Once this is true, the Url setter never changes credentials again for the life
                ' of the instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised on the thread context captured by InvokeAsync once a VerifyAsync call finishes,
        ''' fails or is cancelled. The other Completed events are raised the same way by their Async
        ''' methods.
        ''' </summary>
        Public Event VerifyCompleted As VerifyCompletedEventHandler
        
        Public Event ModifyRoleInheritanceCompleted As ModifyRoleInheritanceCompletedEventHandler
        
        Public Event HasUniqueAclCompleted As HasUniqueAclCompletedEventHandler
        
        Public Event CreateWebCompleted As CreateWebCompletedEventHandler
        
        Public Event GetWebDefinitionCompleted As GetWebDefinitionCompletedEventHandler
        
        Public Event UpdateWebCompleted As UpdateWebCompletedEventHandler
        
        Public Event UpdateListCompleted As UpdateListCompletedEventHandler
        
        ''' <summary>
        ''' The only operation bound to SPServiceHeaderValue, and the only one whose header
        ''' direction is InOut; the others send their header in the request only.
        ''' </summary>
        <SoapHeaderAttribute("SPServiceHeaderValue", Direction:=SoapHeaderDirection.InOut),  _
         SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/Verify", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>  _
        Public Function Verify() As Boolean
            ' New Object(-1) {} is an empty argument array, because the operation takes no
            ' parameters.
            Dim results() As Object = Me.Invoke("Verify", New Object(-1) {})
            ' The first element of the results array is the deserialized return value; a SOAP
            ' fault surfaces as an exception from Invoke before this line is reached.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Starts the request without blocking; the caller must pass the returned IAsyncResult to
        ''' EndVerify to get the result or any fault.
        ''' </summary>
        Public Function BeginVerify(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Verify", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Blocks until the request started by BeginVerify completes, then unpacks the result the
        ''' same way as the synchronous Verify.
        ''' </summary>
        Public Function EndVerify(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Uses no user state, so several calls outstanding at once cannot be told apart in the
        ''' Completed handler or cancelled one by one through CancelAsync.
        ''' </summary>
        Public Overloads Sub VerifyAsync()
            Me.VerifyAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState comes back in the event arguments and is the key that CancelAsync matches
        ''' against.
        ''' </summary>
        Public Overloads Sub VerifyAsync(ByVal userState As Object)
            ' Caching the delegate avoids allocating a new one on every call; the same check
            ' guards each Async method.
            If (Me.VerifyOperationCompleted Is Nothing) Then
                Me.VerifyOperationCompleted = AddressOf Me.OnVerifyOperationCompleted
            End If
            ' Returns at once; the outcome, including any error, is delivered only through the
            ' VerifyCompleted event and is never thrown to the caller.
            Me.InvokeAsync("Verify", New Object(-1) {}, Me.VerifyOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the base class's InvokeCompletedEventArgs and repackages its results, error,
        ''' cancellation flag and user state into the typed event arguments.
        ''' </summary>
        Private Sub OnVerifyOperationCompleted(ByVal arg As Object)
            ' VerifyCompletedEvent is the backing delegate of the VerifyCompleted event; when no
            ' handler is attached, the result is silently discarded.
            If (Not (Me.VerifyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerifyCompleted(Me, New VerifyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends SPDefinitionHeaderValue in the request only and returns no value.
        ''' </summary>
        <SoapHeaderAttribute("SPDefinitionHeaderValue"),  _
         SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/ModifyRoleInheritance", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>  _
        Public Sub ModifyRoleInheritance(ByVal url As String, ByVal objectType As SecurableObjectType, ByVal modifyType As RoleInheritanceModifyType)
            ' The arguments are serialized in array order as url, objectType and modifyType; the
            ' order must match the method signature because Invoke maps them by position.
            Me.Invoke("ModifyRoleInheritance", New Object() {url, objectType, modifyType})
        End Sub
        
        ''' <summary>
        ''' Same request as ModifyRoleInheritance, started without blocking;
        ''' EndModifyRoleInheritance must be called to observe faults.
        ''' </summary>
        Public Function BeginModifyRoleInheritance(ByVal url As String, ByVal objectType As SecurableObjectType, ByVal modifyType As RoleInheritanceModifyType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ModifyRoleInheritance", New Object() {url, objectType, modifyType}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns nothing but still rethrows any fault raised during the call.
        ''' </summary>
        Public Sub EndModifyRoleInheritance(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub
        
        ''' <summary>
        ''' Calls the overload below with no user state.
        ''' </summary>
        Public Overloads Sub ModifyRoleInheritanceAsync(ByVal url As String, ByVal objectType As SecurableObjectType, ByVal modifyType As RoleInheritanceModifyType)
            Me.ModifyRoleInheritanceAsync(url, objectType, modifyType, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts ModifyRoleInheritance without blocking and reports completion through
        ''' ModifyRoleInheritanceCompleted.
        ''' </summary>
        Public Overloads Sub ModifyRoleInheritanceAsync(ByVal url As String, ByVal objectType As SecurableObjectType, ByVal modifyType As RoleInheritanceModifyType, ByVal userState As Object)
            If (Me.ModifyRoleInheritanceOperationCompleted Is Nothing) Then
                Me.ModifyRoleInheritanceOperationCompleted = AddressOf Me.OnModifyRoleInheritanceOperationCompleted
            End If
            Me.InvokeAsync("ModifyRoleInheritance", New Object() {url, objectType, modifyType}, Me.ModifyRoleInheritanceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises the completion event only when a handler is attached.
        ''' </summary>
        Private Sub OnModifyRoleInheritanceOperationCompleted(ByVal arg As Object)
            If (Not (Me.ModifyRoleInheritanceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Uses the plain AsyncCompletedEventArgs because the operation has no result to
                ' carry; handlers see only the error, cancellation flag and user state.
                RaiseEvent ModifyRoleInheritanceCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns the service's AclType value for the object at the given url, converted from the
        ''' first response element.
        ''' </summary>
        <SoapHeaderAttribute("SPDefinitionHeaderValue"),  _
         SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/HasUniqueAcl", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>  _
        Public Function HasUniqueAcl(ByVal url As String, ByVal objectType As SecurableObjectType) As AclType
            ' Sends url and objectType in that order and casts the first result to AclType.
            Dim results() As Object = Me.Invoke("HasUniqueAcl", New Object() {url, objectType})
            Return CType(results(0),AclType)
        End Function
        
        ''' <summary>
        ''' Non-blocking form; the AclType is read later through EndHasUniqueAcl.
        ''' </summary>
        Public Function BeginHasUniqueAcl(ByVal url As String, ByVal objectType As SecurableObjectType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("HasUniqueAcl", New Object() {url, objectType}, callback, asyncState)
        End Function
        
        Public Function EndHasUniqueAcl(ByVal asyncResult As System.IAsyncResult) As AclType
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),AclType)
        End Function
        
        ''' <summary>
        ''' Calls the overload below with no user state.
        ''' </summary>
        Public Overloads Sub HasUniqueAclAsync(ByVal url As String, ByVal objectType As SecurableObjectType)
            Me.HasUniqueAclAsync(url, objectType, Nothing)
        End Sub
        
        Public Overloads Sub HasUniqueAclAsync(ByVal url As String, ByVal objectType As SecurableObjectType, ByVal userState As Object)
            If (Me.HasUniqueAclOperationCompleted Is Nothing) Then
                Me.HasUniqueAclOperationCompleted = AddressOf Me.OnHasUniqueAclOperationCompleted
            End If
            Me.InvokeAsync("HasUniqueAcl", New Object() {url, objectType}, Me.HasUniqueAclOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Passes the raw Results array on, so the typed event arguments unpack the AclType
        ''' themselves.
        ''' </summary>
        Private Sub OnHasUniqueAclOperationCompleted(ByVal arg As Object)
            If (Not (Me.HasUniqueAclCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HasUniqueAclCompleted(Me, New HasUniqueAclCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the url and a full WebDefintionDetails object, which is serialized element by
        ''' element in the shared SOAP namespace.
        ''' </summary>
        <SoapHeaderAttribute("SPDefinitionHeaderValue"),  _
         SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CreateWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>  _
        Public Function CreateWeb(ByVal url As String, ByVal definition As WebDefintionDetails) As Boolean
            ' Returns the Boolean from the first response element.
            Dim results() As Object = Me.Invoke("CreateWeb", New Object() {url, definition})
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Non-blocking form of CreateWeb; the Boolean result is read through EndCreateWeb.
        ''' </summary>
        Public Function BeginCreateWeb(ByVal url As String, ByVal definition As WebDefintionDetails, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CreateWeb", New Object() {url, definition}, callback, asyncState)
        End Function
        
        Public Function EndCreateWeb(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Calls the overload below with no user state.
        ''' </summary>
        Public Overloads Sub CreateWebAsync(ByVal url As String, ByVal definition As WebDefintionDetails)
            Me.CreateWebAsync(url, definition, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts CreateWeb without blocking and reports completion through CreateWebCompleted.
        ''' </summary>
        Public Overloads Sub CreateWebAsync(ByVal url As String, ByVal definition As WebDefintionDetails, ByVal userState As Object)
            If (Me.CreateWebOperationCompleted Is Nothing) Then
                Me.CreateWebOperationCompleted = AddressOf Me.OnCreateWebOperationCompleted
            End If
            Me.InvokeAsync("CreateWeb", New Object() {url, definition}, Me.CreateWebOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateWebOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateWebCompleted(Me, New CreateWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the GUID as a string, so no format check happens on the client; a malformed value
        ''' reaches the service unchanged.
        ''' </summary>
        <SoapHeaderAttribute("SPDefinitionHeaderValue"),  _
         SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetWebDefinition", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>  _
        Public Function GetWebDefinition(ByVal webGuid As String) As WebDefintionDetails
            ' The response element is deserialized into a new WebDefintionDetails, and the cast
            ' returns that object.
            Dim results() As Object = Me.Invoke("GetWebDefinition", New Object() {webGuid})
            Return CType(results(0),WebDefintionDetails)
        End Function
        
        ''' <summary>
        ''' Non-blocking form; the definition is read through EndGetWebDefinition.
        ''' </summary>
        Public Function BeginGetWebDefinition(ByVal webGuid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetWebDefinition", New Object() {webGuid}, callback, asyncState)
        End Function
        
        Public Function EndGetWebDefinition(ByVal asyncResult As System.IAsyncResult) As WebDefintionDetails
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),WebDefintionDetails)
        End Function
        
        ''' <summary>
        ''' Calls the overload below with no user state.
        ''' </summary>
        Public Overloads Sub GetWebDefinitionAsync(ByVal webGuid As String)
            Me.GetWebDefinitionAsync(webGuid, Nothing)
        End Sub
        
        Public Overloads Sub GetWebDefinitionAsync(ByVal webGuid As String, ByVal userState As Object)
            If (Me.GetWebDefinitionOperationCompleted Is Nothing) Then
                Me.GetWebDefinitionOperationCompleted = AddressOf Me.OnGetWebDefinitionOperationCompleted
            End If
            Me.InvokeAsync("GetWebDefinition", New Object() {webGuid}, Me.GetWebDefinitionOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetWebDefinitionCompleted with the raw results only when a handler is attached.
        ''' </summary>
        Private Sub OnGetWebDefinitionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebDefinitionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWebDefinitionCompleted(Me, New GetWebDefinitionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' updateType is sent beside the definition, and the service decides how it is applied.
        ''' </summary>
        <SoapHeaderAttribute("SPDefinitionHeaderValue"),  _
         SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>  _
        Public Function UpdateWeb(ByVal webGuid As String, ByVal definition As WebDefintionDetails, ByVal updateType As WebUpdateType) As Boolean
            ' Argument order is webGuid, definition, updateType, matching the signature.
            Dim results() As Object = Me.Invoke("UpdateWeb", New Object() {webGuid, definition, updateType})
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginUpdateWeb(ByVal webGuid As String, ByVal definition As WebDefintionDetails, ByVal updateType As WebUpdateType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UpdateWeb", New Object() {webGuid, definition, updateType}, callback, asyncState)
        End Function
        
        Public Function EndUpdateWeb(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Calls the overload below with no user state.
        ''' </summary>
        Public Overloads Sub UpdateWebAsync(ByVal webGuid As String, ByVal definition As WebDefintionDetails, ByVal updateType As WebUpdateType)
            Me.UpdateWebAsync(webGuid, definition, updateType, Nothing)
        End Sub
        
        Public Overloads Sub UpdateWebAsync(ByVal webGuid As String, ByVal definition As WebDefintionDetails, ByVal updateType As WebUpdateType, ByVal userState As Object)
            If (Me.UpdateWebOperationCompleted Is Nothing) Then
                Me.UpdateWebOperationCompleted = AddressOf Me.OnUpdateWebOperationCompleted
            End If
            Me.InvokeAsync("UpdateWeb", New Object() {webGuid, definition, updateType}, Me.UpdateWebOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateWebOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateWebCompleted(Me, New UpdateWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a ListDefintionDetails object for the list identified by listGuid and returns the
        ''' service's Boolean.
        ''' </summary>
        <SoapHeaderAttribute("SPDefinitionHeaderValue"),  _
         SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>  _
        Public Function UpdateList(ByVal listGuid As String, ByVal definition As ListDefintionDetails) As Boolean
            ' Returns the Boolean from the first response element.
            Dim results() As Object = Me.Invoke("UpdateList", New Object() {listGuid, definition})
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Non-blocking form of UpdateList; the Boolean result is read through EndUpdateList.
        ''' </summary>
        Public Function BeginUpdateList(ByVal listGuid As String, ByVal definition As ListDefintionDetails, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UpdateList", New Object() {listGuid, definition}, callback, asyncState)
        End Function
        
        Public Function EndUpdateList(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub UpdateListAsync(ByVal listGuid As String, ByVal definition As ListDefintionDetails)
            Me.UpdateListAsync(listGuid, definition, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts UpdateList without blocking and reports completion through UpdateListCompleted.
        ''' </summary>
        Public Overloads Sub UpdateListAsync(ByVal listGuid As String, ByVal definition As ListDefintionDetails, ByVal userState As Object)
            If (Me.UpdateListOperationCompleted Is Nothing) Then
                Me.UpdateListOperationCompleted = AddressOf Me.OnUpdateListOperationCompleted
            End If
            Me.InvokeAsync("UpdateList", New Object() {listGuid, definition}, Me.UpdateListOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateListOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateListCompleted(Me, New UpdateListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels a pending Async call started with the same userState object; the matching
        ''' Completed event then reports the call as cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an address counts as a local service endpoint, which is what controls
        ''' the automatic default-credential handling.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A null address returns false before the Uri constructor can throw; this matters in
            ' the constructor, where the base Url may not be set yet.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed address makes the Uri constructor throw UriFormatException,
            ' and that exception propagates out of the Url setter and the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' SOAP header carried by every operation except Verify; it is serialized as its own element
    ''' inside the SOAP Header section.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     SerializableAttribute(),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", IsNullable:=false)>  _
    Public Class SPDefinitionHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' The three string fields are serialized as child elements; a field left as Nothing is
        ''' left out of the header.
        ''' </summary>
        Private ServiceTicketField As String
        
        Private RequestTokenField As String
        
        Private RequestParityField As String
        
        ''' <summary>
        ''' Holds attributes on the header element that match no declared member, so they survive a
        ''' round trip instead of being dropped.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        Public Property ServiceTicket() As String
            Get
                Return Me.ServiceTicketField
            End Get
            Set
                Me.ServiceTicketField = value
            End Set
        End Property
        
        Public Property RequestToken() As String
            Get
                Return Me.RequestTokenField
            End Get
            Set
                Me.RequestTokenField = value
            End Set
        End Property
        
        Public Property RequestParity() As String
            Get
                Return Me.RequestParityField
            End Get
            Set
                Me.RequestParityField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlAnyAttribute routes every unrecognized attribute into this array when a header is
        ''' deserialized, and writes them back out when it is serialized.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Data contract for list settings sent to UpdateList; it holds no logic, and every property is
    ''' a plain value type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     SerializableAttribute(),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class ListDefintionDetails
        
        ''' <summary>
        ''' The value-type fields are always serialized, so an unset field is sent as false or 0
        ''' rather than left out; callers must fill every field they do not want reset to those
        ''' defaults.
        ''' </summary>
        Private onQuickLaunchField As Boolean
        
        Private allowContentTypesField As Boolean
        
        ''' <summary>
        ''' Sent as an integer; what each number means is defined by the service, not by this class.
        ''' </summary>
        Private draftVersionVisibiltyField As Integer
        
        Private majorVersionLimitField As Integer
        
        Private majorWithMinorVersionsLimitField As Integer
        
        Public Property OnQuickLaunch() As Boolean
            Get
                Return Me.onQuickLaunchField
            End Get
            Set
                Me.onQuickLaunchField = value
            End Set
        End Property
        
        Public Property AllowContentTypes() As Boolean
            Get
                Return Me.allowContentTypesField
            End Get
            Set
                Me.allowContentTypesField = value
            End Set
        End Property
        
        Public Property DraftVersionVisibilty() As Integer
            Get
                Return Me.draftVersionVisibiltyField
            End Get
            Set
                Me.draftVersionVisibiltyField = value
            End Set
        End Property
        
        Public Property MajorVersionLimit() As Integer
            Get
                Return Me.majorVersionLimitField
            End Get
            Set
                Me.majorVersionLimitField = value
            End Set
        End Property
        
        Public Property MajorWithMinorVersionsLimit() As Integer
            Get
                Return Me.majorWithMinorVersionsLimitField
            End Get
            Set
                Me.majorWithMinorVersionsLimitField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Data contract for web settings, returned by GetWebDefinition and sent to CreateWeb and
    ''' UpdateWeb.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     SerializableAttribute(),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class WebDefintionDetails
        
        Private titleField As String
        
        Private descriptionField As String
        
        ''' <summary>
        ''' The unsigned fields map to the XML Schema unsigned types, so a negative value cannot be
        ''' stored on the client side.
        ''' </summary>
        Private localeIDField As UInteger
        
        Private templateField As String
        
        Private useUniquePermissionsField As Boolean
        
        Private convertIfAlreadyExistsField As Boolean
        
        Private languageField As UInteger
        
        Private sortOrderField As UInteger
        
        ''' <summary>
        ''' UShort limits this value to 0 through 65535.
        ''' </summary>
        Private timeZoneField As UShort
        
        ''' <summary>
        ''' The only signed numeric field in the class; like the others, it is sent as 0 when it is
        ''' never set.
        ''' </summary>
        Private calendarTypeField As Short
        
        Private timeFormatField As Boolean
        
        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property
        
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        Public Property LocaleID() As UInteger
            Get
                Return Me.localeIDField
            End Get
            Set
                Me.localeIDField = value
            End Set
        End Property
        
        Public Property Template() As String
            Get
                Return Me.templateField
            End Get
            Set
                Me.templateField = value
            End Set
        End Property
        
        Public Property UseUniquePermissions() As Boolean
            Get
                Return Me.useUniquePermissionsField
            End Get
            Set
                Me.useUniquePermissionsField = value
            End Set
        End Property
        
        Public Property ConvertIfAlreadyExists() As Boolean
            Get
                Return Me.convertIfAlreadyExistsField
            End Get
            Set
                Me.convertIfAlreadyExistsField = value
            End Set
        End Property
        
        Public Property Language() As UInteger
            Get
                Return Me.languageField
            End Get
            Set
                Me.languageField = value
            End Set
        End Property
        
        Public Property SortOrder() As UInteger
            Get
                Return Me.sortOrderField
            End Get
            Set
                Me.sortOrderField = value
            End Set
        End Property
        
        Public Property TimeZone() As UShort
            Get
                Return Me.timeZoneField
            End Get
            Set
                Me.timeZoneField = value
            End Set
        End Property
        
        Public Property CalendarType() As Short
            Get
                Return Me.calendarTypeField
            End Get
            Set
                Me.calendarTypeField = value
            End Set
        End Property
        
        Public Property TimeFormat() As Boolean
            Get
                Return Me.timeFormatField
            End Get
            Set
                Me.timeFormatField = value
            End Set
        End Property
    End Class
    
End Namespace
