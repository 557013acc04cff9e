' SOAP proxies of SharePoint's People, Permissions and Authentication web services, the client side that the files
' call and do not hold, in the form of the other proxies of this part; the Forms proxy is the first commit's FormsSoapClient.

Namespace Pelvera.SharePoint.Remoting.PeopleManagement

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Web.Services.WebServiceBindingAttribute(Name:="PeopleSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>
    Public Class People
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration

        Private includeFormsAuthAcceptedHeaderField As Boolean

        Public Sub New()
            MyBase.New()
        End Sub

        Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            Dim request As System.Net.WebRequest = MyBase.GetWebRequest(uri)
            request.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", If(Me.includeFormsAuthAcceptedHeaderField, "t", "f"))
            Return request
        End Function

        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration.IncludeFormsAuthAcceptedHeader
            Set(ByVal value As Boolean)
                Me.includeFormsAuthAcceptedHeaderField = value
            End Set
        End Property

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/SearchPrincipals", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Function SearchPrincipals(ByVal searchText As String, ByVal maxResults As Integer, ByVal principalType As SPPrincipalType) As PrincipalInfo()
            Dim results() As Object = Me.Invoke("SearchPrincipals", New Object() {searchText, maxResults, principalType})
            Return CType(results(0), PrincipalInfo())
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/ResolvePrincipals", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Function ResolvePrincipals(ByVal principalKeys As String(), ByVal principalType As SPPrincipalType, ByVal addToUserInfoList As Boolean) As PrincipalInfo()
            Dim results() As Object = Me.Invoke("ResolvePrincipals", New Object() {principalKeys, principalType, addToUserInfoList})
            Return CType(results(0), PrincipalInfo())
        End Function

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.PermissionManagement

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Web.Services.WebServiceBindingAttribute(Name:="PermissionsSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/directory/")>
    Public Class Permissions
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration

        Private includeFormsAuthAcceptedHeaderField As Boolean

        Public Sub New()
            MyBase.New()
        End Sub

        Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            Dim request As System.Net.WebRequest = MyBase.GetWebRequest(uri)
            request.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", If(Me.includeFormsAuthAcceptedHeaderField, "t", "f"))
            Return request
        End Function

        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration.IncludeFormsAuthAcceptedHeader
            Set(ByVal value As Boolean)
                Me.includeFormsAuthAcceptedHeaderField = value
            End Set
        End Property

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetPermissionCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Function GetPermissionCollection(ByVal objectName As String, ByVal objectType As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetPermissionCollection", New Object() {objectName, objectType})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.AuthenticationManagement

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Web.Services.WebServiceBindingAttribute(Name:="AuthenticationSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>
    Public Class Authentication
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration

        Private includeFormsAuthAcceptedHeaderField As Boolean

        Public Sub New()
            MyBase.New()
        End Sub

        Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            Dim request As System.Net.WebRequest = MyBase.GetWebRequest(uri)
            request.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", If(Me.includeFormsAuthAcceptedHeaderField, "t", "f"))
            Return request
        End Function

        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration.IncludeFormsAuthAcceptedHeader
            Set(ByVal value As Boolean)
                Me.includeFormsAuthAcceptedHeaderField = value
            End Set
        End Property

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/Login", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Function Login(ByVal username As String, ByVal password As String) As LoginResult
            Dim results() As Object = Me.Invoke("Login", New Object() {username, password})
            Return CType(results(0), LoginResult)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/Mode", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Function Mode() As AuthenticationMode
            Dim results() As Object = Me.Invoke("Mode", New Object(-1) {})
            Return CType(results(0), AuthenticationMode)
        End Function

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.FormsManagement

    ''' <summary>The Forms web service proxy: the first commit's FormsSoapProxies.FormsSoapClient (the copy's name), under
    ''' the name SPList and SoapRequestManager call.</summary>
    Public Class Forms
        Inherits Global.FormsSoapProxies.FormsSoapClient
    End Class

End Namespace

