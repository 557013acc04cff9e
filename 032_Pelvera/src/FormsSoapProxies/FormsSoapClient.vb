' Calls the forms SOAP service's GetFormCollection and GetForm operations through the
' SoapHttpClientProtocol base, each in blocking, Begin/End and event-based forms that return the
' reply as an XmlNode. Each request the base builds goes through GetWebRequest, which adds one
' header whose value the IncludeFormsAuthAcceptedHeader flag chooses. The constructor, ServiceUrl
' and DefaultCredentialsEnabled share useDefaultCredentialsSetExplicitly. Through it, default
' credentials switched on only because the configured URL was local are switched off once the URL
' moves elsewhere. Event-based calls complete through cached callbacks that raise
' FormCollectionCompleted or FormCompleted.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports Pelvera.SharePoint.Remoting

Namespace FormsSoapProxies
    
    ''' <summary>
    ''' This is the proxy for the forms SOAP endpoint, reading form collections and single forms.
    ''' Credential and header handling match the forms services proxy.
    ''' </summary>
    <System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="FormsSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class FormsSoapClient
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements IFormsServiceContract
        
        ''' <summary>
        ''' Holds the last value written through IncludeFormsAuthAcceptedHeader; GetWebRequest reads
        ''' it per request rather than once at construction.
        ''' </summary>
        Private includeFormsAuthAcceptedHeaderField As Boolean
        
        ''' <summary>
        ''' Created on the first GetFormCollectionAsync call and reused afterwards, so every
        ''' event-based call hands InvokeAsync the same delegate.
        ''' </summary>
        Private GetFormCollectionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Same lazily created, shared delegate, used by GetFormAsync.
        ''' </summary>
        Private GetFormOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when the constructor turned default credentials on because the URL was local;
        ''' it becomes True for a remote URL at construction or after any write to
        ''' DefaultCredentialsEnabled, and only the False state lets the ServiceUrl setter reset
        ''' credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

#Region "CUSTOM CODE - ADDING HEADER FOR WEBSERVICES"
        ''' <summary>
        ''' All requests pass through here and get the extra header. If the base call fails, the
        ''' error is logged and rethrown.
        ''' </summary>
        Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            ' Stays Nothing if MyBase.GetWebRequest throws; the Throw below means it is never
            ' returned in that state.
            Dim request As System.Net.WebRequest = Nothing
            Try
                request = MyBase.GetWebRequest(uri)
                ' The header name stays the same. The flag only picks Comn.XMLValue or
                ' Comn.JSONValue.
                If includeFormsAuthAcceptedHeaderField Then
                    request.Headers.Add(Comn.SoapHeader, Comn.XMLValue)
                Else
                    request.Headers.Add(Comn.SoapHeader, Comn.JSONValue)
                End If

            Catch ex As Exception
                ' Failures from the base call and from adding the header both arrive here and are
                ' logged under the GetFormCollection operation id, with the exception message
                ' appended to Comn.ExceptionLogMessage.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Comn.FormService_Forms_SoapOperationIdList.GetFormCollection, _
                                                                                            Comn.ExceptionLogMessageType, _
                                                                                            Comn.ExceptionLogMessage + ex.Message)
                ' Throw without an argument keeps the original stack trace, so callers of Invoke
                ' see the real failure.
                Throw
            End Try
            Return request
        End Function

        ''' <summary>
        ''' The flag is read whenever a request is built, so it applies only to later requests.
        ''' Unset, it is False.
        ''' </summary>
        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean Implements IFormsServiceContract.IncludeFormsAuthAcceptedHeader
            Set(value As Boolean)
                includeFormsAuthAcceptedHeaderField = value
            End Set
        End Property
