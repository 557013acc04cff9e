' Wraps six remote SOAP operations of a forms service in a SoapHttpClientProtocol subclass. Each
' operation is offered three ways: a blocking call, a Begin/End pair, and an event-based Async
' call. Every request passes through GetWebRequest, which adds one header whose value depends on
' the write-only IncludeFormsAuthAcceptedHeader flag, so that flag must be set before a call
' starts. The event-based path lazily creates one SendOrPostCallback per operation and hands it to
' InvokeAsync; that callback wraps the base InvokeCompletedEventArgs in an operation-specific args
' object and raises the matching event. The constructor, ServiceUrl, DefaultCredentialsEnabled and
' the useDefaultCredentialsSetExplicitly flag together decide whether default credentials stay on
' when the URL moves away from a local high-numbered port.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.FormServiceManagement

Namespace FormServicesProxies
    
    ''' <summary>
    ''' The binding name and namespace declared here are what the base protocol uses when it builds
    ''' each SOAP envelope. DebuggerStepThrough makes the debugger step over this class's members
    ''' rather than into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="FormsServicesWebServiceSoap", [Namespace]:="http://schemas.microsoft.com/office/infopath/2007/formsServices"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FormServicesClient
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements IFormsServiceContract
        
        ''' <summary>
        ''' Read once per request inside GetWebRequest. When True the header value is Comn.XMLValue,
        ''' otherwise Comn.JSONValue. It starts as False, so requests carry Comn.JSONValue until the
        ''' property is set.
        ''' </summary>
        Private includeFormsAuthAcceptedHeaderField As Boolean
        
        ''' <summary>
        ''' Each of these callback fields stays Nothing until the first event-based call of its
        ''' operation. From then on the same delegate is reused for every later call on this
        ''' instance.
        ''' </summary>
        Private BrowserEnableUserFormTemplateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DesignCheckFormTemplateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetFormsForListItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetListFormLocationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetSchemaChangesForListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUserCodeDeploymentDependenciesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while the constructor's automatic choice of default credentials for a local
        ''' URL stands. Any assignment through DefaultCredentialsEnabled, or a constructor URL that
        ''' is not local, makes it True, and ServiceUrl then leaves UseDefaultCredentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

