' Acts as a client proxy for a SOAP service that handles form templates and list forms. Each
' remote operation comes in three forms: a blocking call, a Begin/End pair, and an event-based
' Async call. All three send an operation name taken from SharePointDefinition.ResourceStrings
' along with an argument array in a fixed order. Every outgoing request passes through
' GetWebRequest, which adds one header whose value depends on a flag set through
' IncludeFormsAuthAcceptedHeader. The shadowed Url and UseDefaultCredentials properties share
' useDefaultCredentialsSetExplicitly, which decides whether moving to another address switches
' default credentials off. Async completions go from InvokeAsync through a lazily created callback
' field to a handler that raises the matching Completed event.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting.FormServiceManagement
    
    ''' <summary>
    ''' The binding attribute ties every operation below to one SOAP binding and namespace. The base
    ''' SoapHttpClientProtocol serializes the argument arrays into document/literal wrapped
    ''' messages, matching each method's SoapDocumentMethodAttribute. Implementing
    ''' IHttpWebRequestConfiguration lets other code switch the request header without knowing this
    ''' concrete type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="FormsServicesWebServiceSoap", [Namespace]:="http://schemas.microsoft.com/office/infopath/2007/formsServices")>  _
    Public Class FormsServicesWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration

        ''' <summary>
        ''' Defaults to False, so until a caller sets the property, every request carries the header
        ''' value from dyh rather than dyg.
        ''' </summary>
        Private _includeFormsAuthAcceptedHeader As Boolean

        ''' <summary>
        ''' The base protocol calls this once for every request it builds, whether sync, Begin/End
        ''' or Async. The flag is therefore read at the moment each request is created, not when the
        ''' proxy is constructed.
        ''' </summary>
        Protected Overrides Function GetWebRequest(ByVal uri As Uri) As Net.WebRequest

            Dim w As Net.WebRequest = Nothing

            Try

                ' The base implementation builds the request for the current Url and applies the
                ' credential and timeout settings held by the proxy.
                w = MyBase.GetWebRequest(uri)

                ' The header name is the same in both branches; only the value depends on the
                ' flag. Exactly one such header is added per request.
                If _includeFormsAuthAcceptedHeader Then
                    w.Headers.Add(SharePointDefinition.ResourceStrings.dyf(), SharePointDefinition.ResourceStrings.dyg())
                Else
                    w.Headers.Add(SharePointDefinition.ResourceStrings.dyf(), SharePointDefinition.ResourceStrings.dyh())
                End If

            Catch ex As Exception
                ' Exceptions are logged and then rethrown, so the caller never receives a missing
                ' or incomplete request.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eab(), SharePointDefinition.ResourceStrings.dyi(), SharePointDefinition.ResourceStrings.dyj() & ex.Message)
                ' A bare Throw keeps the original exception and its stack trace, so callers see
                ' the real failure after it has been logged.
                Throw
            End Try

            ' Only reached when the base call and the header addition both succeeded, so w is
            ' never Nothing here.
            Return w
        End Function

        ''' <summary>
        ''' Write-only because nothing in this class needs to read the setting back. It takes effect
        ''' on the next request GetWebRequest builds and does not change requests already in flight.
        ''' </summary>
        Public WriteOnly Property IncludeFormsAuthAcceptedHeader As Boolean Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration.IncludeFormsAuthAcceptedHeader
            Set(ByVal value As Boolean)
                _includeFormsAuthAcceptedHeader = value
            End Set
        End Property

        ''' <summary>
        ''' Each of these callback fields is created on the first Async call for its operation and
        ''' reused afterwards. InvokeAsync posts completion to it through the synchronization
        ''' context captured when the call started.
        ''' </summary>
        Private BrowserEnableUserFormTemplateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DesignCheckFormTemplateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetFormsForListItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetListFormLocationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetSchemaChangesForListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUserCodeDeploymentDependenciesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once a caller has assigned UseDefaultCredentials, or whenever the starting Url is
        ''' not local-style. The Url setter only switches default credentials off while this is
        ''' False.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' This goes through the shadowed Url setter, so the credential rule there already
            ' applies during construction.
            Me.Url = Global.My.MySettings.Default.Pelvera_SharePoint_Remoting_FormServiceManagement_FormsServicesWebService
            ' For a local-style address, default credentials are switched on automatically but
            ' recorded as not chosen by the caller. A later move to a non-local address can then
            ' undo them.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' The shadowed setter also sets useDefaultCredentialsSetExplicitly to True, which
                ' is why the next line must come after it to clear the flag again.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other address, the flag is set as if the caller had decided, so later
                ' Url changes never touch UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so a change of address can also reset credentials that were only
        ''' switched on automatically.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current address is local-style, credentials
                ' were not set explicitly, and the new address is not local-style. Example:
                ' construction with a local-style URL leaves the flag False, so assigning a remote
                ' URL turns default credentials off. If the caller had assigned
                ' UseDefaultCredentials in between, the flag is True and they stay as set.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property directly, so
                    ' useDefaultCredentialsSetExplicitly stays False.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property only to record that the value came from the caller.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Once True, this flag is never cleared again by code in this class outside the
                ' constructor.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each event is raised once per completed Async call of its operation. This happens on the
        ''' context captured when the call started, with the result, error, cancellation state and
        ''' userState.
        ''' </summary>
        Public Event BrowserEnableUserFormTemplateCompleted As BrowserEnableUserFormTemplateCompletedEventHandler
        
        Public Event DesignCheckFormTemplateCompleted As DesignCheckFormTemplateCompletedEventHandler
        
        Public Event SetFormsForListItemCompleted As SetFormsForListItemCompletedEventHandler
        
        Public Event GetListFormLocationCompleted As GetListFormLocationCompletedEventHandler
        
        Public Event SetSchemaChangesForListCompleted As SetSchemaChangesForListCompletedEventHandler
        
        Public Event GetUserCodeDeploymentDependenciesCompleted As GetUserCodeDeploymentDependenciesCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/office/infopath/2007/formsServices/BrowserEnableUserF"& _ 
        "ormTemplate", RequestNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", ResponseNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BrowserEnableUserFormTemplate(ByVal formTemplateLocation As String) As MessagesResponse
            ' Invoke sends the single location argument and returns the deserialized response
            ' parts. Element 0 is the operation's return value. A SOAP fault surfaces as an
            ' exception from Invoke rather than as a result.
            Dim results() As Object = Me.Invoke(SharePointDefinition.ResourceStrings.eaa(), New Object() {formTemplateLocation})
            Return CType(results(0),MessagesResponse)
        End Function
        
        Public Function BeginBrowserEnableUserFormTemplate(ByVal formTemplateLocation As String, ByVal callback As System.AsyncCallback, ByVal asyncState As [Object]) As System.IAsyncResult
            ' Starts the same request without blocking. The IAsyncResult returned must later go to
            ' EndBrowserEnableUserFormTemplate to get the result or any exception.
            Return Me.BeginInvoke(SharePointDefinition.ResourceStrings.eaa(), New Object() {formTemplateLocation}, callback, asyncState)
        End Function
        
        Public Function EndBrowserEnableUserFormTemplate(ByVal asyncResult As System.IAsyncResult) As MessagesResponse
            ' EndInvoke waits if the call is still running, then returns the response parts or
            ' rethrows the failure from the request.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),MessagesResponse)
        End Function
        
        Public Overloads Sub BrowserEnableUserFormTemplateAsync(ByVal formTemplateLocation As String)
            ' Passes Nothing as userState. Such a call has no distinct token, so CancelAsync
            ' cannot target it individually.
            Me.BrowserEnableUserFormTemplateAsync(formTemplateLocation, Nothing)
        End Sub
        
        Public Overloads Sub BrowserEnableUserFormTemplateAsync(ByVal formTemplateLocation As String, ByVal userState As Object)
            ' The delegate is created only once. Later calls reuse it, so repeated Async calls do
            ' not allocate a new callback each time.
            If (Me.BrowserEnableUserFormTemplateOperationCompleted Is Nothing) Then
                Me.BrowserEnableUserFormTemplateOperationCompleted = AddressOf Me.OnBrowserEnableUserFormTemplateOperationCompleted
            End If
            ' The base class tracks each pending call by userState. Two calls outstanding at once
            ' need different non-Nothing userState objects if they are to be told apart or
            ' cancelled.
            Me.InvokeAsync(SharePointDefinition.ResourceStrings.eaa(), New Object() {formTemplateLocation}, Me.BrowserEnableUserFormTemplateOperationCompleted, userState)
        End Sub
        
        Private Sub OnBrowserEnableUserFormTemplateOperationCompleted(ByVal arg As Object)
            ' The check reads the event's backing field. If no handler is attached, the completion
            ' is dropped without building event args.
            If (Not (Me.BrowserEnableUserFormTemplateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied as received. The event args
                ' are built even when Error is set, so handlers must check Error before reading
                ' the result.
                RaiseEvent BrowserEnableUserFormTemplateCompleted(Me, New BrowserEnableUserFormTemplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/office/infopath/2007/formsServices/DesignCheckFormTemp"& _ 
        "late", RequestNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", ResponseNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DesignCheckFormTemplate(ByVal lcid As Integer, ByVal base64FormTemplate As String, ByVal applicationId As String) As DesignCheckerInformation
            ' Arguments go in the order lcid, base64FormTemplate, applicationId, matching the
            ' parameter order of the SOAP operation. The first response part is cast to
            ' DesignCheckerInformation.
            Dim results() As Object = Me.Invoke(SharePointDefinition.ResourceStrings.dzz(), New Object() {lcid, base64FormTemplate, applicationId})
            Return CType(results(0),DesignCheckerInformation)
        End Function

        Public Function BeginDesignCheckFormTemplate(ByVal lcid As Integer, ByVal base64FormTemplate As String, ByVal applicationId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As [Object]) As System.IAsyncResult
            ' Uses the same operation name and argument order as the blocking call. Only the
            ' completion handling differs.
            Return Me.BeginInvoke(SharePointDefinition.ResourceStrings.dzz(), New Object() {lcid, base64FormTemplate, applicationId}, callback, asyncState)
        End Function

        Public Function EndDesignCheckFormTemplate(ByVal asyncResult As System.IAsyncResult) As DesignCheckerInformation
            ' The cast assumes element 0 is a DesignCheckerInformation. With Option Strict Off, a
            ' mismatch shows up only as an exception at run time.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),DesignCheckerInformation)
        End Function

        Public Overloads Sub DesignCheckFormTemplateAsync(ByVal lcid As Integer, ByVal base64FormTemplate As String, ByVal applicationId As String)
            Me.DesignCheckFormTemplateAsync(lcid, base64FormTemplate, applicationId, Nothing)
        End Sub

        Public Overloads Sub DesignCheckFormTemplateAsync(ByVal lcid As Integer, ByVal base64FormTemplate As String, ByVal applicationId As String, ByVal userState As Object)
            ' This callback field and its handler are used only by this operation, so completions
            ' of different operations never reach each other's events.
            If (Me.DesignCheckFormTemplateOperationCompleted Is Nothing) Then
                Me.DesignCheckFormTemplateOperationCompleted = AddressOf Me.OnDesignCheckFormTemplateOperationCompleted
            End If
            ' The argument array is built anew for each call, so later changes to the caller's
            ' variables do not affect a call already queued.
            Me.InvokeAsync(SharePointDefinition.ResourceStrings.dzz(), New Object() {lcid, base64FormTemplate, applicationId}, Me.DesignCheckFormTemplateOperationCompleted, userState)
        End Sub

        Private Sub OnDesignCheckFormTemplateOperationCompleted(ByVal arg As Object)
            If (Not (Me.DesignCheckFormTemplateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The handler gets DesignCheckFormTemplateCompletedEventArgs carrying the raw
                ' Results array. The typed result comes from its element 0.
                RaiseEvent DesignCheckFormTemplateCompleted(Me, New DesignCheckFormTemplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/office/infopath/2007/formsServices/SetFormsForListItem"& _ 
        "", RequestNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", ResponseNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetFormsForListItem(ByVal lcid As Integer, ByVal base64FormTemplate As String, ByVal applicationId As String, ByVal listGuid As String, ByVal contentTypeId As String) As DesignCheckerInformation
            ' This sends five values in the order lcid, base64FormTemplate, applicationId,
            ' listGuid, contentTypeId; swapping the two string identifiers would send them under
            ' the wrong parameters. The reply has the same DesignCheckerInformation type as
            ' DesignCheckFormTemplate.
            Dim results() As Object = Me.Invoke(SharePointDefinition.ResourceStrings.dzy(), New Object() {lcid, base64FormTemplate, applicationId, listGuid, contentTypeId})
            Return CType(results(0),DesignCheckerInformation)
        End Function

        Public Function BeginSetFormsForListItem(ByVal lcid As Integer, ByVal base64FormTemplate As String, ByVal applicationId As String, ByVal listGuid As String, ByVal contentTypeId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As [Object]) As System.IAsyncResult
            ' Keeps the five-argument order of the blocking call. The callback runs when the
            ' request finishes, and the result is taken with EndSetFormsForListItem.
            Return Me.BeginInvoke(SharePointDefinition.ResourceStrings.dzy(), New Object() {lcid, base64FormTemplate, applicationId, listGuid, contentTypeId}, callback, asyncState)
        End Function

        Public Function EndSetFormsForListItem(ByVal asyncResult As System.IAsyncResult) As DesignCheckerInformation
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),DesignCheckerInformation)
        End Function

        Public Overloads Sub SetFormsForListItemAsync(ByVal lcid As Integer, ByVal base64FormTemplate As String, ByVal applicationId As String, ByVal listGuid As String, ByVal contentTypeId As String)
            ' Forwards with userState Nothing to the full overload, which does the callback setup.
            Me.SetFormsForListItemAsync(lcid, base64FormTemplate, applicationId, listGuid, contentTypeId, Nothing)
        End Sub

        Public Overloads Sub SetFormsForListItemAsync(ByVal lcid As Integer, ByVal base64FormTemplate As String, ByVal applicationId As String, ByVal listGuid As String, ByVal contentTypeId As String, ByVal userState As Object)
            ' Lazily binds OnSetFormsForListItemOperationCompleted the first time this operation
            ' is started asynchronously.
            If (Me.SetFormsForListItemOperationCompleted Is Nothing) Then
                Me.SetFormsForListItemOperationCompleted = AddressOf Me.OnSetFormsForListItemOperationCompleted
            End If
            Me.InvokeAsync(SharePointDefinition.ResourceStrings.dzy(), New Object() {lcid, base64FormTemplate, applicationId, listGuid, contentTypeId}, Me.SetFormsForListItemOperationCompleted, userState)
        End Sub

        Private Sub OnSetFormsForListItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetFormsForListItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised only if at least one handler is attached when the completion arrives, not
                ' when the call was started.
                RaiseEvent SetFormsForListItemCompleted(Me, New SetFormsForListItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/office/infopath/2007/formsServices/GetListFormLocation"& _ 
        "", RequestNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", ResponseNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListFormLocation(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal checkDesignPermissions As Boolean, ByVal checkCustomFormEnabled As Boolean) As String
            ' The two Boolean flags travel as separate arguments after the identifiers, and the
            ' reply is cast to String. A Nothing element 0 comes back as Nothing.
            Dim results() As Object = Me.Invoke(SharePointDefinition.ResourceStrings.dzx(), New Object() {lcid, listGuid, contentTypeId, checkDesignPermissions, checkCustomFormEnabled})
            Return CType(results(0),String)
        End Function

        Public Function BeginGetListFormLocation(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal checkDesignPermissions As Boolean, ByVal checkCustomFormEnabled As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As [Object]) As System.IAsyncResult
            ' The argument order matches GetListFormLocation exactly, so the server sees the same
            ' request whichever calling style is used.
            Return Me.BeginInvoke(SharePointDefinition.ResourceStrings.dzx(), New Object() {lcid, listGuid, contentTypeId, checkDesignPermissions, checkCustomFormEnabled}, callback, asyncState)
        End Function

        Public Function EndGetListFormLocation(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The String cast of element 0 mirrors the blocking call.
            Return CType(results(0),String)
        End Function

        Public Overloads Sub GetListFormLocationAsync(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal checkDesignPermissions As Boolean, ByVal checkCustomFormEnabled As Boolean)
            Me.GetListFormLocationAsync(lcid, listGuid, contentTypeId, checkDesignPermissions, checkCustomFormEnabled, Nothing)
        End Sub

        Public Overloads Sub GetListFormLocationAsync(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal checkDesignPermissions As Boolean, ByVal checkCustomFormEnabled As Boolean, ByVal userState As Object)
            If (Me.GetListFormLocationOperationCompleted Is Nothing) Then
                ' Created on first use and kept for the life of the proxy.
                Me.GetListFormLocationOperationCompleted = AddressOf Me.OnGetListFormLocationOperationCompleted
            End If
            Me.InvokeAsync(SharePointDefinition.ResourceStrings.dzx(), New Object() {lcid, listGuid, contentTypeId, checkDesignPermissions, checkCustomFormEnabled}, Me.GetListFormLocationOperationCompleted, userState)
        End Sub

        Private Sub OnGetListFormLocationOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListFormLocationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' GetListFormLocationCompletedEventArgs wraps the raw results, and the string is
                ' element 0.
                RaiseEvent GetListFormLocationCompleted(Me, New GetListFormLocationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/office/infopath/2007/formsServices/SetSchemaChangesForL"& _ 
        "ist", RequestNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", ResponseNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetSchemaChangesForList(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode) As System.Xml.XmlNode
            ' Three XmlNode arguments carry the field additions, updates and deletions. The base
            ' serializer writes each node into the message as XML, and the reply is returned as an
            ' XmlNode without further parsing.
            Dim results() As Object = Me.Invoke(SharePointDefinition.ResourceStrings.dzw(), New Object() {lcid, listGuid, contentTypeId, newFields, updateFields, deleteFields})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Function BeginSetSchemaChangesForList(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As [Object]) As System.IAsyncResult
            ' The XmlNode arguments are captured by reference in the array. Changing those nodes
            ' before the request is serialized may change what is sent.
            Return Me.BeginInvoke(SharePointDefinition.ResourceStrings.dzw(), New Object() {lcid, listGuid, contentTypeId, newFields, updateFields, deleteFields}, callback, asyncState)
        End Function

        Public Function EndSetSchemaChangesForList(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the XmlNode reply. Callers must read any success or failure details from its
            ' content, since only transport and SOAP faults raise exceptions.
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub SetSchemaChangesForListAsync(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode)
            Me.SetSchemaChangesForListAsync(lcid, listGuid, contentTypeId, newFields, updateFields, deleteFields, Nothing)
        End Sub

        Public Overloads Sub SetSchemaChangesForListAsync(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.SetSchemaChangesForListOperationCompleted Is Nothing) Then
                ' Binds the completion handler once, on the first Async call for this operation.
                Me.SetSchemaChangesForListOperationCompleted = AddressOf Me.OnSetSchemaChangesForListOperationCompleted
            End If
            Me.InvokeAsync(SharePointDefinition.ResourceStrings.dzw(), New Object() {lcid, listGuid, contentTypeId, newFields, updateFields, deleteFields}, Me.SetSchemaChangesForListOperationCompleted, userState)
        End Sub

        Private Sub OnSetSchemaChangesForListOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetSchemaChangesForListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The six-argument operation shares the same completion pattern as the others.
                ' Only the event args type differs.
                RaiseEvent SetSchemaChangesForListCompleted(Me, New SetSchemaChangesForListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/office/infopath/2007/formsServices/GetUserCodeDeployme"& _ 
        "ntDependencies", RequestNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", ResponseNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserCodeDeploymentDependencies(ByVal siteCollectionLocation As String) As UserSolutionActivationStatus
            ' A single location string is sent, and the reply is cast to
            ' UserSolutionActivationStatus.
            Dim results() As Object = Me.Invoke(SharePointDefinition.ResourceStrings.dzv(), New Object() {siteCollectionLocation})
            Return CType(results(0),UserSolutionActivationStatus)
        End Function

        Public Function BeginGetUserCodeDeploymentDependencies(ByVal siteCollectionLocation As String, ByVal callback As System.AsyncCallback, ByVal asyncState As [Object]) As System.IAsyncResult
            ' Starts the request and returns at once. The result is taken with
            ' EndGetUserCodeDeploymentDependencies.
            Return Me.BeginInvoke(SharePointDefinition.ResourceStrings.dzv(), New Object() {siteCollectionLocation}, callback, asyncState)
        End Function

        Public Function EndGetUserCodeDeploymentDependencies(ByVal asyncResult As System.IAsyncResult) As UserSolutionActivationStatus
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' As with the other End methods, an exception from the request is raised here, not in
            ' the Begin call.
            Return CType(results(0),UserSolutionActivationStatus)
        End Function

        Public Overloads Sub GetUserCodeDeploymentDependenciesAsync(ByVal siteCollectionLocation As String)
            Me.GetUserCodeDeploymentDependenciesAsync(siteCollectionLocation, Nothing)
        End Sub

        Public Overloads Sub GetUserCodeDeploymentDependenciesAsync(ByVal siteCollectionLocation As String, ByVal userState As Object)
            If (Me.GetUserCodeDeploymentDependenciesOperationCompleted Is Nothing) Then
                ' This is the last of the per-operation callback fields, each bound lazily in the
                ' same way.
                Me.GetUserCodeDeploymentDependenciesOperationCompleted = AddressOf Me.OnGetUserCodeDeploymentDependenciesOperationCompleted
            End If
            Me.InvokeAsync(SharePointDefinition.ResourceStrings.dzv(), New Object() {siteCollectionLocation}, Me.GetUserCodeDeploymentDependenciesOperationCompleted, userState)
        End Sub

        Private Sub OnGetUserCodeDeploymentDependenciesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUserCodeDeploymentDependenciesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The handler sees UserSolutionActivationStatus only through element 0 of the
                ' Results array in the event args.
                RaiseEvent GetUserCodeDeploymentDependenciesCompleted(Me, New GetUserCodeDeploymentDependenciesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Forwards to the base class, which cancels the pending Async call registered under that
        ''' userState. The matching Completed event then reports Cancelled as True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' Decides whether an address counts as local-style for the credential rules in the
        ''' constructor and the Url setter.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing or empty address counts as not local-style, so it never triggers the
            ' credential switch.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Any other string must be an absolute URI. A relative or malformed address throws
            ' UriFormatException here, which reaches the constructor or Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both conditions are needed. A URL on port 8080 whose host equals the dzr resource
            ' string, compared case-insensitively, gives True. The same host on port 80 gives
            ' False, because 80 is below 1024.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, SharePointDefinition.ResourceStrings.dzr(), System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class


End Namespace
