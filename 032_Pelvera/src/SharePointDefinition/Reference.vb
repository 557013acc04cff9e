' Client proxy for a SOAP definition service: it reads its endpoint from application settings,
' builds requests for seven operations and turns the responses into typed values. Each operation
' comes in three forms: a blocking call through Invoke, a Begin/End pair over BeginInvoke and
' EndInvoke, and an XxxAsync method. The XxxAsync method's completion flows through a lazily
' created SendOrPostCallback to an OnXxxOperationCompleted handler. That handler raises the
' matching event with one of the event-args classes below or, for ModifyRoleInheritance, plain
' AsyncCompletedEventArgs. The constructor, ServiceUrl and DefaultCredentialsEnabled share one
' flag that decides whether switching endpoints may turn default credentials off.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace SharePointDefinition
    
    ''' <summary>
    ''' Binds the proxy to the named SOAP binding; every operation below uses document/literal
    ''' wrapped messages in the same XML namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SPDefinitionServiceSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class SharePointDefinitionClient
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private serviceHeaderField As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SPServiceHeader
        
        ''' <summary>
        ''' These SendOrPostCallback fields are filled on the first XxxAsync call of each operation
        ''' and then reused, so one delegate instance serves every later async call of that
        ''' operation.
        ''' </summary>
        Private VerifyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private definitionHeaderField As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SPDefinitionHeader
        
        Private ModifyRoleInheritanceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private HasUniqueAclOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateWebOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetWebDefinitionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateWebOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' When True, ServiceUrl leaves the credential choice alone. DefaultCredentialsEnabled sets
        ''' it, and so does the constructor for a non-local URL. It is False only after the
        ''' constructor turned default credentials on by itself for a local URL.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Reads the endpoint from application settings and turns on default credentials by itself
        ''' only when that endpoint has the host-and-port form IsLocalFileSystemWebService
        ''' recognizes.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.ServiceUrl = Global.My.MySettings.Default.Pelvera_Office_SharePoint_Remoting_ROMDefinitionManagement_SPDefinitionService
            If (Me.IsLocalFileSystemWebService(Me.ServiceUrl) = true) Then
                ' Order matters here. The DefaultCredentialsEnabled setter marks the choice as
                ' explicit, and the next line undoes that mark. A later ServiceUrl change to a
                ' non-local address can then switch default credentials off again.
                Me.DefaultCredentialsEnabled = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local configured URL the flag is set at once, so the ServiceUrl setter
                ' never clears UseDefaultCredentials on this instance; only
                ' DefaultCredentialsEnabled changes it after that.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Plain get and set over the backing field, with no checks.
        ''' </summary>
        Public Property ServiceHeader() As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SPServiceHeader
            Get
                Return Me.serviceHeaderField
            End Get
            Set
                Me.serviceHeaderField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Plain get and set over the backing field, with no checks.
        ''' </summary>
        Public Property DefinitionHeader() As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SPDefinitionHeader
            Get
                Return Me.definitionHeaderField
            End Get
            Set
                Me.definitionHeaderField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Wraps the base Url so that changing the endpoint can drop credentials that were only
        ''' turned on automatically.
        ''' </summary>
        Public Property ServiceUrl() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are turned off only when all three hold: the current URL is
                ' local, the constructor enabled them by itself, and the new URL is not local.
                ' Example: moving from a local endpoint on port 8080 to one on port 80 clears
                ' them, while moving between two local endpoints keeps them.
                If (Me.IsLocalFileSystemWebService(MyBase.Url) = true) _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false) _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' The old URL is tested before it is overwritten; assigning first would compare
                ' the new URL with itself and the first condition would lose its meaning.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Reading returns the base flag. Writing also marks the choice as explicit, which stops
        ''' the ServiceUrl setter from overriding it later.
        ''' </summary>
        Public Property DefaultCredentialsEnabled() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each XxxCompleted event is raised from the matching OnXxxOperationCompleted callback
        ''' after an XxxAsync call finishes.
        ''' </summary>
        Public Event VerifyCompleted As OperationEventHandler

        ''' <summary>
        ''' This event carries only error, cancellation and user state, because
        ''' ModifyRoleInheritance returns nothing.
        ''' </summary>
        Public Event ModifyRoleInheritanceCompleted As CollectCompletedEventHandler

        Public Event HasUniqueAclCompleted As EndCollectEventHandler

        Public Event CreateWebCompleted As PrepareCollectEventHandler

        Public Event GetWebDefinitionCompleted As CollectEventHandler

        Public Event UpdateWebCompleted As NotifyEventHandler

        Public Event UpdateListCompleted As IgnoreEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/Verify", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("SPServiceHeaderValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut)>  _
        Public Function Verify() As Boolean
            ' Invoke sends the request and blocks until the response arrives.
            ' ResourceStrings.ffh() supplies the operation name, and New Object(-1) {} is a
            ' zero-length argument array because Verify takes no parameters.
            Dim results() As Object = Me.Invoke(ResourceStrings.ffh(), New Object(-1) {})
            ' A SOAP fault surfaces as an exception from Invoke, so this line runs only on a
            ' reply. The single return value is element 0, converted by CType.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Starts the request and returns at once. The caller must pass the returned IAsyncResult
        ''' to EndVerify to get the value or any exception.
        ''' </summary>
        Public Function BeginVerify(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke(ResourceStrings.ffh(), New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndVerify(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' EndInvoke waits if the call has not finished yet and rethrows any failure of the
            ' request.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Event-based form: the result arrives through VerifyCompleted instead of a return value,
        ''' with no user state attached.
        ''' </summary>
        Public Overloads Sub VerifyAsync()
            Me.VerifyAsync(Nothing)
        End Sub
        
        Public Overloads Sub VerifyAsync(ByVal userState As Object)
            ' Built once and kept in the field, so repeated calls reuse the same delegate.
            If (Me.VerifyOperationCompleted Is Nothing) Then
                Me.VerifyOperationCompleted = AddressOf Me.OnVerifyOperationCompleted
            End If
            ' InvokeAsync captures the current synchronization context and later runs the delegate
            ' on it, so UI handlers run on the thread that started the call. userState comes back
            ' in the event args and is the key CancelAsync uses to find this call.
            Me.InvokeAsync(ResourceStrings.ffh(), New Object(-1) {}, Me.VerifyOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerifyOperationCompleted(ByVal results As Object)
            ' VerifyCompletedEvent is the hidden backing field VB creates for the event. Checking
            ' it skips building event args when nobody has subscribed.
            If (Not (Me.VerifyCompletedEvent) Is Nothing) Then
                ' The object posted back by InvokeAsync carries the raw results, any error, the
                ' cancellation flag and the caller's state.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(results,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The results are passed on without being read, so a failed call does not throw
                ' here; it throws only when a handler reads Result.
                RaiseEvent VerifyCompleted(Me, New VerifyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/ModifyRoleInheritance", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("SPDefinitionHeaderValue")>  _
        Public Sub ModifyRoleInheritance(ByVal objectUrl As String, ByVal securableObject As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SecurableObjectType, ByVal roleInheritanceModifyType As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.RoleInheritanceModifyType)
            ' No return value: the results array from Invoke is ignored, and only the absence of
            ' an exception shows success. The array order must match the method's parameter order,
            ' because the proxy serializes the arguments by position.
            Me.Invoke(ResourceStrings.ffg(), New Object() {objectUrl, securableObject, roleInheritanceModifyType})
        End Sub
        
        Public Function BeginModifyRoleInheritance(ByVal objectUrl As String, ByVal securableObject As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SecurableObjectType, ByVal roleInheritanceModifyType As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.RoleInheritanceModifyType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke(ResourceStrings.ffg(), New Object() {objectUrl, securableObject, roleInheritanceModifyType}, callback, asyncState)
        End Function
        
        Public Sub EndModifyRoleInheritance(ByVal asyncResult As System.IAsyncResult)
            ' Called only to finish the call and rethrow any failure.
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub ModifyRoleInheritanceAsync(ByVal objectUrl As String, ByVal securableObject As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SecurableObjectType, ByVal roleInheritanceModifyType As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.RoleInheritanceModifyType)
            Me.ModifyRoleInheritanceAsync(objectUrl, securableObject, roleInheritanceModifyType, Nothing)
        End Sub
        
        Public Overloads Sub ModifyRoleInheritanceAsync(ByVal objectUrl As String, ByVal securableObject As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SecurableObjectType, ByVal roleInheritanceModifyType As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.RoleInheritanceModifyType, ByVal userState As Object)
            If (Me.ModifyRoleInheritanceOperationCompleted Is Nothing) Then
                Me.ModifyRoleInheritanceOperationCompleted = AddressOf Me.OnModifyRoleInheritanceOperationCompleted
            End If
            ' Same three arguments in the same order as the blocking form; the completion goes to
            ' OnModifyRoleInheritanceOperationCompleted.
            Me.InvokeAsync(ResourceStrings.ffg(), New Object() {objectUrl, securableObject, roleInheritanceModifyType}, Me.ModifyRoleInheritanceOperationCompleted, userState)
        End Sub
        
        Private Sub OnModifyRoleInheritanceOperationCompleted(ByVal results As Object)
            If (Not (Me.ModifyRoleInheritanceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(results,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Plain AsyncCompletedEventArgs is used because there is no Result to expose;
                ' handlers must check Error and Cancelled themselves.
                RaiseEvent ModifyRoleInheritanceCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPDefinitionHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/HasUniqueAcl", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HasUniqueAcl(ByVal objectUrl As String, ByVal securableObject As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SecurableObjectType) As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.AclType
            ' Two arguments in parameter order; element 0 of the response is cast to the AclType
            ' enumeration.
            Dim results() As Object = Me.Invoke(ResourceStrings.fff(), New Object() {objectUrl, securableObject})
            Return CType(results(0),Pelvera.SharePoint.Remoting.ROMDefinitionManagement.AclType)
        End Function
        
        Public Function BeginHasUniqueAcl(ByVal objectUrl As String, ByVal securableObject As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SecurableObjectType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same name and arguments as HasUniqueAcl; EndHasUniqueAcl does the cast.
            Return Me.BeginInvoke(ResourceStrings.fff(), New Object() {objectUrl, securableObject}, callback, asyncState)
        End Function
        
        Public Function EndHasUniqueAcl(ByVal asyncResult As System.IAsyncResult) As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.AclType
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The cast matches the blocking form, so both paths yield the same AclType for the
            ' same response.
            Return CType(results(0),Pelvera.SharePoint.Remoting.ROMDefinitionManagement.AclType)
        End Function
        
        Public Overloads Sub HasUniqueAclAsync(ByVal objectUrl As String, ByVal securableObject As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SecurableObjectType)
            Me.HasUniqueAclAsync(objectUrl, securableObject, Nothing)
        End Sub
        
        Public Overloads Sub HasUniqueAclAsync(ByVal objectUrl As String, ByVal securableObject As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SecurableObjectType, ByVal userState As Object)
            If (Me.HasUniqueAclOperationCompleted Is Nothing) Then
                Me.HasUniqueAclOperationCompleted = AddressOf Me.OnHasUniqueAclOperationCompleted
            End If
            ' The completion goes to OnHasUniqueAclOperationCompleted, which wraps the results in
            ' HasUniqueAclCompletedEventArgs.
            Me.InvokeAsync(ResourceStrings.fff(), New Object() {objectUrl, securableObject}, Me.HasUniqueAclOperationCompleted, userState)
        End Sub
        
        Private Sub OnHasUniqueAclOperationCompleted(ByVal results As Object)
            If (Not (Me.HasUniqueAclCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(results,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The AclType cast is deferred to HasUniqueAclCompletedEventArgs.Result, so a
                ' failed call reaches the handler without throwing here.
                RaiseEvent HasUniqueAclCompleted(Me, New HasUniqueAclCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPDefinitionHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CreateWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateWeb(ByVal parentWebUrl As String, ByVal newWebDefinition As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebDefintionDetails) As Boolean
            ' Returns the Boolean from the reply. A SOAP fault arrives as an exception from Invoke
            ' rather than as False.
            Dim results() As Object = Me.Invoke(ResourceStrings.ejp(), New Object() {parentWebUrl, newWebDefinition})
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginCreateWeb(ByVal parentWebUrl As String, ByVal newWebDefinition As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebDefintionDetails, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The argument order here must stay the same as in CreateWeb and CreateWebAsync.
            Return Me.BeginInvoke(ResourceStrings.ejp(), New Object() {parentWebUrl, newWebDefinition}, callback, asyncState)
        End Function
        
        Public Function EndCreateWeb(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub CreateWebAsync(ByVal parentWebUrl As String, ByVal newWebDefinition As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebDefintionDetails)
            Me.CreateWebAsync(parentWebUrl, newWebDefinition, Nothing)
        End Sub
        
        Public Overloads Sub CreateWebAsync(ByVal parentWebUrl As String, ByVal newWebDefinition As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebDefintionDetails, ByVal userState As Object)
            If (Me.CreateWebOperationCompleted Is Nothing) Then
                Me.CreateWebOperationCompleted = AddressOf Me.OnCreateWebOperationCompleted
            End If
            ' Starting a second call with the same non-null userState while the first is still
            ' pending makes the base class throw. Callers running several CreateWeb requests at
            ' once therefore need distinct states.
            Me.InvokeAsync(ResourceStrings.ejp(), New Object() {parentWebUrl, newWebDefinition}, Me.CreateWebOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateWebOperationCompleted(ByVal results As Object)
            If (Not (Me.CreateWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(results,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' CreateWebCompletedEventArgs holds the raw results until a handler reads Result.
                RaiseEvent CreateWebCompleted(Me, New CreateWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetWebDefinition", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("SPDefinitionHeaderValue")>  _
        Public Function GetWebDefinition(ByVal webUrl As String) As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebDefintionDetails
            ' Single argument; the response object is deserialized by the proxy as
            ' WebDefintionDetails and cast from element 0.
            Dim results() As Object = Me.Invoke(ResourceStrings.ffe(), New Object() {webUrl})
            Return CType(results(0),Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebDefintionDetails)
        End Function
        
        Public Function BeginGetWebDefinition(ByVal webUrl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Pair with EndGetWebDefinition, which applies the same cast.
            Return Me.BeginInvoke(ResourceStrings.ffe(), New Object() {webUrl}, callback, asyncState)
        End Function
        
        Public Function EndGetWebDefinition(ByVal asyncResult As System.IAsyncResult) As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebDefintionDetails
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebDefintionDetails)
        End Function
        
        Public Overloads Sub GetWebDefinitionAsync(ByVal webUrl As String)
            Me.GetWebDefinitionAsync(webUrl, Nothing)
        End Sub
        
        Public Overloads Sub GetWebDefinitionAsync(ByVal webUrl As String, ByVal userState As Object)
            If (Me.GetWebDefinitionOperationCompleted Is Nothing) Then
                Me.GetWebDefinitionOperationCompleted = AddressOf Me.OnGetWebDefinitionOperationCompleted
            End If
            ' Completion is routed to OnGetWebDefinitionOperationCompleted through the cached
            ' delegate.
            Me.InvokeAsync(ResourceStrings.ffe(), New Object() {webUrl}, Me.GetWebDefinitionOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebDefinitionOperationCompleted(ByVal results As Object)
            If (Not (Me.GetWebDefinitionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(results,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The handler gets the definition through
                ' GetWebDefinitionCompletedEventArgs.Result, which throws first if the call
                ' failed.
                RaiseEvent GetWebDefinitionCompleted(Me, New GetWebDefinitionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPDefinitionHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateWeb(ByVal webUrl As String, ByVal webToUpdate As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebDefintionDetails, ByVal updateType As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebUpdateType) As Boolean
            ' Three arguments in parameter order: the target URL, the full definition object and
            ' the update kind; the Boolean reply is returned.
            Dim results() As Object = Me.Invoke(ResourceStrings.ffd(), New Object() {webUrl, webToUpdate, updateType})
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginUpdateWeb(ByVal webUrl As String, ByVal webToUpdate As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebDefintionDetails, ByVal updateType As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebUpdateType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form of UpdateWeb; EndUpdateWeb returns the same Boolean.
            Return Me.BeginInvoke(ResourceStrings.ffd(), New Object() {webUrl, webToUpdate, updateType}, callback, asyncState)
        End Function
        
        Public Function EndUpdateWeb(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub UpdateWebAsync(ByVal webUrl As String, ByVal webToUpdate As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebDefintionDetails, ByVal updateType As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebUpdateType)
            Me.UpdateWebAsync(webUrl, webToUpdate, updateType, Nothing)
        End Sub
        
        Public Overloads Sub UpdateWebAsync(ByVal webUrl As String, ByVal webToUpdate As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebDefintionDetails, ByVal updateType As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebUpdateType, ByVal userState As Object)
            If (Me.UpdateWebOperationCompleted Is Nothing) Then
                Me.UpdateWebOperationCompleted = AddressOf Me.OnUpdateWebOperationCompleted
            End If
            ' The cached delegate sends completion to OnUpdateWebOperationCompleted.
            Me.InvokeAsync(ResourceStrings.ffd(), New Object() {webUrl, webToUpdate, updateType}, Me.UpdateWebOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateWebOperationCompleted(ByVal results As Object)
            If (Not (Me.UpdateWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(results,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The result is read only through UpdateWebCompletedEventArgs.Result.
                RaiseEvent UpdateWebCompleted(Me, New UpdateWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPDefinitionHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateList(ByVal listUrl As String, ByVal listToUpdate As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.ListDefintionDetails) As Boolean
            ' Same shape as UpdateWeb but for a list, and with no update-kind argument.
            Dim results() As Object = Me.Invoke(ResourceStrings.dxz(), New Object() {listUrl, listToUpdate})
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginUpdateList(ByVal listUrl As String, ByVal listToUpdate As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.ListDefintionDetails, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin form of UpdateList; EndUpdateList casts element 0 to Boolean.
            Return Me.BeginInvoke(ResourceStrings.dxz(), New Object() {listUrl, listToUpdate}, callback, asyncState)
        End Function
        
        Public Function EndUpdateList(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub UpdateListAsync(ByVal listUrl As String, ByVal listToUpdate As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.ListDefintionDetails)
            Me.UpdateListAsync(listUrl, listToUpdate, Nothing)
        End Sub
        
        Public Overloads Sub UpdateListAsync(ByVal listUrl As String, ByVal listToUpdate As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.ListDefintionDetails, ByVal userState As Object)
            If (Me.UpdateListOperationCompleted Is Nothing) Then
                Me.UpdateListOperationCompleted = AddressOf Me.OnUpdateListOperationCompleted
            End If
            ' The cached delegate sends completion to OnUpdateListOperationCompleted.
            Me.InvokeAsync(ResourceStrings.dxz(), New Object() {listUrl, listToUpdate}, Me.UpdateListOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateListOperationCompleted(ByVal results As Object)
            If (Not (Me.UpdateListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(results,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean is exposed through UpdateListCompletedEventArgs.Result.
                RaiseEvent UpdateListCompleted(Me, New UpdateListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Only forwards to the base method. It cancels the pending XxxAsync call started with this
        ''' userState, whose completion event then reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' A URL counts as local when its port is 1024 or above and its host equals
        ''' ResourceStrings.dzr(), compared ordinally and without regard to case.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or String.Empty returns False without parsing.
            If ((Not (url) Is Nothing)  _
                        AndAlso (Not (url) Is String.Empty)) Then
                ' New Uri throws UriFormatException for a relative or malformed URL, so such a
                ' value fails here instead of returning False.
                Dim u As System.Uri = New System.Uri(url)
                ' Example: a URL on port 80 fails the port test and gives False whatever its host;
                ' one on port 8080 gives True only if the host matches. An absolute URL with no
                ' explicit port uses the scheme default, 80 for http or 443 for https, both below
                ' 1024.
                If ((u.Port >= 1024)  _
                            AndAlso (String.Compare(u.Host, ResourceStrings.dzr(), System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                    Return true
                End If
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Outcome of VerifyAsync; Result throws instead of returning when the call failed or was
    ''' cancelled.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VerifyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws TargetInvocationException wrapping Error, or InvalidOperationException if
                ' the call was cancelled, before results is touched.
                MyBase.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Outcome of HasUniqueAclAsync, with the reply cast to AclType on read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HasUniqueAclCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.AclType
            Get
                MyBase.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Pelvera.SharePoint.Remoting.ROMDefinitionManagement.AclType)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Outcome of CreateWebAsync; Result is the Boolean from the reply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateWebCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                MyBase.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Outcome of GetWebDefinitionAsync; Result is the deserialized WebDefintionDetails.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetWebDefinitionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebDefintionDetails
            Get
                MyBase.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Pelvera.SharePoint.Remoting.ROMDefinitionManagement.WebDefintionDetails)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Outcome of UpdateWebAsync; Result is the Boolean from the reply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateWebCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                MyBase.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Outcome of UpdateListAsync; Result is the Boolean from the reply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' Keeping this guard ahead of the index read means a cancelled or failed call
                ' never shows up as an index or cast error.
                MyBase.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
End Namespace