#End Region

        Public Sub New()
            MyBase.New()
            ' Assigned through ServiceUrl rather than MyBase.Url so the setter's credential rule
            ' runs; the local check below then tests the configured address.
            Me.ServiceUrl = Global.My.MySettings.Default.Pelvera_SharePoint_Remoting_FormsManagement_Forms
            If (Me.IsLocalFileSystemWebService(Me.ServiceUrl) = true) Then
                ' The setter marks the choice as explicit, so the flag is cleared after it to show
                ' the local URL chose default credentials.
                Me.DefaultCredentialsEnabled = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A remote URL counts as an explicit choice, so later ServiceUrl changes never
                ' alter UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Property ServiceUrl() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: built with a local URL (default credentials on, flag False) and then
                ' given a remote host, all three tests pass and default credentials are turned
                ' off; once a caller has set DefaultCredentialsEnabled the flag is True and
                ' nothing is reset.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' Stored only after the check, because the check must see the old URL through
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        Public Property DefaultCredentialsEnabled() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any write, even of False, marks the choice as explicit.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        

        Public Event FormCollectionCompleted As CountResultEventHandler
        
        Public Event FormCompleted As TotalResultEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetFormCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFormCollection(ByVal listName As String) As System.Xml.XmlNode
            ' results(0) holds the return value, and Nothing passes through the cast unchanged.
            Dim results() As Object = Me.Invoke("GetFormCollection", New Object() {listName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetFormCollection(ByVal listName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The returned IAsyncResult must go to EndGetFormCollection, which blocks until the
            ' reply arrives and rethrows any failure from the call.
            Return Me.BeginInvoke("GetFormCollection", New Object() {listName}, callback, asyncState)
        End Function
        
        Public Function EndGetFormCollection(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub GetFormCollectionAsync(ByVal listName As String)
            Me.GetFormCollectionAsync(listName, Nothing)
        End Sub
        
        ''' <summary>
        ''' A userState that is still pending, including Nothing, cannot be reused for a second
        ''' concurrent call.
        ''' </summary>
        Public Overloads Sub GetFormCollectionAsync(ByVal listName As String, ByVal userState As Object)
            If (Me.GetFormCollectionOperationCompleted Is Nothing) Then
                Me.GetFormCollectionOperationCompleted = AddressOf Me.OnGetFormCollectionOperationCompleted
            End If
            ' Completion runs the cached callback rather than raising the event directly;
            ' InvokeAsync supplies InvokeCompletedEventArgs to it.
            Me.InvokeAsync("GetFormCollection", New Object() {listName}, Me.GetFormCollectionOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFormCollectionOperationCompleted(ByVal arg As Object)
            ' Without a subscriber, the result and any error are discarded.
            If (Not (Me.FormCollectionCompletedEvent) Is Nothing) Then
                ' The cast holds because InvokeAsync passes InvokeCompletedEventArgs; its Results,
                ' Error, Cancelled and UserState are handed on to the event's own argument type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FormCollectionCompleted(Me, New XmlNodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetForm", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetForm(ByVal listName As String, ByVal documentName As String) As System.Xml.XmlNode
            ' Arguments go in the order the operation declares them: list name, then document
            ' name.
            Dim results() As Object = Me.Invoke("GetForm", New Object() {listName, documentName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetForm(ByVal listName As String, ByVal documentName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Pair with EndGetForm, passing it this IAsyncResult to collect the XmlNode.
            Return Me.BeginInvoke("GetForm", New Object() {listName, documentName}, callback, asyncState)
        End Function
        
        Public Function EndGetForm(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub GetFormAsync(ByVal listName As String, ByVal documentName As String)
            ' Nothing as userState means a second such call while one is pending fails, as with
            ' GetFormCollectionAsync.
            Me.GetFormAsync(listName, documentName, Nothing)
        End Sub
        
        Public Overloads Sub GetFormAsync(ByVal listName As String, ByVal documentName As String, ByVal userState As Object)
            If (Me.GetFormOperationCompleted Is Nothing) Then
                Me.GetFormOperationCompleted = AddressOf Me.OnGetFormOperationCompleted
            End If
            Me.InvokeAsync("GetForm", New Object() {listName, documentName}, Me.GetFormOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFormOperationCompleted(ByVal arg As Object)
            ' With no FormCompleted subscriber the result and any error are dropped.
            If (Not (Me.FormCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Unlike the collection callback, this wraps the outcome in
                ' XmlNodeResultCompletedEventArgs for TotalResultEventHandler subscribers.
                RaiseEvent FormCompleted(Me, New XmlNodeResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This cancels only *Async calls started with this userState.
        ''' </summary>
        Public Sub CancelOperation(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Local means host equal to Comn.LocalHost and port 1024 or higher. Nothing or empty
        ''' returns False, and a malformed URL makes the Uri constructor throw.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Uri.Port fills in the scheme default when no port is written, so an http URL without
            ' a port yields 80 and is never treated as local.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Example: port 8080 with a host equal to Comn.LocalHost in any letter case gives
            ' True; the same host on port 80 gives False.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, Comn.LocalHost, System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
End Namespace
