' Wraps a workflow SOAP endpoint in a SoapHttpClientProtocol client, and adds a WCF client for
' license token checks and a set of completion-argument classes for asynchronous calls. Each
' workflow operation can be called three ways: a blocking call through Invoke, a Begin/End pair
' through BeginInvoke and EndInvoke, or an Async method whose completion callback raises a
' Completed event. All three paths for one operation pass the same ServiceStrings operation key,
' and each unwraps element 0 of the returned object array as the XmlNode result. GetWebRequest
' adds a header to each request the base class builds. The constructor and the ServiceUrl setter
' share one flag that decides whether changing the URL may switch default credentials off.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ServiceResultNodes

    '''<summary>
    '''Used for web services.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="WorkflowSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/workflow/")> _
    Public Class WorkflowSoapClient
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements m.IFormsServiceContract

        ''' <summary>
        ''' An auto-property, so it starts as False and the else branch in GetWebRequest applies
        ''' until a caller sets it. GetWebRequest reads it each time it builds a request, so a
        ''' change between calls affects the next request without recreating the client.
        ''' </summary>
        Public Property IncludeFormsAuthAcceptedHeader() As Boolean

        ''' <summary>
        ''' Adds one header to every outgoing request. Which value it gets depends on
        ''' IncludeFormsAuthAcceptedHeader. Any exception is logged; it is rethrown only when the
        ''' base call failed.
        ''' </summary>
        Protected Overrides Function GetWebRequest(uri As System.Uri) As System.Net.WebRequest
            Dim request As System.Net.WebRequest = Nothing
            Try
                ' If the base call throws, request stays Nothing and the exception is rethrown.
                ' If only Headers.Add throws, the request is returned without the header.
                request = MyBase.GetWebRequest(uri)
                ' The test runs after the base class has built the request from the Url and
                ' credential settings already on this client, so only the header differs between
                ' the two branches.
                If (IncludeFormsAuthAcceptedHeader) Then
                    request.Headers.Add(ServiceStrings.Θ(), ServiceStrings.Ι())
                Else
                    request.Headers.Add(ServiceStrings.Θ(), ServiceStrings.Κ())
                End If
            Catch ex As System.Exception
                ' The log text is ServiceStrings.Ξ() followed by the exception message. A request
                ' that was created is still returned.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ServiceStrings.hlz(), ServiceStrings.Μ(), ServiceStrings.Ξ() & ex.Message)
                ' Throw with no operand rethrows the caught exception with its original stack
                ' trace, so callers of Invoke see the base class failure itself.
                If request Is Nothing Then Throw
            End Try
            Return request
        End Function


#Region "Constructor & Main Proprties"
        ''' <summary>
        ''' Builds the client against the configured URL and sets the starting credential mode. A
        ''' URL that IsLocalFileSystemWebService accepts turns default credentials on, but this is
        ''' recorded as an automatic choice. Any other URL is recorded as an explicit choice, so
        ''' later URL changes leave credentials alone.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' Goes through the ServiceUrl setter rather than MyBase.Url, so the local-to-remote
            ' rule applies here too. That rule short-circuits on the current base URL, so the new
            ' value is only parsed there when the old URL was local.
            Me.ServiceUrl = My.MySettings.Default.Pelvera_SharePoint_Remoting_WorkflowManagement_Workflow
            ' New Uri inside this check throws for a relative or malformed configured URL, so
            ' construction fails at this point.
            If (Me.IsLocalFileSystemWebService(Me.ServiceUrl) = true) Then
                Me.DefaultCredentialsEnabled = true
                ' Setting DefaultCredentialsEnabled also sets the flag to True, so the reset to
                ' False must come after it. Swapping the two lines would make the automatic choice
                ' look explicit, and ServiceUrl would no longer clear credentials when the URL
                ' later moves off the local host.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Nothing after construction sets the flag back to False. For a client that starts
                ' on a non-local URL, the ServiceUrl setter therefore never changes
                ' UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub


        ''' <summary>
        ''' Reads MyBase.Url. On write, it drops default credentials only when the URL moves from a
        ''' local one to a non-local one while the credential mode is still the automatic one.
        ''' Example: a client constructed on a local URL with port 8080 is then set to a URL on port
        ''' 80. The old URL passes the local test, the flag is False and the new URL fails the port
        ''' test, so UseDefaultCredentials becomes False.
        ''' </summary>
        Public Property ServiceUrl() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' MyBase.Url is read before it is replaced, so the test compares the old URL
                ' against the new one. Moving from a non-local URL to a local one never turns
                ' credentials on. Because of AndAlso, the new value is only parsed when the first
                ' two conditions hold.
                If (Me.IsLocalFileSystemWebService(MyBase.Url) = true AndAlso Me.useDefaultCredentialsSetExplicitly = false AndAlso Me.IsLocalFileSystemWebService(value) = false) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' Assigned last, so if parsing the new value throws, the old URL and the
                ' credential setting stay as they were.
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Any write, including False, marks the credential mode as explicit. From then on the
        ''' ServiceUrl setter never clears credentials for this instance.
        ''' </summary>
        Public Property DefaultCredentialsEnabled() As [Boolean]
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = True
            End Set
        End Property


        ''' <summary>
        ''' False means the constructor chose the current UseDefaultCredentials value from a local
        ''' URL, and ServiceUrl may undo it. True means a caller set the value, or the starting URL
        ''' was non-local. Only the constructor ever writes False.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

