' Wraps twelve operations of the SharePoint SiteData SOAP service so the rest of the program can
' call each one in three ways: blocking, as a Begin/End pair, or through an *Async method that
' raises a completed event. Every form passes an operation name and an object array of inputs to
' the SoapHttpClientProtocol base. The base sends the request and hands back an object array,
' which each method unpacks by fixed index. Each request passes through GetWebRequest, which
' stamps a header whose value comes from a flag set through the IHttpWebRequestConfiguration
' property. The constructor, the Url setter and the UseDefaultCredentials setter share one flag,
' so default credentials stay on only while the endpoint is a localhost test port, unless a caller
' chose otherwise.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace Pelvera.SharePoint.Remoting.SiteDataManagement
    
    ''' <summary>
    ''' Proxy for the SiteDataSoap binding. Each operation is called by its name string through
    ''' Invoke, BeginInvoke or InvokeAsync, so those strings must match the SoapDocumentMethod
    ''' attributes. The class also adds a header to every request and ties default credentials to
    ''' whether the endpoint is a local test port.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SiteDataSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class SiteData
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration


        ''' <summary>
        ''' GetWebRequest reads this on every request. It starts as False, so requests carry "f"
        ''' until the flag is set.
        ''' </summary>
        Private IncludeFormsAuthAcceptedHeaderField As Boolean

        ''' <summary>
        ''' Each completion delegate below is created on the first async call of its operation and
        ''' then reused. Concurrent calls of one operation share it and are told apart only by their
        ''' userState.
        ''' </summary>
        Private GetSiteAndWebOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Assigned by GetSiteAsync the first time it runs. After that it is passed to InvokeAsync
        ''' on every GetSite call, so OnGetSiteOperationCompleted receives all of their completions.
        ''' </summary>
        Private GetSiteOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' GetWebAsync fills this on first use. It stays Nothing for a proxy that only ever calls
        ''' GetWeb synchronously or through BeginGetWeb.
        ''' </summary>
        Private GetWebOperationCompleted As System.Threading.SendOrPostCallback

        Private GetListOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Only the five-argument GetListItemsAsync overload touches this. The four-argument
        ''' overload reaches it by passing Nothing as userState.
        ''' </summary>
        Private GetListItemsOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Routes EnumerateFolder completions to OnEnumerateFolderOperationCompleted, which turns
        ''' the raw result into EnumerateFolderCompleted.
        ''' </summary>
        Private EnumerateFolderOperationCompleted As System.Threading.SendOrPostCallback

        Private GetAttachmentsOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Holds the route for GetURLSegments completions. That operation's first result is a
        ''' Boolean, not the UInteger most other operations return.
        ''' </summary>
        Private GetURLSegmentsOperationCompleted As System.Threading.SendOrPostCallback

        Private GetListCollectionOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Used by the GetContent async path, where the updated lastItemIdOnPage can reach the
        ''' caller only through the completed event.
        ''' </summary>
        Private GetContentOperationCompleted As System.Threading.SendOrPostCallback

        Private GetSiteUrlOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Last of the twelve callback fields. Each one pairs with one operation name string, and
        ''' that string must match the name used in its Invoke, BeginInvoke and InvokeAsync calls.
        ''' </summary>
        Private GetChangesOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Runs for every outgoing request, sync or async, so the header reflects the flag when the
        ''' request is built, not when the proxy was created.
        ''' </summary>
        Protected Overloads Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            ' Starts as Nothing. The Catch relies on that to tell whether MyBase.GetWebRequest got
            ' as far as returning a request before the exception.
            Dim retValue As System.Net.WebRequest

            Try
                ' The header is added to the request object the base creates, so it goes out
                ' alongside whatever settings the base already applied to that request.
                retValue = MyBase.GetWebRequest(uri)

                ' The header is always sent; only its value changes, "t" or "f".
                If IncludeFormsAuthAcceptedHeaderField = True Then
                    ' The base builds a new request object for each call, so this Add runs once
                    ' per request and the header appears once.
                    retValue.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "t")
                Else
                    ' The False branch also sends the header, with "f", so the server always
                    ' receives an explicit value rather than an absent header.
                    retValue.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f")
                End If


            Catch ex As Exception
                ' The failure is logged. A failed base call is rethrown; otherwise the call goes on
                ' without the header instead of failing.
                Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteDataRequest.SoapExtension", "GetWebRequest", "Failed to add header:" + ex.Message)
                ' Throw with no operand rethrows the caught exception with its original stack, so
                ' the caller of Invoke sees the base failure itself rather than a wrapped one.
                If retValue Is Nothing Then Throw

            End Try


            Return retValue
        End Function

        ''' <summary>
        ''' Write-only so code holding only IHttpWebRequestConfiguration can set it. It takes effect
        ''' from the next request.
        ''' </summary>
        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration.IncludeFormsAuthAcceptedHeader
            Set(ByVal value As Boolean)
                ' Only stores the flag. A request already built keeps its header. Example: if the
                ' flag is set True between two calls, the first request carried "f" and the second
                ' carries "t".
                IncludeFormsAuthAcceptedHeaderField = value
            End Set
        End Property


        ''' <summary>
        ''' Hides the base Url so that a change of endpoint can adjust default credentials first.
        ''' </summary>
        Public Overloads Property Url() As String
            Get
                ' Read straight from the base. Because this property hides the base one rather
                ' than overriding it, code holding the proxy as SoapHttpClientProtocol reaches the
                ' base Url and bypasses the setter below.
                Return MyBase.Url
            End Get
            Set(ByVal value As String)

                'Fix for 23146. Setting UseDefaultCredentials to False is allowing SharePoint passive Auth. 
                If Not ((IsLocalHost(MyBase.Url) = False) OrElse (UseDefaultCredentialSetByUser OrElse IsLocalHost(value))) Then
                    MyBase.UseDefaultCredentials = False
                End If

                ' Credentials are adjusted before this assignment because the check compares the
                ' old endpoint in MyBase.Url with the new value. IsLocalHost throws on text that
                ' is not an absolute URI, so such a value leaves Url unchanged.
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' While this is False, moving from a local to a non-local Url clears default credentials.
        ''' It becomes True once the caller sets UseDefaultCredentials, and also when construction
        ''' finds a non-local endpoint.
        ''' </summary>
        Private UseDefaultCredentialSetByUser As Boolean
        ''' <summary>
        ''' Hides the base property the same way Url does. Only assignments made through a reference
        ''' typed as this class reach the setter that records the caller's choice.
        ''' </summary>
        Public Overloads Property UseDefaultCredentials() As Boolean
            Get
                ' Reading never changes UseDefaultCredentialSetByUser. Only assignment counts as a
                ' caller choice.
                Return MyBase.UseDefaultCredentials
            End Get
            Set(ByVal value As Boolean)
                ' The Url setter assigns MyBase.UseDefaultCredentials directly and so never marks
                ' the value as the caller's.
                MyBase.UseDefaultCredentials = value
                ' Any assignment through this property, even False, counts as the caller's choice,
                ' and the Url setter then leaves credentials alone.
                UseDefaultCredentialSetByUser = True
            End Set
        End Property

        ''' <summary>
        ''' Loads the endpoint from settings, then turns on default credentials only for a local
        ''' test endpoint.
        ''' </summary>
        Public Sub New()
            ' The base constructor must finish first, because the overloaded Url setter reads
            ' MyBase.Url while the next assignment runs.
            MyBase.New()
            ' Goes through the overloaded setter while UseDefaultCredentialSetByUser is still
            ' False. The setter therefore clears credentials only if the base's starting endpoint
            ' already counted as local; otherwise it just stores the settings value.
            Me.Url = My.MySettings.Default.Pelvera_Office_SharePoint_Remoting_SiteDataManagement_SiteData

            If Me.IsLocalHost(Me.Url) Then
                ' Goes through this class's property, which marks the value as user-set. The next
                ' line must follow it to undo that mark, or a later move to a non-local Url would
                ' keep default credentials on.
                Me.UseDefaultCredentials = True
                UseDefaultCredentialSetByUser = False
            Else
                ' A non-local starting endpoint is treated like a caller choice, so later Url
                ' changes never clear default credentials.
                UseDefaultCredentialSetByUser = True
            End If
        End Sub

        ''' <summary>
        ''' Literal use with Wrapped style means the inputs travel inside one element named after
        ''' the operation, and the outputs inside its response element. Both elements are in the
        ''' SharePoint soap namespace given here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetSiteAndWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSiteAndWeb(ByVal strUrl As String, ByRef strSite As String, ByRef strWeb As String) As UInteger
            ' results(0) holds the operation's return value and the out values follow in parameter
            ' order. EndGetSiteAndWeb must use the same indexes.
            Dim results() As Object = Me.Invoke("GetSiteAndWeb", New Object() {strUrl})
            ' CType converts at run time. A reply whose element has another type throws
            ' InvalidCastException here, after the network call itself has succeeded.
            strSite = CType(results(1), String)
            strWeb = CType(results(2), String)
            Return CType(results(0), UInteger)
        End Function

        ''' <summary>
        ''' Pair with EndGetSiteAndWeb, passing it the IAsyncResult returned here. The End call
        ''' waits for completion and throws any fault from the call.
        ''' </summary>
        Public Function BeginGetSiteAndWeb(ByVal strUrl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' asyncState comes back as the IAsyncResult's AsyncState, so the callback can find its
            ' context. callback may be Nothing when the caller waits in EndGetSiteAndWeb instead.
            Return Me.BeginInvoke("GetSiteAndWeb", New Object() {strUrl}, callback, asyncState)
        End Function

        Public Function EndGetSiteAndWeb(ByVal asyncResult As System.IAsyncResult, ByRef strSite As String, ByRef strWeb As String) As UInteger
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Same unpacking as the synchronous form. The out values are assigned only once
            ' EndInvoke has returned without a fault.
            strSite = CType(results(1), String)
            strWeb = CType(results(2), String)
            Return CType(results(0), UInteger)
        End Function

        Public Overloads Sub GetSiteAndWebAsync(ByVal strUrl As String)
            ' Passes Nothing as userState, so completions of overlapping calls started this way
            ' cannot be told apart in the event handler.
            Me.GetSiteAndWebAsync(strUrl, Nothing)
        End Sub

        ''' <summary>
        ''' InvokeAsync posts completion through the synchronization context captured at the start
        ''' of the call. Handlers therefore run on the caller's UI thread when there is one.
        ''' </summary>
        Public Overloads Sub GetSiteAndWebAsync(ByVal strUrl As String, ByVal userState As Object)
            ' The check and assignment are not locked. Two threads starting at once may each
            ' assign a delegate, but both point at OnGetSiteAndWebOperationCompleted, so either
            ' one routes the result the same way.
            If (Me.GetSiteAndWebOperationCompleted Is Nothing) Then
                Me.GetSiteAndWebOperationCompleted = AddressOf Me.OnGetSiteAndWebOperationCompleted
            End If
            ' Returns at once. The request still goes out through GetWebRequest, and the outcome
            ' arrives later at OnGetSiteAndWebOperationCompleted.
            Me.InvokeAsync("GetSiteAndWeb", New Object() {strUrl}, Me.GetSiteAndWebOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' With no subscribers the result is dropped, including any error it carries.
        ''' </summary>
        Private Sub OnGetSiteAndWebOperationCompleted(ByVal arg As Object)
            ' GetSiteAndWebCompletedEvent is the backing field Visual Basic generates for the
            ' GetSiteAndWebCompleted event. It is Nothing while no handler is attached.
            If (Not (Me.GetSiteAndWebCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands its callback an InvokeCompletedEventArgs, so this cast holds
                ' for each completion routed here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are forwarded as they are, so a handler learns of a failed
                ' or cancelled call through these same arguments.
                RaiseEvent GetSiteAndWebCompleted(Me, New GetSiteAndWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub


        ''' <summary>
        ''' Handlers attached here run for every GetSiteAndWebAsync completion on this proxy,
        ''' whichever caller started the call.
        ''' </summary>
        Public Shadows Event GetSiteAndWebCompleted As GetSiteAndWebCompletedEventHandler

        ''' <summary>
        ''' The XmlArrayItem IsNullable:=False on the array parameters tells the serializer that
        ''' array items are never written or read as nil elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetSite", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSite(ByRef sSiteMetadata As _sSiteMetadata, <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> ByRef vWebs() As _sWebWithTime, ByRef strUsers As String, ByRef strGroups As String, ByRef vGroups() As String) As UInteger
            ' An empty argument array: GetSite sends no input and returns everything through out
            ' values.
            Dim results() As Object = Me.Invoke("GetSite", New Object(-1) {})
            ' GetSite sends nothing, so the site it describes is determined only by the endpoint
            ' in Url.
            sSiteMetadata = CType(results(1), _sSiteMetadata)
            vWebs = CType(results(2), _sWebWithTime())
            strUsers = CType(results(3), String)
            strGroups = CType(results(4), String)
            vGroups = CType(results(5), String())
            Return CType(results(0), UInteger)
        End Function

        Public Function BeginGetSite(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' New Object(-1) {} declares an array with upper bound -1, which means zero elements,
            ' matching an operation that has no inputs.
            Return Me.BeginInvoke("GetSite", New Object(-1) {}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Indexes must stay in step with GetSite: 0 is the return value, then metadata, webs,
        ''' users, groups and group names.
        ''' </summary>
        Public Function EndGetSite(ByVal asyncResult As System.IAsyncResult, ByRef sSiteMetadata As _sSiteMetadata, ByRef vWebs() As _sWebWithTime, ByRef strUsers As String, ByRef strGroups As String, ByRef vGroups() As String) As UInteger
            Dim results() As Object = Me.EndInvoke(asyncResult)
            sSiteMetadata = CType(results(1), _sSiteMetadata)
            ' Casts to arrays such as _sWebWithTime() need the deserializer to have produced
            ' exactly that array type, which it does when the reply matches the sync method's
            ' signature.
            vWebs = CType(results(2), _sWebWithTime())
            strUsers = CType(results(3), String)
            strGroups = CType(results(4), String)
            vGroups = CType(results(5), String())
            Return CType(results(0), UInteger)
        End Function

        Public Overloads Sub GetSiteAsync()
            Me.GetSiteAsync(Nothing)
        End Sub

        Public Overloads Sub GetSiteAsync(ByVal userState As Object)
            ' Same lazy setup as the other operations. The delegate is kept in
            ' GetSiteOperationCompleted and reused by later calls.
            If (Me.GetSiteOperationCompleted Is Nothing) Then
                Me.GetSiteOperationCompleted = AddressOf Me.OnGetSiteOperationCompleted
            End If
            Me.InvokeAsync("GetSite", New Object(-1) {}, Me.GetSiteOperationCompleted, userState)
        End Sub

        Private Sub OnGetSiteOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSiteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The results array reaches GetSiteCompletedEventArgs unopened, with the same
                ' layout that GetSite and EndGetSite read.
                RaiseEvent GetSiteCompleted(Me, New GetSiteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub


        Public Shadows Event GetSiteCompleted As GetSiteCompletedEventHandler


        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWeb(ByRef sWebMetadata As _sWebMetadata, <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> ByRef vWebs() As _sWebWithTime, <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> ByRef vLists() As _sListWithTime, <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> ByRef vFPUrls() As _sFPUrl, ByRef strRoles As String, ByRef vRolesUsers() As String, ByRef vRolesGroups() As String) As UInteger
            ' Seven out values follow the return value at index 0. EndGetWeb unpacks them in the
            ' same order.
            Dim results() As Object = Me.Invoke("GetWeb", New Object(-1) {})
            ' Like GetSite, GetWeb sends no input, so the web it describes is the one at the Url
            ' endpoint.
            sWebMetadata = CType(results(1), _sWebMetadata)
            vWebs = CType(results(2), _sWebWithTime())
            vLists = CType(results(3), _sListWithTime())
            vFPUrls = CType(results(4), _sFPUrl())
            strRoles = CType(results(5), String)
            vRolesUsers = CType(results(6), String())
            ' vRolesUsers and vRolesGroups are plain string arrays without the XmlArrayItem
            ' setting that the structured arrays carry.
            vRolesGroups = CType(results(7), String())
            Return CType(results(0), UInteger)
        End Function

        Public Function BeginGetWeb(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetWeb", New Object(-1) {}, callback, asyncState)
        End Function

        Public Function EndGetWeb(ByVal asyncResult As System.IAsyncResult, ByRef sWebMetadata As _sWebMetadata, ByRef vWebs() As _sWebWithTime, ByRef vLists() As _sListWithTime, ByRef vFPUrls() As _sFPUrl, ByRef strRoles As String, ByRef vRolesUsers() As String, ByRef vRolesGroups() As String) As UInteger
            Dim results() As Object = Me.EndInvoke(asyncResult)
            sWebMetadata = CType(results(1), _sWebMetadata)
            vWebs = CType(results(2), _sWebWithTime())
            ' Index order here must stay identical to GetWeb. A shift by one would put lists into
            ' the webs variable and fail the cast.
            vLists = CType(results(3), _sListWithTime())
            vFPUrls = CType(results(4), _sFPUrl())
            strRoles = CType(results(5), String)
            vRolesUsers = CType(results(6), String())
            vRolesGroups = CType(results(7), String())
            Return CType(results(0), UInteger)
        End Function

        Public Overloads Sub GetWebAsync()
            Me.GetWebAsync(Nothing)
        End Sub

        Public Overloads Sub GetWebAsync(ByVal userState As Object)
            If (Me.GetWebOperationCompleted Is Nothing) Then
                Me.GetWebOperationCompleted = AddressOf Me.OnGetWebOperationCompleted
            End If
            ' The empty input array matches the sync GetWeb, which takes only ByRef outputs and so
            ' contributes no request parameters.
            Me.InvokeAsync("GetWeb", New Object(-1) {}, Me.GetWebOperationCompleted, userState)
        End Sub

        Private Sub OnGetWebOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWebCompleted(Me, New GetWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub


        Public Shadows Event GetWebCompleted As GetWebCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetList(ByVal strListName As String, ByRef sListMetadata As _sListMetadata, <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> ByRef vProperties() As _sProperty) As UInteger
            ' The list name is the only input; metadata and properties come back at indexes 1 and
            ' 2.
            Dim results() As Object = Me.Invoke("GetList", New Object() {strListName})
            ' strListName selects the list at the current endpoint. The metadata and the property
            ' array are both written from this one reply.
            sListMetadata = CType(results(1), _sListMetadata)
            vProperties = CType(results(2), _sProperty())
            Return CType(results(0), UInteger)
        End Function

        Public Function BeginGetList(ByVal strListName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The one-element array must match the parameter list of the sync GetList, because the
            ' base looks up the request layout by the operation name string.
            Return Me.BeginInvoke("GetList", New Object() {strListName}, callback, asyncState)
        End Function

        Public Function EndGetList(ByVal asyncResult As System.IAsyncResult, ByRef sListMetadata As _sListMetadata, ByRef vProperties() As _sProperty) As UInteger
            Dim results() As Object = Me.EndInvoke(asyncResult)
            sListMetadata = CType(results(1), _sListMetadata)
            vProperties = CType(results(2), _sProperty())
            Return CType(results(0), UInteger)
        End Function

        Public Overloads Sub GetListAsync(ByVal strListName As String)
            ' Delegates to the overload below with Nothing as userState, the same pattern every
            ' operation in this class uses.
            Me.GetListAsync(strListName, Nothing)
        End Sub

        Public Overloads Sub GetListAsync(ByVal strListName As String, ByVal userState As Object)
            If (Me.GetListOperationCompleted Is Nothing) Then
                Me.GetListOperationCompleted = AddressOf Me.OnGetListOperationCompleted
            End If
            Me.InvokeAsync("GetList", New Object() {strListName}, Me.GetListOperationCompleted, userState)
        End Sub

        Private Sub OnGetListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised only when a handler is attached. Without one, a GetList result or fault
                ' from this path goes nowhere.
                RaiseEvent GetListCompleted(Me, New GetListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub


        Public Shadows Event GetListCompleted As GetListCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListItems", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListItems(ByVal strListName As String, ByVal strQuery As String, ByVal strViewFields As String, ByVal uRowLimit As UInteger) As String
            ' All four inputs are sent as given, including uRowLimit as an unsigned value. The
            ' single string result is at index 0.
            Dim results() As Object = Me.Invoke("GetListItems", New Object() {strListName, strQuery, strViewFields, uRowLimit})
            ' The single string comes back as returned. Any parsing of it is left to the caller.
            Return CType(results(0), String)
        End Function

        Public Function BeginGetListItems(ByVal strListName As String, ByVal strQuery As String, ByVal strViewFields As String, ByVal uRowLimit As UInteger, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The four inputs must stay in this order to match the sync GetListItems signature,
            ' which defines how the request element is written.
            Return Me.BeginInvoke("GetListItems", New Object() {strListName, strQuery, strViewFields, uRowLimit}, callback, asyncState)
        End Function

        Public Function EndGetListItems(ByVal asyncResult As System.IAsyncResult) As String
            ' No out values here: GetListItems returns its whole result through index 0.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function

        Public Overloads Sub GetListItemsAsync(ByVal strListName As String, ByVal strQuery As String, ByVal strViewFields As String, ByVal uRowLimit As UInteger)
            Me.GetListItemsAsync(strListName, strQuery, strViewFields, uRowLimit, Nothing)
        End Sub

        Public Overloads Sub GetListItemsAsync(ByVal strListName As String, ByVal strQuery As String, ByVal strViewFields As String, ByVal uRowLimit As UInteger, ByVal userState As Object)
            If (Me.GetListItemsOperationCompleted Is Nothing) Then
                Me.GetListItemsOperationCompleted = AddressOf Me.OnGetListItemsOperationCompleted
            End If
            ' uRowLimit is boxed as a UInteger in the object array. It keeps its unsigned type
            ' through to the serializer.
            Me.InvokeAsync("GetListItems", New Object() {strListName, strQuery, strViewFields, uRowLimit}, Me.GetListItemsOperationCompleted, userState)
        End Sub

        Private Sub OnGetListItemsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListItemsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListItemsCompleted(Me, New GetListItemsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub


        Public Shadows Event GetListItemsCompleted As GetListItemsCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/EnumerateFolder", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EnumerateFolder(ByVal strFolderUrl As String, <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> ByRef vUrls() As _sFPUrl) As UInteger
            ' Index 1 holds the folder's URLs. An empty folder yields whatever array the
            ' deserializer produces, which may be Nothing.
            Dim results() As Object = Me.Invoke("EnumerateFolder", New Object() {strFolderUrl})
            vUrls = CType(results(1), _sFPUrl())
            Return CType(results(0), UInteger)
        End Function

        Public Function BeginEnumerateFolder(ByVal strFolderUrl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Only the folder URL is sent. The URL array arrives later through EndEnumerateFolder.
            Return Me.BeginInvoke("EnumerateFolder", New Object() {strFolderUrl}, callback, asyncState)
        End Function

        Public Function EndEnumerateFolder(ByVal asyncResult As System.IAsyncResult, ByRef vUrls() As _sFPUrl) As UInteger
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The same possible Nothing for an empty folder applies to this async result, so loops
            ' over vUrls should check for it.
            vUrls = CType(results(1), _sFPUrl())
            Return CType(results(0), UInteger)
        End Function

        Public Overloads Sub EnumerateFolderAsync(ByVal strFolderUrl As String)
            Me.EnumerateFolderAsync(strFolderUrl, Nothing)
        End Sub

        Public Overloads Sub EnumerateFolderAsync(ByVal strFolderUrl As String, ByVal userState As Object)
            If (Me.EnumerateFolderOperationCompleted Is Nothing) Then
                Me.EnumerateFolderOperationCompleted = AddressOf Me.OnEnumerateFolderOperationCompleted
            End If
            ' strFolderUrl is captured in the array at call time, so changing the caller's
            ' variable afterwards does not affect the request.
            Me.InvokeAsync("EnumerateFolder", New Object() {strFolderUrl}, Me.EnumerateFolderOperationCompleted, userState)
        End Sub

        Private Sub OnEnumerateFolderOperationCompleted(ByVal arg As Object)
            If (Not (Me.EnumerateFolderCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent EnumerateFolderCompleted(Me, New EnumerateFolderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub


        Public Shadows Event EnumerateFolderCompleted As EnumerateFolderCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetAttachments", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAttachments(ByVal strListName As String, ByVal strItemId As String, ByRef vAttachments() As String) As UInteger
            ' The list name and item id are both sent as strings. Attachment names come back at
            ' index 1.
            Dim results() As Object = Me.Invoke("GetAttachments", New Object() {strListName, strItemId})
            ' The attachment names arrive as a plain string array at index 1, while the UInteger
            ' status at index 0 is returned separately.
            vAttachments = CType(results(1), String())
            Return CType(results(0), UInteger)
        End Function

        Public Function BeginGetAttachments(ByVal strListName As String, ByVal strItemId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Both inputs stay strings here as in GetAttachments; the item id is never converted
            ' to a number by this class.
            Return Me.BeginInvoke("GetAttachments", New Object() {strListName, strItemId}, callback, asyncState)
        End Function

        Public Function EndGetAttachments(ByVal asyncResult As System.IAsyncResult, ByRef vAttachments() As String) As UInteger
            Dim results() As Object = Me.EndInvoke(asyncResult)
            vAttachments = CType(results(1), String())
            Return CType(results(0), UInteger)
        End Function

        Public Overloads Sub GetAttachmentsAsync(ByVal strListName As String, ByVal strItemId As String)
            Me.GetAttachmentsAsync(strListName, strItemId, Nothing)
        End Sub

        Public Overloads Sub GetAttachmentsAsync(ByVal strListName As String, ByVal strItemId As String, ByVal userState As Object)
            If (Me.GetAttachmentsOperationCompleted Is Nothing) Then
                Me.GetAttachmentsOperationCompleted = AddressOf Me.OnGetAttachmentsOperationCompleted
            End If
            ' Overlapping GetAttachments calls for different items share one callback and are told
            ' apart only by userState.
            Me.InvokeAsync("GetAttachments", New Object() {strListName, strItemId}, Me.GetAttachmentsOperationCompleted, userState)
        End Sub

        Private Sub OnGetAttachmentsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAttachmentsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAttachmentsCompleted(Me, New GetAttachmentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub


        Public Shadows Event GetAttachmentsCompleted As GetAttachmentsCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetURLSegments", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetURLSegments(ByVal strURL As String, ByRef strWebID As String, ByRef strBucketID As String, ByRef strListID As String, ByRef strItemID As String) As Boolean
            ' Here index 0 is a Boolean rather than a UInteger. The four id strings follow in
            ' parameter order.
            Dim results() As Object = Me.Invoke("GetURLSegments", New Object() {strURL})
            strWebID = CType(results(1), String)
            strBucketID = CType(results(2), String)
            strListID = CType(results(3), String)
            strItemID = CType(results(4), String)
            ' The four id strings are written back whatever the Boolean is, so callers check it
            ' before using them.
            Return CType(results(0), Boolean)
        End Function

        Public Function BeginGetURLSegments(ByVal strURL As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' strURL is service input, unrelated to the proxy's Url property that picks the
            ' endpoint.
            Return Me.BeginInvoke("GetURLSegments", New Object() {strURL}, callback, asyncState)
        End Function

        Public Function EndGetURLSegments(ByVal asyncResult As System.IAsyncResult, ByRef strWebID As String, ByRef strBucketID As String, ByRef strListID As String, ByRef strItemID As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            strWebID = CType(results(1), String)
            strBucketID = CType(results(2), String)
            strListID = CType(results(3), String)
            strItemID = CType(results(4), String)
            ' The Boolean cast must stay at index 0 here too. Reading it as UInteger like the
            ' other operations would fail.
            Return CType(results(0), Boolean)
        End Function

        Public Overloads Sub GetURLSegmentsAsync(ByVal strURL As String)
            Me.GetURLSegmentsAsync(strURL, Nothing)
        End Sub

        Public Overloads Sub GetURLSegmentsAsync(ByVal strURL As String, ByVal userState As Object)
            If (Me.GetURLSegmentsOperationCompleted Is Nothing) Then
                Me.GetURLSegmentsOperationCompleted = AddressOf Me.OnGetURLSegmentsOperationCompleted
            End If
            ' Handlers of GetURLSegmentsCompleted receive the Boolean and the four ids through the
            ' event args built from this call's results.
            Me.InvokeAsync("GetURLSegments", New Object() {strURL}, Me.GetURLSegmentsOperationCompleted, userState)
        End Sub

        Private Sub OnGetURLSegmentsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetURLSegmentsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetURLSegmentsCompleted(Me, New GetURLSegmentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub


        Public Shadows Event GetURLSegmentsCompleted As GetURLSegmentsCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListCollection(<System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> ByRef vLists() As _sList) As UInteger
            ' No input is sent; the list array comes back at index 1.
            Dim results() As Object = Me.Invoke("GetListCollection", New Object(-1) {})
            ' No input is sent, so the list collection returned belongs to whatever web the Url
            ' endpoint addresses.
            vLists = CType(results(1), _sList())
            Return CType(results(0), UInteger)
        End Function

        Public Function BeginGetListCollection(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Zero-length input array, the same as the sync GetListCollection.
            Return Me.BeginInvoke("GetListCollection", New Object(-1) {}, callback, asyncState)
        End Function

        Public Function EndGetListCollection(ByVal asyncResult As System.IAsyncResult, ByRef vLists() As _sList) As UInteger
            Dim results() As Object = Me.EndInvoke(asyncResult)
            vLists = CType(results(1), _sList())
            Return CType(results(0), UInteger)
        End Function

        Public Overloads Sub GetListCollectionAsync()
            Me.GetListCollectionAsync(Nothing)
        End Sub

        Public Overloads Sub GetListCollectionAsync(ByVal userState As Object)
            If (Me.GetListCollectionOperationCompleted Is Nothing) Then
                Me.GetListCollectionOperationCompleted = AddressOf Me.OnGetListCollectionOperationCompleted
            End If
            ' GetListCollectionOperationCompleted is created once and then reused for every later
            ' call through this overload.
            Me.InvokeAsync("GetListCollection", New Object(-1) {}, Me.GetListCollectionOperationCompleted, userState)
        End Sub

        Private Sub OnGetListCollectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListCollectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListCollectionCompleted(Me, New GetListCollectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub


        Public Shadows Event GetListCollectionCompleted As GetListCollectionCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetContent", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetContent(ByVal objectType As ObjectType, ByVal objectId As String, ByVal folderUrl As String, ByVal itemId As String, ByVal retrieveChildItems As Boolean, ByVal securityOnly As Boolean, ByRef lastItemIdOnPage As String) As String
            ' lastItemIdOnPage is sent and then replaced by results(1), so after the call the
            ' caller's variable holds the value from the server.
            Dim results() As Object = Me.Invoke("GetContent", New Object() {objectType, objectId, folderUrl, itemId, retrieveChildItems, securityOnly, lastItemIdOnPage})
            ' Because lastItemIdOnPage is ByRef, passing the same variable into consecutive calls
            ' sends each call the value that the previous reply returned.
            lastItemIdOnPage = CType(results(1), String)
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' The async forms take lastItemIdOnPage ByVal. The updated value comes back only through
        ''' EndGetContent or the completed event's arguments.
        ''' </summary>
        Public Function BeginGetContent(ByVal objectType As ObjectType, ByVal objectId As String, ByVal folderUrl As String, ByVal itemId As String, ByVal retrieveChildItems As Boolean, ByVal securityOnly As Boolean, ByVal lastItemIdOnPage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The seven inputs must stay in the same order as the sync GetContent parameters,
            ' because the base maps array positions to the request element by the operation named
            ' here.
            Return Me.BeginInvoke("GetContent", New Object() {objectType, objectId, folderUrl, itemId, retrieveChildItems, securityOnly, lastItemIdOnPage}, callback, asyncState)
        End Function

        Public Function EndGetContent(ByVal asyncResult As System.IAsyncResult, ByRef lastItemIdOnPage As String) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' This is the only place outside the event path where the async caller gets the
            ' updated lastItemIdOnPage.
            lastItemIdOnPage = CType(results(1), String)
            Return CType(results(0), String)
        End Function

        Public Overloads Sub GetContentAsync(ByVal objectType As ObjectType, ByVal objectId As String, ByVal folderUrl As String, ByVal itemId As String, ByVal retrieveChildItems As Boolean, ByVal securityOnly As Boolean, ByVal lastItemIdOnPage As String)
            ' Delegates with Nothing as userState. The caller's lastItemIdOnPage is not updated by
            ' either async overload.
            Me.GetContentAsync(objectType, objectId, folderUrl, itemId, retrieveChildItems, securityOnly, lastItemIdOnPage, Nothing)
        End Sub

        Public Overloads Sub GetContentAsync(ByVal objectType As ObjectType, ByVal objectId As String, ByVal folderUrl As String, ByVal itemId As String, ByVal retrieveChildItems As Boolean, ByVal securityOnly As Boolean, ByVal lastItemIdOnPage As String, ByVal userState As Object)
            If (Me.GetContentOperationCompleted Is Nothing) Then
                Me.GetContentOperationCompleted = AddressOf Me.OnGetContentOperationCompleted
            End If
            ' objectType is boxed as its enum type and serialized by the same rules as in the sync
            ' call.
            Me.InvokeAsync("GetContent", New Object() {objectType, objectId, folderUrl, itemId, retrieveChildItems, securityOnly, lastItemIdOnPage}, Me.GetContentOperationCompleted, userState)
        End Sub

        Private Sub OnGetContentOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetContentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The completed event args carry the updated lastItemIdOnPage at results index 1
                ' together with the content string at 0.
                RaiseEvent GetContentCompleted(Me, New GetContentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub


        Public Shadows Event GetContentCompleted As GetContentCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetSiteUrl", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSiteUrl(ByVal Url As String, ByRef siteUrl As String, ByRef siteId As String) As UInteger
            ' The parameter named Url is the argument sent to the service, not this proxy's
            ' endpoint property.
            Dim results() As Object = Me.Invoke("GetSiteUrl", New Object() {Url})
            ' siteUrl and siteId are written from the same reply and returned as strings, without
            ' parsing.
            siteUrl = CType(results(1), String)
            siteId = CType(results(2), String)
            Return CType(results(0), UInteger)
        End Function

        Public Function BeginGetSiteUrl(ByVal Url As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Url here is again the method's parameter, sent as data. Within these methods it
            ' hides the proxy's Url property.
            Return Me.BeginInvoke("GetSiteUrl", New Object() {Url}, callback, asyncState)
        End Function

        Public Function EndGetSiteUrl(ByVal asyncResult As System.IAsyncResult, ByRef siteUrl As String, ByRef siteId As String) As UInteger
            Dim results() As Object = Me.EndInvoke(asyncResult)
            siteUrl = CType(results(1), String)
            siteId = CType(results(2), String)
            ' The UInteger status at index 0 is returned last, after both out values are set.
            Return CType(results(0), UInteger)
        End Function

        Public Overloads Sub GetSiteUrlAsync(ByVal Url As String)
            Me.GetSiteUrlAsync(Url, Nothing)
        End Sub

        Public Overloads Sub GetSiteUrlAsync(ByVal Url As String, ByVal userState As Object)
            If (Me.GetSiteUrlOperationCompleted Is Nothing) Then
                Me.GetSiteUrlOperationCompleted = AddressOf Me.OnGetSiteUrlOperationCompleted
            End If
            ' The endpoint used is the proxy's Url at the time the request is built. The Url
            ' argument only travels inside the request body.
            Me.InvokeAsync("GetSiteUrl", New Object() {Url}, Me.GetSiteUrlOperationCompleted, userState)
        End Sub

        Private Sub OnGetSiteUrlOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSiteUrlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSiteUrlCompleted(Me, New GetSiteUrlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub


        Public Shadows Event GetSiteUrlCompleted As GetSiteUrlCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetChanges", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetChanges(ByVal objectType As ObjectType, ByVal contentDatabaseId As String, ByRef LastChangeId As String, ByRef CurrentChangeId As String, ByVal Timeout As Integer, ByRef moreChanges As Boolean) As String
            ' LastChangeId and CurrentChangeId are sent and then overwritten from results(1) and
            ' results(2). moreChanges is never sent, only read back from index 3.
            Dim results() As Object = Me.Invoke("GetChanges", New Object() {objectType, contentDatabaseId, LastChangeId, CurrentChangeId, Timeout})
            ' Feeding these two variables into the next GetChanges call sends the service the ids
            ' this reply returned.
            LastChangeId = CType(results(1), String)
            CurrentChangeId = CType(results(2), String)
            moreChanges = CType(results(3), Boolean)
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' The change ids are ByVal here. Updated ids and moreChanges are available only from
        ''' EndGetChanges or the completed event.
        ''' </summary>
        Public Function BeginGetChanges(ByVal objectType As ObjectType, ByVal contentDatabaseId As String, ByVal LastChangeId As String, ByVal CurrentChangeId As String, ByVal Timeout As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Timeout here is the parameter, sent to the service as data. Inside these methods it
            ' hides the proxy's own Timeout property, so the request timeout itself is unchanged.
            Return Me.BeginInvoke("GetChanges", New Object() {objectType, contentDatabaseId, LastChangeId, CurrentChangeId, Timeout}, callback, asyncState)
        End Function

        Public Function EndGetChanges(ByVal asyncResult As System.IAsyncResult, ByRef LastChangeId As String, ByRef CurrentChangeId As String, ByRef moreChanges As Boolean) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            LastChangeId = CType(results(1), String)
            CurrentChangeId = CType(results(2), String)
            moreChanges = CType(results(3), Boolean)
            ' The change data string at index 0 is returned after all three out values are
            ' written.
            Return CType(results(0), String)
        End Function

        Public Overloads Sub GetChangesAsync(ByVal objectType As ObjectType, ByVal contentDatabaseId As String, ByVal LastChangeId As String, ByVal CurrentChangeId As String, ByVal Timeout As Integer)
            Me.GetChangesAsync(objectType, contentDatabaseId, LastChangeId, CurrentChangeId, Timeout, Nothing)
        End Sub

        Public Overloads Sub GetChangesAsync(ByVal objectType As ObjectType, ByVal contentDatabaseId As String, ByVal LastChangeId As String, ByVal CurrentChangeId As String, ByVal Timeout As Integer, ByVal userState As Object)
            If (Me.GetChangesOperationCompleted Is Nothing) Then
                Me.GetChangesOperationCompleted = AddressOf Me.OnGetChangesOperationCompleted
            End If
            ' Five inputs, matching the sync GetChanges. moreChanges has no slot because it is
            ' output only.
            Me.InvokeAsync("GetChanges", New Object() {objectType, contentDatabaseId, LastChangeId, CurrentChangeId, Timeout}, Me.GetChangesOperationCompleted, userState)
        End Sub

        Private Sub OnGetChangesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetChangesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers read the new change ids and moreChanges from the event args, since the
                ' async methods take the ids ByVal.
                RaiseEvent GetChangesCompleted(Me, New GetChangesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub


        Public Shadows Event GetChangesCompleted As GetChangesCompletedEventHandler

        ''' <summary>
        ''' userState must be the same object passed to the *Async call to cancel. A cancelled call
        ''' completes with Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' The base looks the pending call up by userState, so this works for any operation
            ' started with that object.
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        '''   Determines whether the specified url is local host.
        ''' </summary>
        ''' <param name="url">The url.</param>
        ''' <returns>
        '''   <c>true</c> if the specified url is local host; otherwise, <c>false</c>.
        ''' </returns>
        Private Function IsLocalHost(ByVal url As String) As Boolean
            ' A missing URL counts as not local, which keeps the constructor and Url setter from
            ' building a Uri out of it.
            If url Is Nothing OrElse url Is String.Empty Then Return False

            ' Throws UriFormatException for text that is not an absolute URI; neither this method
            ' nor the Url setter catches it.
            Dim uri As Uri = New Uri(url)
            If uri.Port >= 1024 AndAlso System.String.Compare(uri.Host, "localHost", StringComparison.OrdinalIgnoreCase) = 0 Then
                Return True
            Else
                Return False
            End If
        End Function
    End Class

End Namespace
