' Classes of the remote object model that its files use and do not hold; written from their
' callers in this part.
Imports System.Net
Imports System.Xml
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.SharePoint.Remoting

    ''' <summary>A user or group of a site, known by its member ID.</summary>
    Public Class SPMember

        Private ReadOnly _id As Integer

        Protected Friend Sub New(ByVal id As Integer)
            _id = id
        End Sub

        Friend Sub New(ByVal member As MemberCollectRequestResult)
            Me.New(member.ID)
            _name = member.UserName
        End Sub

        Private ReadOnly _name As String

        ''' <summary>Name of a member that came from a member collect request; empty otherwise.</summary>
        Public ReadOnly Property MemberName() As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property ID() As Integer
            Get
                Return _id
            End Get
        End Property

    End Class

    ''' <summary>URL, kind and item ID of an object found by a column value or a query.</summary>
    Public Class RelativeUrlDetails

        Public Sub New()
        End Sub

        Public Sub New(ByVal relativeUrl As String, ByVal urlType As RemoteObjectType, ByVal itemID As Integer)
            Me.RelativeUrl = relativeUrl
            Me.UrlType = urlType
            Me.ItemID = itemID
        End Sub

        Public Property RelativeUrl() As String = String.Empty
        Public Property UrlType() As RemoteObjectType = RemoteObjectType.Unknown
        Public Property ItemID() As Integer

    End Class

    Public Delegate Function ExcludeFilterHandler(ByVal value As String) As Boolean

    ''' <summary>Attachment URLs of a list item; filled through the request manager.</summary>
    Public Class SPAttachmentCollection
        Inherits CollectionBase
        Implements IAttachmentCollectRequest

        Private ReadOnly _item As SPListItem

        Friend Sub New(ByVal item As SPListItem)
            _item = item
        End Sub

        Public ReadOnly Property Item() As SPListItem
            Get
                Return _item
            End Get
        End Property

        Default Public ReadOnly Property Url(ByVal index As Integer) As String
            Get
                Return CStr(InnerList(index))
            End Get
        End Property

        Public Function Add(ByVal url As String) As Integer
            Return InnerList.Add(url)
        End Function

        Private Sub OnCollect(ByVal result As RequestResult) Implements ICollectRequest.OnCollect
            If TypeOf result Is AttachmentRequestResult Then
                InnerList.Add(CType(result, AttachmentRequestResult).AttachmentUrl)
            End If
        End Sub

        Private ReadOnly Property WebUrl() As String Implements IAttachmentCollectRequest.Url
            Get
                Return _item.ParentWeb.Url
            End Get
        End Property

        Private ReadOnly Property ListGuid() As Guid Implements IAttachmentCollectRequest.ListGuid
            Get
                Return _item.ContainingList.ID
            End Get
        End Property

        Private ReadOnly Property ListItemID() As Integer Implements IAttachmentCollectRequest.ListItemID
            Get
                Return _item.ID
            End Get
        End Property

        Private ReadOnly Property ParentList() As SPList Implements IAttachmentCollectRequest.ParentList
            Get
                Return _item.ContainingList
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Portal area (SharePoint 2003) that a web stands for; its sub-areas are collected through
    ''' the request manager.
    ''' </summary>
    Public Class Area
        Implements IAreaCollectRequest

        Private ReadOnly _requestManager As HttpRequestManager
        Private ReadOnly _web As SPWeb
        Private ReadOnly _id As Guid
        Private ReadOnly _title As String
        Private ReadOnly _url As String
        Private _areas As List(Of Area)

        Public Sub New(ByVal requestManager As HttpRequestManager, ByVal web As SPWeb, ByVal id As Guid, ByVal title As String, ByVal url As String)
            _requestManager = requestManager
            _web = web
            _id = id
            _title = title
            _url = url
        End Sub

        Public ReadOnly Property ID() As Guid
            Get
                Return _id
            End Get
        End Property

        Public ReadOnly Property Title() As String
            Get
                Return _title
            End Get
        End Property

        Public ReadOnly Property Url() As String Implements IAreaCollectRequest.Url
            Get
                Return _url
            End Get
        End Property

        Public ReadOnly Property ParentWeb() As SPWeb
            Get
                Return _web
            End Get
        End Property

        Public ReadOnly Property Areas() As List(Of Area)
            Get
                If _areas Is Nothing Then
                    _areas = New List(Of Area)
                    _requestManager.SendRequest(RequestType.CollectSubArea, Me)
                End If
                Return _areas
            End Get
        End Property

        Private ReadOnly Property AreaGuid() As Guid Implements IAreaCollectRequest.AreaGuid
            Get
                Return _id
            End Get
        End Property

        Private Sub OnCollect(ByVal result As RequestResult) Implements ICollectRequest.OnCollect
            Dim areaResult As AreaRequestResult = CType(result, AreaRequestResult)
            _areas.Add(New Area(_requestManager, _web, areaResult.AreaGuid, areaResult.AreaName, areaResult.AreaUrl))
        End Sub

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.UI

    ''' <summary>List view column that knows how its values sort: the first commit's App.Lists.FieldColumnHeader
    ''' under the name this version's list view calls.</summary>
    Public Class SPColumnHeader
        Inherits App.Lists.FieldColumnHeader

        Public Sub New(ByVal text As String, ByVal width As Integer, ByVal columnType As SPFieldType)
            MyBase.New(text, width, columnType)
        End Sub

        Public ReadOnly Property ColumnType() As SPFieldType
            Get
                Return FieldType
            End Get
        End Property

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    ''' <summary>
    ''' Signs in to a forms-authenticated site through its Authentication web service and keeps
    ''' the session cookies for the later requests.
    ''' </summary>
    Public Class HyperlinkGenerator

        Private ReadOnly _cookies As New CookieContainer()

        Public Sub New(ByVal siteUrl As String, ByVal userName As String, ByVal password As String)
            Dim request As HttpWebRequest = CType(WebRequest.Create(siteUrl.TrimEnd("/"c) & "/_vti_bin/Authentication.asmx"), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "text/xml; charset=utf-8"
            request.Headers.Add("SOAPAction", "http://schemas.microsoft.com/sharepoint/soap/Login")
            request.CookieContainer = _cookies
            Dim envelope As New XmlDocument()
            envelope.LoadXml("<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><Login xmlns=""http://schemas.microsoft.com/sharepoint/soap/""><username/><password/></Login></soap:Body></soap:Envelope>")
            Dim login As XmlNode = envelope.DocumentElement.FirstChild.FirstChild
            login.ChildNodes(0).InnerText = userName
            login.ChildNodes(1).InnerText = password
            Dim body As Byte() = Text.Encoding.UTF8.GetBytes(envelope.OuterXml)
            request.ContentLength = body.Length
            Using stream As IO.Stream = request.GetRequestStream()
                stream.Write(body, 0, body.Length)
            End Using
            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                _cookies.Add(response.Cookies)
            End Using
        End Sub

        Public ReadOnly Property CookieContainer() As CookieContainer
            Get
                Return _cookies
            End Get
        End Property

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.LicenseVerificationService

    <System.ServiceModel.ServiceContractAttribute([Namespace]:="http://schemas.microsoft.com/officemarketplace/verificationagent/2011/03", ConfigurationName:="LicenseVerificationService.IVerificationService")>
    Public Interface IVerificationService

        <System.ServiceModel.OperationContractAttribute(Action:="http://schemas.microsoft.com/officemarketplace/verificationagent/2011/03/IVerificationService/VerifyEntitlementToken", ReplyAction:="http://schemas.microsoft.com/officemarketplace/verificationagent/2011/03/IVerificationService/VerifyEntitlementTokenResponse")>
        Function VerifyEntitlementToken(ByVal request As VerifyEntitlementTokenRequest) As VerifyEntitlementTokenResponse

        <System.ServiceModel.OperationContractAttribute(Action:="http://schemas.microsoft.com/officemarketplace/verificationagent/2011/03/IVerificationService/VerifyEntitlementTokenRest", ReplyAction:="http://schemas.microsoft.com/officemarketplace/verificationagent/2011/03/IVerificationService/VerifyEntitlementTokenRestResponse")>
        Function VerifyEntitlementTokenRest(ByVal token As String) As VerifyEntitlementTokenResponse

    End Interface

    <System.Runtime.Serialization.DataContractAttribute(Name:="VerifyEntitlementTokenResponse", [Namespace]:="http://schemas.datacontract.org/2004/07/Microsoft.OfficeMarketplace.ServicePlatform.VerificationAgent.Service.Contract")>
    Public Class VerifyEntitlementTokenResponse

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property IsValid() As Boolean

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property EntitlementType() As String

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.FormServiceManagement

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/office/infopath/2007/formsServices")>
    Public Class MessagesResponse

        Public Property Messages() As Message()

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.Admin

    Public Class GetLanguagesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private ReadOnly results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As XmlNode
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), XmlNode)
            End Get
        End Property

    End Class

    Public Class CreateSiteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private ReadOnly results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), String)
            End Get
        End Property

    End Class

End Namespace