#End Region

#Region "Custom Event Handlers"
        ''' <summary>
        ''' Raised from the matching On...OperationCompleted method, with the raw results, error,
        ''' cancel flag and user state wrapped in the event's own argument type. It is raised
        ''' through the SynchronizationContext that was current when the Async method was called, or
        ''' on a pool thread if there was none.
        ''' </summary>
        Public Event GetToDosCompleted As BodyNodeEventHandler

        Public Event GetTemplatesCompleted As HeaderNodeEventHandler

        Public Event StartWorkflowCompleted As FooterNodeEventHandler

        Public Event AlterToDoCompleted As ItemNodeEventHandler

        Public Event GetWorkflowDataForItemCompleted As ListNodeEventHandler

        ''' <summary>
        ''' Raised for both claiming and releasing, because both go through one operation that
        ''' differs only by the claim flag.
        ''' </summary>
        Public Event ClaimReleaseTaskCompleted As TableNodeEventHandler

        Public Event GetWorkflowTaskDataCompleted As CellNodeEventHandler

#End Region

#Region "Invoke Synchrounous Methods"

        ''' <summary>
        ''' A blocking call. Invoke serializes the parameters in array order under the wrapped
        ''' literal binding and waits for the response. It returns the return value followed by any
        ''' out parameters, so element 0 is the XmlNode. A SOAP fault surfaces as a SoapException
        ''' from Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/GetToDosForItem", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetToDosForItem(ByVal item As String) As System.Xml.XmlNode
            ' Invoke looks up the operation by this name among the attributed methods of this
            ' class, so the key must name this method. The Begin and Async variants reuse the same
            ' key and must stay in step with it.
            Dim results() As Object = Me.Invoke(ServiceStrings.hly(), New Object() {item})
            ' CType throws InvalidCastException only if element 0 holds something other than an
            ' XmlNode; a Nothing element passes through as Nothing.
            Return CType(results(0),System.Xml.XmlNode)
        End Function


        ''' <summary>
        ''' Same pattern as GetToDosForItem, with key hlx and the single item string as its only
        ''' argument.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/GetTemplatesForItem", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetTemplatesForItem(ByVal item As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke(ServiceStrings.hlx(), New Object() {item})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' The order item, templateId, data must match the parameter order, because Invoke maps the
        ''' values to the method's parameters by position.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/StartWorkflow", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function StartWorkflow(ByVal item As String, ByVal templateId As System.Guid, ByVal data As System.Xml.XmlNode) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke(ServiceStrings.ftz(), New Object() {item, templateId, data})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' intQueryOptions is passed through unchecked, so any value the service rejects comes back
        ''' as a SoapException from Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/AlterToDo", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function AlterToDo(ByVal item As String, ByVal intQueryOptions As Integer, ByVal id As System.Guid, ByVal data As System.Xml.XmlNode) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke(ServiceStrings.hlw(), New Object() {item, intQueryOptions, id, data})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/GetWorkflowDataForItem", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetWorkflowDataForItem(ByVal item As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke(ServiceStrings.hlv(), New Object() {item})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' The claim flag selects the direction within one operation; the same key hlu is sent
        ''' whether claiming or releasing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/ClaimReleaseTask", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ClaimReleaseTask(ByVal item As String, ByVal listItemId As Integer, ByVal id As System.Guid, ByVal claim As Boolean) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke(ServiceStrings.hlu(), New Object() {item, listItemId, id, claim})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Sends the item, the list item id and the task Guid in that order, matching the method's
        ''' parameters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/GetWorkflowTaskData", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetWorkflowTaskData(ByVal item As String, ByVal listItemId As Integer, ByVal taskId As System.Guid) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke(ServiceStrings.jja(), New Object() {item, listItemId, taskId})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
#End Region

#Region "Invoke Asynchronous Methods"

        ''' <summary>
        ''' A delegate cached per client instance. It stays Nothing until the first
        ''' GetToDosForItemAsync call creates it, and later calls reuse it.
        ''' </summary>
        Private GetToDosForItemOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Begin/End pair. The callback runs on the thread that completes the request, not through
        ''' a SynchronizationContext. The matching End method must receive this IAsyncResult to
        ''' obtain the result or the failure.
        ''' </summary>
        Public Function BeginGetToDosForItem(ByVal item As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke(ServiceStrings.hly(), New Object() {item}, callback, asyncState)
        End Function

        Public Function EndGetToDosForItem(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' EndInvoke blocks if the call has not finished, and rethrows any failure from the
            ' request here rather than in the callback.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        ''' <summary>
        ''' Passes Nothing as the user state. The base class keys pending calls by user state, so a
        ''' second overlapping call without a state is rejected with an exception, and
        ''' CancelOperation(Nothing) targets this call.
        ''' </summary>
        Public Overloads Sub GetToDosForItemAsync(ByVal item As String)
            Me.GetToDosForItemAsync(item, Nothing)
        End Sub

        ''' <summary>
        ''' The delegate is created lazily, so one instance serves every call. InvokeAsync posts it
        ''' through the SynchronizationContext current at this call, and passes it an
        ''' InvokeCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub GetToDosForItemAsync(ByVal item As String, ByVal userState As Object)
            If (Me.GetToDosForItemOperationCompleted Is Nothing) Then
                Me.GetToDosForItemOperationCompleted = AddressOf Me.OnGetToDosForItemOperationCompleted
            End If
            Me.InvokeAsync(ServiceStrings.hly(), New Object() {item}, Me.GetToDosForItemOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Unwraps the posted argument and re-raises it as the public event. When no handler is
        ''' attached, the result and any error are dropped without being observed.
        ''' </summary>
        Private Sub OnGetToDosForItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetToDosCompletedEvent) Is Nothing) Then
                ' The cast and the new argument object are only built when the event's hidden
                ' backing field shows a handler is attached.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetToDosCompleted(Me, New BodyNodeResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Same lazy-callback pattern as for GetToDosForItem; this field is shared by every
        ''' GetTemplatesForItemAsync call on the instance.
        ''' </summary>
        Private GetTemplatesForItemOperationCompleted As System.Threading.SendOrPostCallback

        Public Function BeginGetTemplatesForItem(ByVal item As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke(ServiceStrings.hlx(), New Object() {item}, callback, asyncState)
        End Function

        Public Function EndGetTemplatesForItem(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub GetTemplatesForItemAsync(ByVal item As String)
            Me.GetTemplatesForItemAsync(item, Nothing)
        End Sub

        Public Overloads Sub GetTemplatesForItemAsync(ByVal item As String, ByVal userState As Object)
            If (Me.GetTemplatesForItemOperationCompleted Is Nothing) Then
                Me.GetTemplatesForItemOperationCompleted = AddressOf Me.OnGetTemplatesForItemOperationCompleted
            End If
            Me.InvokeAsync(ServiceStrings.hlx(), New Object() {item}, Me.GetTemplatesForItemOperationCompleted, userState)
        End Sub

        Private Sub OnGetTemplatesForItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTemplatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTemplatesCompleted(Me, New HeaderNodeResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        Private StartWorkflowOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Sends the same three values as StartWorkflow in the same order. Only the completion path
        ''' differs: callback plus EndStartWorkflow instead of a blocking return.
        ''' </summary>
        Public Function BeginStartWorkflow(ByVal item As String, ByVal templateId As System.Guid, ByVal data As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke(ServiceStrings.ftz(), New Object() {item, templateId, data}, callback, asyncState)
        End Function

        Public Function EndStartWorkflow(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub StartWorkflowAsync(ByVal item As String, ByVal templateId As System.Guid, ByVal data As System.Xml.XmlNode)
            Me.StartWorkflowAsync(item, templateId, data, Nothing)
        End Sub

        ''' <summary>
        ''' The userState passed here is also the key that CancelOperation uses to cancel this
        ''' particular call.
        ''' </summary>
        Public Overloads Sub StartWorkflowAsync(ByVal item As String, ByVal templateId As System.Guid, ByVal data As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.StartWorkflowOperationCompleted Is Nothing) Then
                Me.StartWorkflowOperationCompleted = AddressOf Me.OnStartWorkflowOperationCompleted
            End If
            Me.InvokeAsync(ServiceStrings.ftz(), New Object() {item, templateId, data}, Me.StartWorkflowOperationCompleted, userState)
        End Sub

        Private Sub OnStartWorkflowOperationCompleted(ByVal arg As Object)
            If (Not (Me.StartWorkflowCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent StartWorkflowCompleted(Me, New FooterNodeResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        Private AlterToDoOperationCompleted As System.Threading.SendOrPostCallback

        Public Function BeginAlterToDo(ByVal item As String, ByVal intQueryOptions As Integer, ByVal id As System.Guid, ByVal data As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke(ServiceStrings.hlw(), New Object() {item, intQueryOptions, id, data}, callback, asyncState)
        End Function

        Public Function EndAlterToDo(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub AlterToDoAsync(ByVal item As String, ByVal intQueryOptions As Integer, ByVal id As System.Guid, ByVal data As System.Xml.XmlNode)
            Me.AlterToDoAsync(item, intQueryOptions, id, data, Nothing)
        End Sub

        ''' <summary>
        ''' All four service values go into one array in parameter order; userState stays outside
        ''' the array and only travels to the completion event.
        ''' </summary>
        Public Overloads Sub AlterToDoAsync(ByVal item As String, ByVal intQueryOptions As Integer, ByVal id As System.Guid, ByVal data As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.AlterToDoOperationCompleted Is Nothing) Then
                Me.AlterToDoOperationCompleted = AddressOf Me.OnAlterToDoOperationCompleted
            End If
            Me.InvokeAsync(ServiceStrings.hlw(), New Object() {item, intQueryOptions, id, data}, Me.AlterToDoOperationCompleted, userState)
        End Sub

        Private Sub OnAlterToDoOperationCompleted(ByVal arg As Object)
            If (Not (Me.AlterToDoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AlterToDoCompleted(Me, New ItemNodeResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        Private GetWorkflowDataForItemOperationCompleted As System.Threading.SendOrPostCallback

        Public Function BeginGetWorkflowDataForItem(ByVal item As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke(ServiceStrings.hlv(), New Object() {item}, callback, asyncState)
        End Function

        Public Function EndGetWorkflowDataForItem(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub GetWorkflowDataForItemAsync(ByVal item As String)
            Me.GetWorkflowDataForItemAsync(item, Nothing)
        End Sub

        Public Overloads Sub GetWorkflowDataForItemAsync(ByVal item As String, ByVal userState As Object)
            If (Me.GetWorkflowDataForItemOperationCompleted Is Nothing) Then
                Me.GetWorkflowDataForItemOperationCompleted = AddressOf Me.OnGetWorkflowDataForItemOperationCompleted
            End If
            Me.InvokeAsync(ServiceStrings.hlv(), New Object() {item}, Me.GetWorkflowDataForItemOperationCompleted, userState)
        End Sub

        Private Sub OnGetWorkflowDataForItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWorkflowDataForItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWorkflowDataForItemCompleted(Me, New ListNodeResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Shared by every ClaimReleaseTaskAsync call on this instance, whether claiming or
        ''' releasing.
        ''' </summary>
        Private ClaimReleaseTaskOperationCompleted As System.Threading.SendOrPostCallback

        Public Function BeginClaimReleaseTask(ByVal item As String, ByVal listItemId As Integer, ByVal id As System.Guid, ByVal claim As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke(ServiceStrings.hlu(), New Object() {item, listItemId, id, claim}, callback, asyncState)
        End Function

        Public Function EndClaimReleaseTask(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub ClaimReleaseTaskAsync(ByVal item As String, ByVal listItemId As Integer, ByVal id As System.Guid, ByVal claim As Boolean)
            Me.ClaimReleaseTaskAsync(item, listItemId, id, claim, Nothing)
        End Sub

        ''' <summary>
        ''' Claim and release calls share one callback and one event, so a handler that must tell
        ''' them apart has to use the userState.
        ''' </summary>
        Public Overloads Sub ClaimReleaseTaskAsync(ByVal item As String, ByVal listItemId As Integer, ByVal id As System.Guid, ByVal claim As Boolean, ByVal userState As Object)
            If (Me.ClaimReleaseTaskOperationCompleted Is Nothing) Then
                Me.ClaimReleaseTaskOperationCompleted = AddressOf Me.OnClaimReleaseTaskOperationCompleted
            End If
            Me.InvokeAsync(ServiceStrings.hlu(), New Object() {item, listItemId, id, claim}, Me.ClaimReleaseTaskOperationCompleted, userState)
        End Sub

        Private Sub OnClaimReleaseTaskOperationCompleted(ByVal arg As Object)
            If (Not (Me.ClaimReleaseTaskCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ClaimReleaseTaskCompleted(Me, New TableNodeResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Last of the per-operation callback fields; it follows the same lazy creation as the
        ''' others.
        ''' </summary>
        Private GetWorkflowTaskDataOperationCompleted As System.Threading.SendOrPostCallback

        Public Function BeginGetWorkflowTaskData(ByVal item As String, ByVal listItemId As Integer, ByVal taskId As System.Guid, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke(ServiceStrings.jja(), New Object() {item, listItemId, taskId}, callback, asyncState)
        End Function

        Public Function EndGetWorkflowTaskData(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub GetWorkflowTaskDataAsync(ByVal item As String, ByVal listItemId As Integer, ByVal taskId As System.Guid)
            Me.GetWorkflowTaskDataAsync(item, listItemId, taskId, Nothing)
        End Sub

        ''' <summary>
        ''' Like the other Async methods, it returns at once; the result arrives only through
        ''' GetWorkflowTaskDataCompleted.
        ''' </summary>
        Public Overloads Sub GetWorkflowTaskDataAsync(ByVal item As String, ByVal listItemId As Integer, ByVal taskId As System.Guid, ByVal userState As Object)
            If (Me.GetWorkflowTaskDataOperationCompleted Is Nothing) Then
                Me.GetWorkflowTaskDataOperationCompleted = AddressOf Me.OnGetWorkflowTaskDataOperationCompleted
            End If
            Me.InvokeAsync(ServiceStrings.jja(), New Object() {item, listItemId, taskId}, Me.GetWorkflowTaskDataOperationCompleted, userState)
        End Sub

        Private Sub OnGetWorkflowTaskDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWorkflowTaskDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWorkflowTaskDataCompleted(Me, New CellNodeResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Cancels the pending Async call that was started with this same userState. The completion
        ''' callback is still posted, with Cancelled set. A userState with no pending call has no
        ''' effect, and Begin/End calls are not tracked here.
        ''' </summary>
        Public Sub CancelOperation(ByVal userState As Object)
            Me.CancelAsync(userState)
        End Sub
#End Region

#Region " Checks if the File System URL is Local or Not. "
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing short-circuits to False before it reaches New Uri, which would otherwise
            ' throw ArgumentNullException.
            If ((url Is Nothing) _
            OrElse (url Is [String].Empty)) Then
                Return false
            End If
            ' A relative or malformed URL throws UriFormatException here. The method does not
            ' catch it, so the exception propagates to the constructor or the ServiceUrl setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024) _
                        AndAlso (String.Compare(wsUri.Host, ServiceStrings.Ώ(), _
                        System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return True
            End If
            Return False
        End Function
#End Region
    End Class

End Namespace

'*************************************************************************************************************************************
' For System Service Model Classes
'*************************************************************************************************************************************

Namespace LicenseVerification

#Region " System.ServiceModel Proxy Client Classes "
    ''' <summary>
    ''' WCF client for the license verification contract. ClientBase builds the channel from the
    ''' chosen endpoint, and both operations forward straight to it. The parameterless constructor
    ''' reads the endpoint for IVerificationService from configuration, and fails if there is none
    ''' or more than one for that contract.
    ''' </summary>
    <Diagnostics.DebuggerStepThrough(), CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class LicenseVerificationClient
        Inherits ServiceModel.ClientBase(Of IVerificationService)
        Implements IVerificationService

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Selects a named client endpoint from configuration; the name must match an entry whose
        ''' contract is IVerificationService.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Keeps the binding and behaviors of the named configuration entry but replaces its
        ''' address with remoteAddress.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Uses no configuration; the caller supplies both the binding and the address.
        ''' </summary>
        Public Sub New(ByVal binding As ServiceModel.Channels.Binding, ByVal remoteAddress As ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Sends the request message as given and returns the response. A communication failure
        ''' surfaces as an exception and can leave the channel faulted, after which this instance
        ''' cannot make further calls.
        ''' </summary>
        Public Function VerifyEntitlementToken(ByVal request As Pelvera.SharePoint.Remoting.LicenseVerificationService.VerifyEntitlementTokenRequest) As Pelvera.SharePoint.Remoting.LicenseVerificationService.VerifyEntitlementTokenResponse Implements IVerificationService.VerifyEntitlementToken
            Return MyBase.Channel.VerifyEntitlementToken(request)
        End Function

        ''' <summary>
        ''' Takes the raw token string instead of a request message; the shape of the call on the
        ''' wire is defined on IVerificationService.
        ''' </summary>
        Public Function VerifyEntitlementTokenRest(ByVal token As String) As Pelvera.SharePoint.Remoting.LicenseVerificationService.VerifyEntitlementTokenResponse Implements IVerificationService.VerifyEntitlementTokenRest
            Return MyBase.Channel.VerifyEntitlementTokenRest(token)
        End Function
    End Class
#End Region


End Namespace

#Region " System.Web.Services Classes "

Namespace FormServicesProxies

    ''' <summary>
    ''' Carries the outcome of one asynchronous call. The base class holds the error, the cancel
    ''' flag and the user state, while results keeps the raw object array, whose element 0 is the
    ''' return value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class MessagesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Stored as passed to the constructor, without copying; it can be Nothing when Error is
        ''' set, which is why the getter checks first.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Messages() As Pelvera.SharePoint.Remoting.FormServiceManagement.MessagesResponse
            Get
                ' RaiseExceptionIfNecessary throws TargetInvocationException wrapping Error when a
                ' failure was recorded, and InvalidOperationException when Cancelled is True.
                ' Element 0 is therefore only read after a successful call.
                Me.RaiseExceptionIfNecessary
                ' CType throws InvalidCastException if element 0 holds another type; a Nothing
                ' element is returned as Nothing.
                Return CType(Me.results(0),Pelvera.SharePoint.Remoting.FormServiceManagement.MessagesResponse)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same shape as MessagesCompletedEventArgs, but typed for a DesignCheckerInformation result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class DesignCheckerCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property DesignCheckerInformation() As Pelvera.SharePoint.Remoting.FormServiceManagement.DesignCheckerInformation
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Pelvera.SharePoint.Remoting.FormServiceManagement.DesignCheckerInformation)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Behaves the same as DesignCheckerCompletedEventArgs: both expose element 0 as
    ''' DesignCheckerInformation through a property of the same name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class DesignCheckerInformationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property DesignCheckerInformation() As Pelvera.SharePoint.Remoting.FormServiceManagement.DesignCheckerInformation
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Pelvera.SharePoint.Remoting.FormServiceManagement.DesignCheckerInformation)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Exposes element 0 as a String. Reading StringResult after a failed or cancelled call throws
    ''' instead of returning Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class StringResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property StringResult() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Exposes element 0 as UserSolutionActivationStatus after the usual error and cancel check.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class UserSolutionActivationStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property ActivationStatus() As Pelvera.SharePoint.Remoting.FormServiceManagement.UserSolutionActivationStatus
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Pelvera.SharePoint.Remoting.FormServiceManagement.UserSolutionActivationStatus)
            End Get
        End Property
    End Class
End Namespace

Namespace FormsSoapProxies

    ''' <summary>
    ''' Wraps an XmlNode result. XmlNodeResultCompletedEventArgs behaves the same, so either can
    ''' carry an operation whose result is an XmlNode.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class XmlNodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Returns the node object held in the array; no copy is made, so changes to it are seen by
        ''' every holder of these arguments.
        ''' </summary>
        Public ReadOnly Property XmlNodeResult() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same behavior as XmlNodeCompletedEventArgs, including the error check before element 0 is
    ''' read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class XmlNodeResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property XmlNodeResult() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
End Namespace

Namespace ServiceResults


    ''' <summary>
    ''' The four StringResult classes in ServiceResults behave the same: each returns element 0 as a
    ''' String after RaiseExceptionIfNecessary.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class StringResultOneCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' A Friend constructor, so only code in this assembly creates these arguments; handlers
        ''' can only read them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property StringResult() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same as StringResultOneCompletedEventArgs; a failed call throws from StringResult rather
    ''' than returning Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class StringResultTwoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property StringResult() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same as the other StringResult classes; a cancelled call makes the getter throw
    ''' InvalidOperationException.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class StringResultThreeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property StringResult() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Last of the four. Like the others, it keeps the constructor's array by reference and reads
    ''' only element 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class StringResultFourCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property StringResult() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace

#End Region