#Region "CUSTOM CODE - ADDING HEADER FOR WEBSERVICES"
        ''' <summary>
        ''' The base protocol calls this for every outgoing request, whether it is blocking,
        ''' Begin/End or event-based. The header added here therefore reaches all six operations.
        ''' </summary>
        Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            Dim request As System.Net.WebRequest = Nothing
            Try
                request = MyBase.GetWebRequest(uri)
                ' The flag is read at request time, not at construction, so changing
                ' IncludeFormsAuthAcceptedHeader affects every request created after the change.
                If includeFormsAuthAcceptedHeaderField Then
                    request.Headers.Add(Comn.SoapHeader, Comn.XMLValue)
                Else
                    request.Headers.Add(Comn.SoapHeader, Comn.JSONValue)
                End If
            Catch ex As Exception
                ' Any exception here is logged. If the base call itself failed, the exception is
                ' rethrown.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Comn.FormsServicesWebServiceSoapOperationIdList.BrowserEnableUserFormTemplate, _
                                                                                            Comn.ExceptionLogMessageType, _
                                                                                            Comn.ExceptionLogMessage + ex.Message)
                ' A failure inside the base call leaves request as Nothing and is rethrown after
                ' logging. A failure while adding the header is logged and swallowed, so the
                ' request is still returned and sent without that header.
                If request Is Nothing Then
                    Throw
                End If
            End Try
            Return request
        End Function

        ''' <summary>
        ''' There is no getter; the stored value is consumed only by GetWebRequest when the next
        ''' request is built.
        ''' </summary>
        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean
            Set(value As Boolean)
                includeFormsAuthAcceptedHeaderField = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Takes the endpoint from application settings. If that URL names host Comn.LocalHost
        ''' (case-insensitive) on port 1024 or above, default credentials are switched on and the
        ''' choice is marked as automatic. Any other URL is marked explicit, leaving
        ''' UseDefaultCredentials at the base default, so later ServiceUrl changes never touch it.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' Assigning through ServiceUrl rather than MyBase.Url sends the setting value through
            ' the credential check in the setter.
            Me.ServiceUrl = Global.My.MySettings.Default.Pelvera_SharePoint_Remoting_FormServiceManagement_FormsServicesWebService
            If (Me.IsLocalFileSystemWebService(Me.ServiceUrl) = true) Then
                Me.DefaultCredentialsEnabled = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Url and ServiceUrl share one storage. Only the ServiceUrl setter applies the rule that
        ''' drops automatically enabled credentials.
        ''' </summary>
        Public Property ServiceUrl() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' The old URL is tested before it is overwritten. Example: the constructor enabled
                ' credentials for a local port-8080 URL, and the new value is on another host; all
                ' three conditions hold, so UseDefaultCredentials becomes False. Moving from one
                ' local URL to another keeps it True. A non-empty value that is not an absolute
                ' URI makes IsLocalFileSystemWebService throw before Url changes.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Setting this, even to the value it already has, marks the choice as explicit. From then
        ''' on the ServiceUrl setter never resets UseDefaultCredentials.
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
        ''' These events are raised only for calls started through the ...Async methods. Blocking
        ''' and Begin/End calls deliver their results directly and raise nothing.
        ''' </summary>
        Public Event MessagesCompleted As VersionResultEventHandler
        
        Public Event DesignCheckCompleted As LicenseResultEventHandler
        
        Public Event SetFormsCompleted As AnswerResultEventHandler
        
        Public Event ListFormLocationCompleted As StatusResultEventHandler
        
        Public Event SetSchemaChangesForListCompleted As SetSchemaChangesForListCompletedEventHandler
        
        Public Event UserSolutionCompleted As ProductResultEventHandler
        
        ''' <summary>
        ''' Invoke finds the SOAP metadata by the method name string, and the attribute above names
        ''' the action. Renaming this method without changing the string, or the reverse, breaks the
        ''' call. The single result element is cast to the declared return type; server faults
        ''' surface as exceptions from Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/office/infopath/2007/formsServices/BrowserEnableUserFormTe"& _ 
            "mplate", RequestNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", ResponseNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BrowserEnableUserFormTemplate(ByVal document As String) As MessagesResponse
            ' Arguments are matched to the parameters of this method by position, so the array
            ' order must follow the parameter list.
            Dim results() As Object = Me.Invoke("BrowserEnableUserFormTemplate", New Object() {document})
            Return CType(results(0),MessagesResponse)
        End Function
        
        ''' <summary>
        ''' The returned IAsyncResult must later be passed to EndBrowserEnableUserFormTemplate. That
        ''' End call is where the result is unpacked and where any failure is rethrown; the callback
        ''' itself receives no data.
        ''' </summary>
        Public Function BeginBrowserEnableUserFormTemplate(ByVal document As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("BrowserEnableUserFormTemplate", New Object() {document}, callback, asyncState)
        End Function
        
        Public Function EndBrowserEnableUserFormTemplate(ByVal asyncResult As System.IAsyncResult) As MessagesResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),MessagesResponse)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the state, so the completion event's UserState will be Nothing and
        ''' CancelOperation has no object to match this call by.
        ''' </summary>
        Public Overloads Sub BrowserEnableUserFormTemplateAsync(ByVal document As String)
            Me.BrowserEnableUserFormTemplateAsync(document, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegate is created on the first call and then kept, so repeated calls do not
        ''' allocate a new callback.
        ''' </summary>
        Public Overloads Sub BrowserEnableUserFormTemplateAsync(ByVal document As String, ByVal userState As Object)
            If (Me.BrowserEnableUserFormTemplateOperationCompleted Is Nothing) Then
                Me.BrowserEnableUserFormTemplateOperationCompleted = AddressOf Me.OnBrowserEnableUserFormTemplateOperationCompleted
            End If
            Me.InvokeAsync("BrowserEnableUserFormTemplate", New Object() {document}, Me.BrowserEnableUserFormTemplateOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class calls this with an InvokeCompletedEventArgs once the call finishes, fails
        ''' or is cancelled. If no handler is attached the outcome is dropped, including any error.
        ''' The Results array is passed unopened for the args type to read.
        ''' </summary>
        Private Sub OnBrowserEnableUserFormTemplateOperationCompleted(ByVal arg As Object)
            If (Not (Me.MessagesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MessagesCompleted(Me, New MessagesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' lcid, formName and contentType are sent in this order. The wrapped element and action
        ''' names come from the attribute, and the response is read as DesignCheckerInformation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/office/infopath/2007/formsServices/DesignCheckFormTempla"& _ 
            "te", RequestNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", ResponseNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DesignCheckFormTemplate(ByVal lcid As Integer, ByVal formName As String, ByVal contentType As String) As DesignCheckerInformation
            Dim results() As Object = Me.Invoke("DesignCheckFormTemplate", New Object() {lcid, formName, contentType})
            Return CType(results(0),DesignCheckerInformation)
        End Function
        
        ''' <summary>
        ''' Use EndDesignCheckFormTemplate with the returned handle to get the result or the
        ''' failure.
        ''' </summary>
        Public Function BeginDesignCheckFormTemplate(ByVal lcid As Integer, ByVal formName As String, ByVal contentType As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DesignCheckFormTemplate", New Object() {lcid, formName, contentType}, callback, asyncState)
        End Function
        
        Public Function EndDesignCheckFormTemplate(ByVal asyncResult As System.IAsyncResult) As DesignCheckerInformation
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),DesignCheckerInformation)
        End Function
        
        Public Overloads Sub DesignCheckFormTemplateAsync(ByVal lcid As Integer, ByVal formName As String, ByVal contentType As String)
            Me.DesignCheckFormTemplateAsync(lcid, formName, contentType, Nothing)
        End Sub
        
        ''' <summary>
        ''' As with the other operations, the completion delegate is cached in its own field, so the
        ''' callbacks of different operations never get mixed up.
        ''' </summary>
        Public Overloads Sub DesignCheckFormTemplateAsync(ByVal lcid As Integer, ByVal formName As String, ByVal contentType As String, ByVal userState As Object)
            If (Me.DesignCheckFormTemplateOperationCompleted Is Nothing) Then
                Me.DesignCheckFormTemplateOperationCompleted = AddressOf Me.OnDesignCheckFormTemplateOperationCompleted
            End If
            Me.InvokeAsync("DesignCheckFormTemplate", New Object() {lcid, formName, contentType}, Me.DesignCheckFormTemplateOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Error, Cancelled and UserState are copied from the base args unchanged. Handlers must
        ''' check Error and Cancelled before reading the result from
        ''' DesignCheckerCompletedEventArgs.
        ''' </summary>
        Private Sub OnDesignCheckFormTemplateOperationCompleted(ByVal arg As Object)
            If (Not (Me.DesignCheckCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DesignCheckCompleted(Me, New DesignCheckerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends five positional arguments. The reply is read as the same DesignCheckerInformation
        ''' type that DesignCheckFormTemplate returns.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/office/infopath/2007/formsServices/SetFormsForListItem", RequestNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", ResponseNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetFormsForListItem(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal fields As String, ByVal formName As String) As DesignCheckerInformation
            Dim results() As Object = Me.Invoke("SetFormsForListItem", New Object() {lcid, listGuid, contentTypeId, fields, formName})
            Return CType(results(0),DesignCheckerInformation)
        End Function
        
        ''' <summary>
        ''' The argument array must be identical in order to the blocking form's array, so the
        ''' server sees the same request either way.
        ''' </summary>
        Public Function BeginSetFormsForListItem(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal fields As String, ByVal formName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SetFormsForListItem", New Object() {lcid, listGuid, contentTypeId, fields, formName}, callback, asyncState)
        End Function
        
        Public Function EndSetFormsForListItem(ByVal asyncResult As System.IAsyncResult) As DesignCheckerInformation
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),DesignCheckerInformation)
        End Function
        
        Public Overloads Sub SetFormsForListItemAsync(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal fields As String, ByVal formName As String)
            Me.SetFormsForListItemAsync(lcid, listGuid, contentTypeId, fields, formName, Nothing)
        End Sub
        
        Public Overloads Sub SetFormsForListItemAsync(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal fields As String, ByVal formName As String, ByVal userState As Object)
            If (Me.SetFormsForListItemOperationCompleted Is Nothing) Then
                Me.SetFormsForListItemOperationCompleted = AddressOf Me.OnSetFormsForListItemOperationCompleted
            End If
            Me.InvokeAsync("SetFormsForListItem", New Object() {lcid, listGuid, contentTypeId, fields, formName}, Me.SetFormsForListItemOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raised through SetFormsCompleted using DesignCheckerInformationCompletedEventArgs, a
        ''' different args type from the one the design-check event uses for the same result type.
        ''' </summary>
        Private Sub OnSetFormsForListItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetFormsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetFormsCompleted(Me, New DesignCheckerInformationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns the first result element as a String. The relativePath and forInfoPath flags are
        ''' sent as they are, and any interpretation happens on the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/office/infopath/2007/formsServices/GetListFormLocation", RequestNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", ResponseNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListFormLocation(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal relativePath As Boolean, ByVal forInfoPath As Boolean) As String
            Dim results() As Object = Me.Invoke("GetListFormLocation", New Object() {lcid, listGuid, contentTypeId, relativePath, forInfoPath})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginGetListFormLocation(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal relativePath As Boolean, ByVal forInfoPath As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetListFormLocation", New Object() {lcid, listGuid, contentTypeId, relativePath, forInfoPath}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' A fault raised during the call surfaces here when EndInvoke runs, not in the Begin call.
        ''' </summary>
        Public Function EndGetListFormLocation(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetListFormLocationAsync(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal relativePath As Boolean, ByVal forInfoPath As Boolean)
            Me.GetListFormLocationAsync(lcid, listGuid, contentTypeId, relativePath, forInfoPath, Nothing)
        End Sub
        
        Public Overloads Sub GetListFormLocationAsync(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal relativePath As Boolean, ByVal forInfoPath As Boolean, ByVal userState As Object)
            If (Me.GetListFormLocationOperationCompleted Is Nothing) Then
                Me.GetListFormLocationOperationCompleted = AddressOf Me.OnGetListFormLocationOperationCompleted
            End If
            Me.InvokeAsync("GetListFormLocation", New Object() {lcid, listGuid, contentTypeId, relativePath, forInfoPath}, Me.GetListFormLocationOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Wraps the outcome in StringResultCompletedEventArgs and raises
        ''' ListFormLocationCompleted.
        ''' </summary>
        Private Sub OnGetListFormLocationOperationCompleted(ByVal arg As Object)
            If (Not (Me.ListFormLocationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ListFormLocationCompleted(Me, New StringResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The three XmlNode arguments are written into the request as literal XML fragments, and
        ''' the reply is returned as an XmlNode. Callers must read its structure themselves.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/office/infopath/2007/formsServices/SetSchemaChangesForLis"& _ 
            "t", RequestNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", ResponseNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetSchemaChangesForList(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("SetSchemaChangesForList", New Object() {lcid, listGuid, contentTypeId, newFields, updateFields, deleteFields})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Takes the same six positional arguments as the blocking form, followed by the callback
        ''' and state.
        ''' </summary>
        Public Function BeginSetSchemaChangesForList(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SetSchemaChangesForList", New Object() {lcid, listGuid, contentTypeId, newFields, updateFields, deleteFields}, callback, asyncState)
        End Function
        
        Public Function EndSetSchemaChangesForList(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub SetSchemaChangesForListAsync(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode)
            Me.SetSchemaChangesForListAsync(lcid, listGuid, contentTypeId, newFields, updateFields, deleteFields, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is echoed back in SetSchemaChangesForListCompletedEventArgs, so callers can
        ''' tell concurrent calls apart.
        ''' </summary>
        Public Overloads Sub SetSchemaChangesForListAsync(ByVal lcid As Integer, ByVal listGuid As String, ByVal contentTypeId As String, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.SetSchemaChangesForListOperationCompleted Is Nothing) Then
                Me.SetSchemaChangesForListOperationCompleted = AddressOf Me.OnSetSchemaChangesForListOperationCompleted
            End If
            Me.InvokeAsync("SetSchemaChangesForList", New Object() {lcid, listGuid, contentTypeId, newFields, updateFields, deleteFields}, Me.SetSchemaChangesForListOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetSchemaChangesForListOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetSchemaChangesForListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetSchemaChangesForListCompleted(Me, New SetSchemaChangesForListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a single solution name and casts the reply to UserSolutionActivationStatus.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/office/infopath/2007/formsServices/GetUserCodeDeployment"& _ 
            "Dependencies", RequestNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", ResponseNamespace:="http://schemas.microsoft.com/office/infopath/2007/formsServices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserCodeDeploymentDependencies(ByVal solutionName As String) As UserSolutionActivationStatus
            Dim results() As Object = Me.Invoke("GetUserCodeDeploymentDependencies", New Object() {solutionName})
            Return CType(results(0),UserSolutionActivationStatus)
        End Function
        
        Public Function BeginGetUserCodeDeploymentDependencies(ByVal solutionName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetUserCodeDeploymentDependencies", New Object() {solutionName}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Must receive the IAsyncResult from BeginGetUserCodeDeploymentDependencies on this same
        ''' instance.
        ''' </summary>
        Public Function EndGetUserCodeDeploymentDependencies(ByVal asyncResult As System.IAsyncResult) As UserSolutionActivationStatus
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),UserSolutionActivationStatus)
        End Function
        
        Public Overloads Sub GetUserCodeDeploymentDependenciesAsync(ByVal solutionName As String)
            Me.GetUserCodeDeploymentDependenciesAsync(solutionName, Nothing)
        End Sub
        
        Public Overloads Sub GetUserCodeDeploymentDependenciesAsync(ByVal solutionName As String, ByVal userState As Object)
            If (Me.GetUserCodeDeploymentDependenciesOperationCompleted Is Nothing) Then
                Me.GetUserCodeDeploymentDependenciesOperationCompleted = AddressOf Me.OnGetUserCodeDeploymentDependenciesOperationCompleted
            End If
            Me.InvokeAsync("GetUserCodeDeploymentDependencies", New Object() {solutionName}, Me.GetUserCodeDeploymentDependenciesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises UserSolutionCompleted with UserSolutionActivationStatusCompletedEventArgs built
        ''' from the base completion args.
        ''' </summary>
        Private Sub OnGetUserCodeDeploymentDependenciesOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserSolutionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserSolutionCompleted(Me, New UserSolutionActivationStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base CancelAsync. Only calls started through an ...Async overload with
        ''' this same userState object are affected; blocking and Begin/End calls are not tracked by
        ''' state.
        ''' </summary>
        Public Sub CancelOperation(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats a URL as local when its host equals Comn.LocalHost (ignoring case) and its port
        ''' is 1024 or higher. Nothing gives False without any parsing.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws UriFormatException for a relative or malformed string,
            ' and that exception reaches the constructor or the ServiceUrl setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' With no explicit port, Uri.Port is the scheme default, 80 for http, so such a URL is
            ' never local even on that host. Example: port 8080 on Comn.LocalHost gives True,
            ' while port 443 on the same host gives False.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, Comn.LocalHost, System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
End Namespace
