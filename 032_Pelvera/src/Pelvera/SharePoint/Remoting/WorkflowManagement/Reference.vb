' Wraps the workflow SOAP service with calls to list an item's to-dos and templates, start a
' workflow, alter or claim/release a task, and read workflow and task data. Each operation comes
' in three forms that share one SOAP path: a blocking call, a Begin/End pair and an event-based
' Async call. Every outgoing request passes through GetWebRequest, which adds a header whose value
' depends on the flag set through IHttpWebRequestConfiguration. The constructor, Url and
' UseDefaultCredentials share a flag so that default credentials switched on automatically for a
' matching host are switched off again when the endpoint moves elsewhere.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.WorkflowManagement
    
    ''' <summary>
    ''' The binding namespace on this class and on each method attribute must match the service's
    ''' own SOAP namespace and actions, or the server will not recognise the requests.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WorkflowSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/workflow/")>  _
    Public Class Workflow
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration
        
        ''' <summary>
        ''' Read on every request in GetWebRequest; it stays False until the write-only property is
        ''' set, so new instances send the dyh value.
        ''' </summary>
        Private _includeFormsAuthAcceptedHeader As Boolean
        
        ''' <summary>
        ''' Completion delegates, one per operation, created on first use by the matching Async
        ''' method and reused for every later call of that operation.
        ''' </summary>
        Private GetToDosForItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTemplatesForItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private StartWorkflowOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AlterToDoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetWorkflowDataForItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ClaimReleaseTaskOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetWorkflowTaskDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True when the caller assigned UseDefaultCredentials, False when only the constructor
        ''' turned it on; the Url setter undoes default credentials only in the False case.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Raised on the thread of the synchronization context captured when the Async call began;
        ''' the handler gets the XmlNode result, or the error or cancellation.
        ''' </summary>
        Public Event GetToDosForItemCompleted As GetToDosForItemCompletedEventHandler
        
        Public Event GetTemplatesForItemCompleted As GetTemplatesForItemCompletedEventHandler
        
        Public Event StartWorkflowCompleted As StartWorkflowCompletedEventHandler
        
        Public Event AlterToDoCompleted As AlterToDoCompletedEventHandler
        
        Public Event GetWorkflowDataForItemCompleted As GetWorkflowDataForItemCompletedEventHandler
        
        Public Event ClaimReleaseTaskCompleted As ClaimReleaseTaskCompletedEventHandler
        
        Public Event GetWorkflowTaskDataCompleted As GetWorkflowTaskDataCompletedEventHandler
        
        ''' <summary>
        ''' Every SOAP call made by this class, in all three forms, gets its request from here, so
        ''' the header is present on each one.
        ''' </summary>
        Protected Overrides Function GetWebRequest(ByVal uri As Uri) As System.Net.WebRequest
            Dim request As System.Net.WebRequest = Nothing
            Try
                ' If the base call throws, request is still Nothing, and the catch block below
                ' rethrows instead of returning nothing.
                request = MyBase.GetWebRequest(uri)
                ' Only one header is ever added under the dyf key: it gets the dyg value when the
                ' flag is True and the dyh value otherwise.
                If _includeFormsAuthAcceptedHeader = True Then
                    request.Headers.Add(SharePointDefinition.ResourceStrings.dyf(), SharePointDefinition.ResourceStrings.dyg())
                Else
                    request.Headers.Add(SharePointDefinition.ResourceStrings.dyf(), SharePointDefinition.ResourceStrings.dyh())
                End If
            Catch ex As Exception
                ' The exception text is logged, and the caller is only told of the failure when
                ' there is no request to hand back.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.iea(), SharePointDefinition.ResourceStrings.dyi(), SharePointDefinition.ResourceStrings.dyj() & ex.Message)
                ' A request that already exists is returned even if adding the header failed, so
                ' that call goes out without the header instead of failing.
                If request Is Nothing Then Throw
            End Try
            Return request
        End Function
        
        ''' <summary>
        ''' Write-only because the flag is only consumed inside GetWebRequest; a change applies to
        ''' requests created after it, not to calls already in flight.
        ''' </summary>
        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration.IncludeFormsAuthAcceptedHeader
            Set(ByVal value As Boolean)
                _includeFormsAuthAcceptedHeader = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order matters here: Url is set first so the host check below sees the configured
        ''' endpoint.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Goes through the shadowed Url setter; MyBase.Url is still Nothing at this point, so
            ' the host check inside it returns False and credentials are left alone.
            Me.Url = My.MySettings.Default.Pelvera_SharePoint_Remoting_WorkflowManagement_Workflow
            ' A matching host is one of the dzr value with a port of 1024 or above; only then are
            ' the caller's default credentials sent without being asked for.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must come after the line above, because the shadowed UseDefaultCredentials
                ' setter marks the value as explicit; resetting it here records that the
                ' constructor, not the caller, chose it.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other endpoint the current credential setting is treated as the caller's
                ' choice, so later Url changes never alter it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that a change of endpoint can revoke credentials that were
        ''' turned on automatically.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three must hold: the old URL is a matching host, credentials were not set by
                ' the caller, and the new URL is not a matching host. For example, moving from the
                ' dzr host on port 8080 to another host clears default credentials, while moving
                ' between two matching hosts keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes MyBase directly, not the shadowed property, so the explicit flag
                    ' stays False and a later move back does not count as a caller's choice.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property only to record that the caller made the choice, which stops
        ''' the Url setter from overriding it.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Once True this flag is never reset outside the constructor, so any assignment
                ' here, even of the same value, locks in the setting for later Url changes.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Document/literal wrapped style: the arguments become child elements of a GetToDosForItem
        ''' element, and the reply wraps one result element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/GetToDosForItem", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetToDosForItem(ByVal item As String) As System.Xml.XmlNode
            ' Invoke blocks until the response arrives; a SOAP fault from the server surfaces as
            ' an exception here rather than as a result.
            Dim results() As Object = Me.Invoke("GetToDosForItem", New Object() {item})
            ' The single return element comes back as the first array entry and is handed over as
            ' raw XML; no schema is applied to it.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Starts the same request without blocking; the returned IAsyncResult must later be passed
        ''' to EndGetToDosForItem to collect the XmlNode or the error.
        ''' </summary>
        Public Function BeginGetToDosForItem(ByVal item As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetToDosForItem", New Object() {item}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' EndInvoke waits if the call has not finished yet and rethrows any failure of the request
        ''' at this point.
        ''' </summary>
        Public Function EndGetToDosForItem(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub GetToDosForItemAsync(ByVal item As String)
            Me.GetToDosForItemAsync(item, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState travels with the call and comes back in the event args, and it is the key
        ''' CancelAsync uses to find this call.
        ''' </summary>
        Public Overloads Sub GetToDosForItemAsync(ByVal item As String, ByVal userState As Object)
            ' Creating the delegate lazily means each operation allocates its callback once per
            ' instance instead of once per call.
            If (Me.GetToDosForItemOperationCompleted Is Nothing) Then
                Me.GetToDosForItemOperationCompleted = AddressOf Me.OnGetToDosForItemOperationCompleted
            End If
            Me.InvokeAsync("GetToDosForItem", New Object() {item}, Me.GetToDosForItemOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the request finishes; arg is the InvokeCompletedEventArgs built by the base
        ''' class, holding results, error, cancellation and userState.
        ''' </summary>
        Private Sub OnGetToDosForItemOperationCompleted(ByVal arg As Object)
            ' With no handler attached the result is dropped silently, so a caller of the Async
            ' form must subscribe before starting the call.
            If (Not (Me.GetToDosForItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetToDosForItemCompleted(Me, New GetToDosForItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same wrapped document/literal layout as GetToDosForItem, using the GetTemplatesForItem
        ''' action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/GetTemplatesForItem", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTemplatesForItem(ByVal item As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetTemplatesForItem", New Object() {item})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetTemplatesForItem(ByVal item As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetTemplatesForItem", New Object() {item}, callback, asyncState)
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
            Me.InvokeAsync("GetTemplatesForItem", New Object() {item}, Me.GetTemplatesForItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetTemplatesForItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTemplatesForItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTemplatesForItemCompleted(Me, New GetTemplatesForItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Three parameters go into the wrapped request: the item string, the template Guid and a
        ''' caller-built XmlNode sent as it is.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/StartWorkflow", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function StartWorkflow(ByVal item As String, ByVal templateId As System.Guid, ByVal workflowParameters As System.Xml.XmlNode) As System.Xml.XmlNode
            ' The array order must match the parameter order in the service's message; swapping
            ' entries would send values under the wrong element names.
            Dim results() As Object = Me.Invoke("StartWorkflow", New Object() {item, templateId, workflowParameters})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginStartWorkflow(ByVal item As String, ByVal templateId As System.Guid, ByVal workflowParameters As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("StartWorkflow", New Object() {item, templateId, workflowParameters}, callback, asyncState)
        End Function
        
        Public Function EndStartWorkflow(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub StartWorkflowAsync(ByVal item As String, ByVal templateId As System.Guid, ByVal workflowParameters As System.Xml.XmlNode)
            Me.StartWorkflowAsync(item, templateId, workflowParameters, Nothing)
        End Sub
        
        Public Overloads Sub StartWorkflowAsync(ByVal item As String, ByVal templateId As System.Guid, ByVal workflowParameters As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.StartWorkflowOperationCompleted Is Nothing) Then
                Me.StartWorkflowOperationCompleted = AddressOf Me.OnStartWorkflowOperationCompleted
            End If
            Me.InvokeAsync("StartWorkflow", New Object() {item, templateId, workflowParameters}, Me.StartWorkflowOperationCompleted, userState)
        End Sub
        
        Private Sub OnStartWorkflowOperationCompleted(ByVal arg As Object)
            If (Not (Me.StartWorkflowCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent StartWorkflowCompleted(Me, New StartWorkflowCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Identifies the task by its integer id plus the Guid of the list holding it, and sends
        ''' the change as the taskData XmlNode.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/AlterToDo", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AlterToDo(ByVal item As String, ByVal todoId As Integer, ByVal todoListId As System.Guid, ByVal taskData As System.Xml.XmlNode) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("AlterToDo", New Object() {item, todoId, todoListId, taskData})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginAlterToDo(ByVal item As String, ByVal todoId As Integer, ByVal todoListId As System.Guid, ByVal taskData As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("AlterToDo", New Object() {item, todoId, todoListId, taskData}, callback, asyncState)
        End Function
        
        Public Function EndAlterToDo(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub AlterToDoAsync(ByVal item As String, ByVal todoId As Integer, ByVal todoListId As System.Guid, ByVal taskData As System.Xml.XmlNode)
            Me.AlterToDoAsync(item, todoId, todoListId, taskData, Nothing)
        End Sub
        
        Public Overloads Sub AlterToDoAsync(ByVal item As String, ByVal todoId As Integer, ByVal todoListId As System.Guid, ByVal taskData As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.AlterToDoOperationCompleted Is Nothing) Then
                Me.AlterToDoOperationCompleted = AddressOf Me.OnAlterToDoOperationCompleted
            End If
            Me.InvokeAsync("AlterToDo", New Object() {item, todoId, todoListId, taskData}, Me.AlterToDoOperationCompleted, userState)
        End Sub
        
        Private Sub OnAlterToDoOperationCompleted(ByVal arg As Object)
            If (Not (Me.AlterToDoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AlterToDoCompleted(Me, New AlterToDoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' One-argument request like GetToDosForItem, using the GetWorkflowDataForItem action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/GetWorkflowDataForItem", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWorkflowDataForItem(ByVal item As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetWorkflowDataForItem", New Object() {item})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetWorkflowDataForItem(ByVal item As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetWorkflowDataForItem", New Object() {item}, callback, asyncState)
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
            Me.InvokeAsync("GetWorkflowDataForItem", New Object() {item}, Me.GetWorkflowDataForItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWorkflowDataForItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWorkflowDataForItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWorkflowDataForItemCompleted(Me, New GetWorkflowDataForItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' fClaim is sent as a plain boolean element; the same operation serves both directions,
        ''' chosen by this value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/ClaimReleaseTask", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ClaimReleaseTask(ByVal item As String, ByVal taskId As Integer, ByVal listId As System.Guid, ByVal fClaim As Boolean) As System.Xml.XmlNode
            ' Arguments in message order: item, taskId, listId, fClaim.
            Dim results() As Object = Me.Invoke("ClaimReleaseTask", New Object() {item, taskId, listId, fClaim})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginClaimReleaseTask(ByVal item As String, ByVal taskId As Integer, ByVal listId As System.Guid, ByVal fClaim As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ClaimReleaseTask", New Object() {item, taskId, listId, fClaim}, callback, asyncState)
        End Function
        
        Public Function EndClaimReleaseTask(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub ClaimReleaseTaskAsync(ByVal item As String, ByVal taskId As Integer, ByVal listId As System.Guid, ByVal fClaim As Boolean)
            Me.ClaimReleaseTaskAsync(item, taskId, listId, fClaim, Nothing)
        End Sub
        
        Public Overloads Sub ClaimReleaseTaskAsync(ByVal item As String, ByVal taskId As Integer, ByVal listId As System.Guid, ByVal fClaim As Boolean, ByVal userState As Object)
            If (Me.ClaimReleaseTaskOperationCompleted Is Nothing) Then
                Me.ClaimReleaseTaskOperationCompleted = AddressOf Me.OnClaimReleaseTaskOperationCompleted
            End If
            Me.InvokeAsync("ClaimReleaseTask", New Object() {item, taskId, listId, fClaim}, Me.ClaimReleaseTaskOperationCompleted, userState)
        End Sub
        
        Private Sub OnClaimReleaseTaskOperationCompleted(ByVal arg As Object)
            If (Not (Me.ClaimReleaseTaskCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ClaimReleaseTaskCompleted(Me, New ClaimReleaseTaskCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Looks up a single task by its id and the Guid of its list, both sent together with the
        ''' item string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/GetWorkflowTaskData", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWorkflowTaskData(ByVal item As String, ByVal taskId As Integer, ByVal listId As System.Guid) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetWorkflowTaskData", New Object() {item, taskId, listId})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetWorkflowTaskData(ByVal item As String, ByVal taskId As Integer, ByVal listId As System.Guid, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetWorkflowTaskData", New Object() {item, taskId, listId}, callback, asyncState)
        End Function
        
        Public Function EndGetWorkflowTaskData(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub GetWorkflowTaskDataAsync(ByVal item As String, ByVal taskId As Integer, ByVal listId As System.Guid)
            Me.GetWorkflowTaskDataAsync(item, taskId, listId, Nothing)
        End Sub
        
        Public Overloads Sub GetWorkflowTaskDataAsync(ByVal item As String, ByVal taskId As Integer, ByVal listId As System.Guid, ByVal userState As Object)
            If (Me.GetWorkflowTaskDataOperationCompleted Is Nothing) Then
                Me.GetWorkflowTaskDataOperationCompleted = AddressOf Me.OnGetWorkflowTaskDataOperationCompleted
            End If
            Me.InvokeAsync("GetWorkflowTaskData", New Object() {item, taskId, listId}, Me.GetWorkflowTaskDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWorkflowTaskDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWorkflowTaskDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWorkflowTaskDataCompleted(Me, New GetWorkflowTaskDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels a pending Async call started with the same userState; its completed event then
        ''' reports Cancelled instead of a result.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether default credentials are turned on automatically: True only for an
        ''' absolute URL whose host is the dzr value, compared ignoring case, on a port of 1024 or
        ''' above.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or empty counts as not matching, which also lets the Url setter run before
            ' any endpoint is configured.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw, so the constructor and
            ' the Url setter both need an absolute URL.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' For example, the dzr host on port 8080 returns True, while the same host on port 80,
            ' or with no port on http (defaulting to 80), returns False.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, SharePointDefinition.ResourceStrings.dzr(), System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace

' Repeat of Schema.RoleInfoDescriptor (Schema/ListSchema.vb), kept out of the build.
#If False Then
Namespace Pelvera.SharePoint.Remoting.Schema
    
    ''' <summary>
    ''' Serialisable holder for a list of XRole entries that XML serialisation reads from and writes
    ''' to the GetRoleInfo element.
    ''' </summary>
    <Serializable()>  _
    Friend Class RoleInfoDescriptor
        
        ''' <summary>
        ''' Each list entry is written as a Role element inside a GetRoleInfo wrapper element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Role"),  _
         System.Xml.Serialization.XmlArrayAttribute("GetRoleInfo")>  _
        Public RoleInfo As System.Collections.Generic.List(Of XRole)
        
        ''' <summary>
        ''' XmlSerializer needs a public parameterless constructor; starting with an empty list
        ''' means RoleInfo is not Nothing on a new instance and deserialised roles are added to it.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.RoleInfo = New System.Collections.Generic.List(Of XRole)
        End Sub
    End Class
    
End Namespace
#End If
