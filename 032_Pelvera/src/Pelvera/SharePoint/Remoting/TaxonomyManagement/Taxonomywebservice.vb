' Acts as a SOAP client for a remote taxonomy service and exposes four operations in three forms
' each: blocking, Begin/End, and event-based Async. Every form passes the operation name and a
' positional argument array to the base protocol's Invoke, BeginInvoke or InvokeAsync, then
' unpacks the returned results array by position. Each outgoing request passes through
' GetWebRequest, which adds a forms-auth header whose value is set by the write-only
' IncludeFormsAuthAcceptedHeader flag. The shadowed Url and UseDefaultCredentials members share
' the urlSetExplicit flag. Through it, default credentials switched on for a localhost endpoint
' are switched off again when the client is pointed elsewhere.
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

Namespace Pelvera.SharePoint.Remoting.TaxonomyManagement
    
    ''' <summary>
    ''' Requests are sent as literal, wrapped document-style SOAP under the binding named here.
    ''' Implementing IHttpWebRequestConfiguration lets code that only knows that interface set the
    ''' header flag.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Taxonomy web serviceSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/")>  _
    Public Class Taxonomywebservice
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration


        ''' <summary>
        ''' Backs IncludeFormsAuthAcceptedHeader. It starts False, so until the property is set
        ''' every request carries the value "f".
        ''' </summary>
        Private includeHttpWebRequestHeader As Boolean

        ''' <summary>
        ''' Completion callbacks for the event-based calls, one per operation. Each stays Nothing
        ''' until the first matching Async call creates it, and is reused after that.
        ''' </summary>
        Private GetTermSetsOperationCompleted As System.Threading.SendOrPostCallback

        Private GetTermsByLabelOperationCompleted As System.Threading.SendOrPostCallback

        Private AddTermsOperationCompleted As System.Threading.SendOrPostCallback

        Private GetKeywordTermsByGuidsOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' The base protocol calls this for every request, whether blocking, Begin/End or Async, so
        ''' the header is added in one place for all four operations.
        ''' </summary>
        Protected Overrides Function GetWebRequest(ByVal uri As Uri) As Net.WebRequest
            Dim webReq As Net.WebRequest = Nothing
            Try
                webReq = MyBase.GetWebRequest(uri)
                ' The header is always sent; the flag only chooses between "t" and "f".
                If (includeHttpWebRequestHeader) Then
                    webReq.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "t")
                Else
                    webReq.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f")
                End If

            Catch ex As Exception
                ' A failure here is logged. If MyBase.GetWebRequest itself threw, webReq is still
                ' Nothing and the exception is rethrown.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Taxonomywebservice.SoapExtension", "GetWebRequest", String.Concat("Failed to add header:", ex.Message))
                If webReq Is Nothing Then Throw
            End Try
            ' If only adding the header failed, the request is still returned and the call goes
            ' ahead without the header.
            Return webReq
        End Function

        ''' <summary>
        ''' Callers can set this flag but cannot read it back. The new value applies to requests
        ''' created after the assignment, including those from later calls on the same instance.
        ''' </summary>
        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration.IncludeFormsAuthAcceptedHeader
            Set(ByVal value As Boolean)
                includeHttpWebRequestHeader = value
            End Set
        End Property
        
        ''' <summary>
        ''' True means the credential setting must be left as it is: either the configured URL was
        ''' not local, or UseDefaultCredentials was assigned directly. It is False only while the
        ''' constructor's localhost default is in force.
        ''' </summary>
        Private urlSetExplicit As Boolean
        
        Public Sub New()
            MyBase.New
            ' The endpoint comes from application settings. The assignment goes through the
            ' shadowing Url setter before urlSetExplicit is decided.
            Me.Url = My.MySettings.Default.Pelvera_Office_SharePoint_Remoting_TaxonomyManagement_Taxonomy_x0020_web_x0020_service
            ' For a localhost endpoint on port 1024 or above, the process's default credentials
            ' are sent. urlSetExplicit is left False so that a later move to a non-local URL can
            ' turn them off again.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.urlSetExplicit = false
            Else
                Me.urlSetExplicit = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are cleared only when three things hold: the current URL is local,
                ' the local default was never overridden, and the new URL is not local. Example:
                ' the client is built on localhost port 8080, then Url is set to a remote host on
                ' port 443, and UseDefaultCredentials becomes False. A second local URL leaves the
                ' credentials alone, and so does any change made after UseDefaultCredentials was
                ' set by hand.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.urlSetExplicit = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writing to MyBase rather than Me keeps urlSetExplicit False. After this the
                    ' current URL is non-local, so later Url changes do not enter this branch
                    ' again.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any direct assignment, True or False, marks the choice as explicit, so the Url
                ' setter no longer overrides it.
                Me.urlSetExplicit = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each event is raised from its On...OperationCompleted callback when an Async call
        ''' finishes, whether it succeeded, failed or was cancelled. The event args are built from
        ''' the base results, error, cancelled flag and user state.
        ''' </summary>
        Public Event GetTermSetsCompleted As GetTermSetsCompletedEventHandler
        
        Public Event GetTermsByLabelCompleted As GetTermsByLabelCompletedEventHandler
        
        Public Event AddTermsCompleted As AddTermsCompletedEventHandler
        
        Public Event GetKeywordTermsByGuidsCompleted As GetKeywordTermsByGuidsCompletedEventHandler
        
        ''' <summary>
        ''' Arguments are sent in array order, which must match the service's parameter order. The
        ''' response holds two values: results(0) is the termSets return element, and results(1) is
        ''' the serverTermSetTimeStampXml value, copied into the ByRef parameter before returning.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/taxonomy/soap/GetTermSets", RequestNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTermSets(ByVal sharedServiceIds As String, ByVal termSetIds As String, ByVal lcid As Integer, ByVal clientTimeStamps As String, ByVal clientVersions As String, <System.Xml.Serialization.XmlElementAttribute("serverTermSetTimeStampXml")> ByRef serverTermSetTimeStampXml As String) As <System.Xml.Serialization.XmlElementAttribute("termSets")> String
            Dim results() As Object = Me.Invoke("GetTermSets", New Object() {sharedServiceIds, termSetIds, lcid, clientTimeStamps, clientVersions})
            serverTermSetTimeStampXml = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Pass the IAsyncResult returned here to EndGetTermSets. That method waits for completion
        ''' and unpacks the same two-element results as the blocking call.
        ''' </summary>
        Public Function BeginGetTermSets(ByVal sharedServiceIds As String, ByVal termSetIds As String, ByVal lcid As Integer, ByVal clientTimeStamps As String, ByVal clientVersions As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetTermSets", New Object() {sharedServiceIds, termSetIds, lcid, clientTimeStamps, clientVersions}, callback, asyncState)
        End Function
        
        Public Function EndGetTermSets(ByVal asyncResult As System.IAsyncResult, <System.Xml.Serialization.XmlElementAttribute("serverTermSetTimeStampXml")> ByRef serverTermSetTimeStampXml As String) As <System.Xml.Serialization.XmlElementAttribute("termSets")> String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            serverTermSetTimeStampXml = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as the user state.
        ''' </summary>
        Public Overloads Sub GetTermSetsAsync(ByVal sharedServiceIds As String, ByVal termSetIds As String, ByVal lcid As Integer, ByVal clientTimeStamps As String, ByVal clientVersions As String)
            Me.GetTermSetsAsync(sharedServiceIds, termSetIds, lcid, clientTimeStamps, clientVersions, Nothing)
        End Sub
        
        Public Overloads Sub GetTermSetsAsync(ByVal sharedServiceIds As String, ByVal termSetIds As String, ByVal lcid As Integer, ByVal clientTimeStamps As String, ByVal clientVersions As String, ByVal userState As Object)
            ' The delegate is created once, on first use, and reused, so repeated calls share one
            ' callback.
            If (Me.GetTermSetsOperationCompleted Is Nothing) Then
                Me.GetTermSetsOperationCompleted = AddressOf Me.OnGetTermSetsOperationCompleted
            End If
            Me.InvokeAsync("GetTermSets", New Object() {sharedServiceIds, termSetIds, lcid, clientTimeStamps, clientVersions}, Me.GetTermSetsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class calls this with an InvokeCompletedEventArgs. If nobody has subscribed,
        ''' the outcome, including any error, is dropped without notice.
        ''' </summary>
        Private Sub OnGetTermSetsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTermSetsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTermSetsCompleted(Me, New GetTermSetsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The response holds a single value, results(0), which is the terms element. matchOption
        ''' is serialized as an enumeration value, and addIfNotFound is passed to the service
        ''' unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/taxonomy/soap/GetTermsByLabel", RequestNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTermsByLabel(ByVal label As String, ByVal lcid As Integer, ByVal matchOption As StringMatchOption, ByVal resultCollectionSize As Integer, ByVal termIds As String, ByVal addIfNotFound As Boolean) As <System.Xml.Serialization.XmlElementAttribute("terms")> String
            Dim results() As Object = Me.Invoke("GetTermsByLabel", New Object() {label, lcid, matchOption, resultCollectionSize, termIds, addIfNotFound})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Same Begin/End pairing as GetTermSets, except that EndGetTermsByLabel returns only the
        ''' single terms string.
        ''' </summary>
        Public Function BeginGetTermsByLabel(ByVal label As String, ByVal lcid As Integer, ByVal matchOption As StringMatchOption, ByVal resultCollectionSize As Integer, ByVal termIds As String, ByVal addIfNotFound As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetTermsByLabel", New Object() {label, lcid, matchOption, resultCollectionSize, termIds, addIfNotFound}, callback, asyncState)
        End Function
        
        Public Function EndGetTermsByLabel(ByVal asyncResult As System.IAsyncResult) As <System.Xml.Serialization.XmlElementAttribute("terms")> String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetTermsByLabelAsync(ByVal label As String, ByVal lcid As Integer, ByVal matchOption As StringMatchOption, ByVal resultCollectionSize As Integer, ByVal termIds As String, ByVal addIfNotFound As Boolean)
            Me.GetTermsByLabelAsync(label, lcid, matchOption, resultCollectionSize, termIds, addIfNotFound, Nothing)
        End Sub
        
        ''' <summary>
        ''' Uses the same create-once callback as the other Async methods, so a completion always
        ''' reaches OnGetTermsByLabelOperationCompleted.
        ''' </summary>
        Public Overloads Sub GetTermsByLabelAsync(ByVal label As String, ByVal lcid As Integer, ByVal matchOption As StringMatchOption, ByVal resultCollectionSize As Integer, ByVal termIds As String, ByVal addIfNotFound As Boolean, ByVal userState As Object)
            If (Me.GetTermsByLabelOperationCompleted Is Nothing) Then
                Me.GetTermsByLabelOperationCompleted = AddressOf Me.OnGetTermsByLabelOperationCompleted
            End If
            Me.InvokeAsync("GetTermsByLabel", New Object() {label, lcid, matchOption, resultCollectionSize, termIds, addIfNotFound}, Me.GetTermsByLabelOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetTermsByLabelCompleted only when a handler is attached; otherwise the outcome
        ''' is discarded.
        ''' </summary>
        Private Sub OnGetTermsByLabelOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTermsByLabelCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTermsByLabelCompleted(Me, New GetTermsByLabelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The two GUIDs pick the target store and term set. newTerms is sent as one string, so the
        ''' caller is responsible for any structure inside it. The service's reply comes back in
        ''' results(0) as the terms element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/taxonomy/soap/AddTerms", RequestNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddTerms(ByVal sharedServiceId As System.Guid, ByVal termSetId As System.Guid, ByVal lcid As Integer, ByVal newTerms As String) As <System.Xml.Serialization.XmlElementAttribute("terms")> String
            Dim results() As Object = Me.Invoke("AddTerms", New Object() {sharedServiceId, termSetId, lcid, newTerms})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' BeginAddTerms and EndAddTerms split the same call. EndAddTerms must receive this
        ''' IAsyncResult and returns results(0).
        ''' </summary>
        Public Function BeginAddTerms(ByVal sharedServiceId As System.Guid, ByVal termSetId As System.Guid, ByVal lcid As Integer, ByVal newTerms As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("AddTerms", New Object() {sharedServiceId, termSetId, lcid, newTerms}, callback, asyncState)
        End Function
        
        Public Function EndAddTerms(ByVal asyncResult As System.IAsyncResult) As <System.Xml.Serialization.XmlElementAttribute("terms")> String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub AddTermsAsync(ByVal sharedServiceId As System.Guid, ByVal termSetId As System.Guid, ByVal lcid As Integer, ByVal newTerms As String)
            Me.AddTermsAsync(sharedServiceId, termSetId, lcid, newTerms, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same pattern as the other Async methods. The callback is created once, and the Guid
        ''' arguments are boxed into the argument array.
        ''' </summary>
        Public Overloads Sub AddTermsAsync(ByVal sharedServiceId As System.Guid, ByVal termSetId As System.Guid, ByVal lcid As Integer, ByVal newTerms As String, ByVal userState As Object)
            If (Me.AddTermsOperationCompleted Is Nothing) Then
                Me.AddTermsOperationCompleted = AddressOf Me.OnAddTermsOperationCompleted
            End If
            Me.InvokeAsync("AddTerms", New Object() {sharedServiceId, termSetId, lcid, newTerms}, Me.AddTermsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises AddTermsCompleted only when a handler is attached.
        ''' </summary>
        Private Sub OnAddTermsOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddTermsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddTermsCompleted(Me, New AddTermsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' termIds travels as one string rather than a list, so the caller formats the set of IDs.
        ''' results(0) holds the returned terms element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/taxonomy/soap/GetKeywordTermsByGuids", RequestNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetKeywordTermsByGuids(ByVal termIds As String, ByVal lcid As Integer) As <System.Xml.Serialization.XmlElementAttribute("terms")> String
            Dim results() As Object = Me.Invoke("GetKeywordTermsByGuids", New Object() {termIds, lcid})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' The Begin/End pair for this operation. EndGetKeywordTermsByGuids must be given the
        ''' IAsyncResult returned here.
        ''' </summary>
        Public Function BeginGetKeywordTermsByGuids(ByVal termIds As String, ByVal lcid As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetKeywordTermsByGuids", New Object() {termIds, lcid}, callback, asyncState)
        End Function
        
        Public Function EndGetKeywordTermsByGuids(ByVal asyncResult As System.IAsyncResult) As <System.Xml.Serialization.XmlElementAttribute("terms")> String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetKeywordTermsByGuidsAsync(ByVal termIds As String, ByVal lcid As Integer)
            Me.GetKeywordTermsByGuidsAsync(termIds, lcid, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates the completion callback on first use, then hands the two arguments to
        ''' InvokeAsync.
        ''' </summary>
        Public Overloads Sub GetKeywordTermsByGuidsAsync(ByVal termIds As String, ByVal lcid As Integer, ByVal userState As Object)
            If (Me.GetKeywordTermsByGuidsOperationCompleted Is Nothing) Then
                Me.GetKeywordTermsByGuidsOperationCompleted = AddressOf Me.OnGetKeywordTermsByGuidsOperationCompleted
            End If
            Me.InvokeAsync("GetKeywordTermsByGuids", New Object() {termIds, lcid}, Me.GetKeywordTermsByGuidsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Uses the same guard as the other completion callbacks: no subscriber means no event.
        ''' </summary>
        Private Sub OnGetKeywordTermsByGuidsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetKeywordTermsByGuidsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetKeywordTermsByGuidsCompleted(Me, New GetKeywordTermsByGuidsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Exposes the base method on this type. It cancels the pending Async call that was started
        ''' with the same userState object, and that call then completes with its cancelled flag
        ''' set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats a URL as local only when its host name is localhost, in any letter case, and its
        ''' port is 1024 or higher. Example: localhost on port 8080 gives True; localhost on port 80
        ''' gives False, and so does a numeric loopback host on 8080, because only the host name is
        ''' compared. Null or empty input returns False, but any other string that is not an
        ''' absolute URI makes the Uri constructor throw.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
