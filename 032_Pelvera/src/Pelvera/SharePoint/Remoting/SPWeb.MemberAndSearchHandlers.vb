' Holds the helper types a SharePoint site object uses for remote requests, plus several
' standalone data classes. The nested handlers in SPWeb each answer one kind of request:
' MemberSearchHandler turns a user or group data row into an SPUser or SPGroup, the two search
' classes supply the site URL and open a search service, and MemberCollectHandler receives
' collected members through OnCollect and appends them to a collection the caller supplied.
' SPWebCollection works the same way for sub sites, adding one SPWeb per OnCollect callback.
' SPWebPart parses web part XML in two schema shapes and exports a copy whose GUID references are
' swapped for list titles. Its shared Handle2003ASPX rewraps a form-based ASPX page into a master
' page content block, while NavigationNodes, Templates and ListTemplate only hold values.
#Region "Imports"

Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.Windows.Application.Logging

#End Region

Namespace Pelvera.SharePoint.Remoting


  Partial Public Class SPWeb
      Implements IDisposable, IRemoteObject, ICopyable(Of SPWeb, XWebCreate, XWebUpdate)

#Region "Embedded classes."
      ''' <summary>
      ''' Explicit values pin each status to a fixed integer, so any code that stores or compares
      ''' these as numbers sees 0, 1 and 2.
      ''' </summary>
      Public Enum UserStatus
          Valid = 0
          Invalid = 1
          ErrorOccurred = 2
      End Enum

      '''<summary>
      ''' Single search request handler.
      ''' </summary>
      ''' <remarks></remarks>
      Partial Friend Class MemberSearchHandler
          Implements IMemberSearchRequest
          ''' <summary>
          ''' Site passed into the SPUser or SPGroup built from the row; it must be set before
          ''' DispatchMemberObject runs.
          ''' </summary>
          Private _parentWeb As SPWeb
          ''' <summary>
          ''' In the shown code this index is only written to the error log, as context for the row
          ''' that failed.
          ''' </summary>
          Private _idx As Integer
          ''' <summary>
          ''' Principal kind parsed from the row's Type column by DispatchMemberObject; it picks
          ''' which of User or Group gets built.
          ''' </summary>
          Private _userType As SPPrincipalType
          ''' <summary>
          ''' A single dispatch sets at most one of these two: _user for AD users and AD groups,
          ''' _group for SharePoint groups.
          ''' </summary>
          Private _user As SPUser
          Private _group As SPGroup

          ''' <summary>
          ''' Source row read by column name (Type, ID, Name, LoginName, Email, Description,
          ''' SiteAdmin, OwnerID); when it is Nothing, nothing is built.
          ''' </summary>
          Private _userRow As SiteUserGroup.UserGroupRow

          Private Sub DispatchMemberObject()
              If Not _userRow Is Nothing Then
                  _userType = SPPrincipalType.ADUser
                  Try
                      ' The Type column is read as text and parsed into the principal kind, and
                      ' that kind selects one of the branches below; any other kind builds neither
                      ' object.
                      Int32.TryParse(CStr(_userRow("Type")), _userType)
                      ' AD users and AD groups share one path and both become an SPUser; only the
                      ' isGroup flag tells them apart.
                      If _userType = SPPrincipalType.ADUser Or _userType = SPPrincipalType.ADGroup Then
                          Dim itemID As Int32 = -1
                          Dim itemName As String = String.Empty
                          Dim loginName As String = String.Empty
                          Dim itemEmail As String = String.Empty
                          Dim description As String = String.Empty
                          Dim isAdmin As Boolean = False
                          Dim isGroup As Boolean = False
                          Int32.TryParse(CStr(_userRow("ID")), itemID)
                          ' An unparsable ID makes Int32.TryParse write 0, so both a bad ID and
                          ' any non-positive ID skip creation and leave User as Nothing.
                          If itemID > 0 Then
                              itemName = _userRow("Name").ToString
                              loginName = _userRow("LoginName").ToString
                              itemEmail = _userRow("Email").ToString
                              description = _userRow("Description").ToString

                              ' Boolean.TryParse accepts only True or False text, ignoring case; a
                              ' SiteAdmin value of "1", for example, leaves isAdmin False.
                              Boolean.TryParse(CStr(_userRow("SiteAdmin")), isAdmin)

                              isGroup = _userType = SPPrincipalType.ADGroup

                              Dim userInfo As New XUser(itemID, "", itemName, loginName, itemEmail, description, isAdmin, isGroup)

                              _user = New SPUser(_parentWeb, userInfo)
                          End If
                      Else
                          ' Principal kinds other than AD user, AD group and SharePoint group
                          ' leave both User and Group as Nothing.
                          If _userType = SPPrincipalType.SharePointGroup Then

                              Dim groupId As Int32 = -1
                              Dim groupOwnerId As Int32 = -1
                              Dim groupName As String = String.Empty
                              Dim description As String = String.Empty


                              Int32.TryParse(CStr(_userRow("ID")), groupId)
                              Int32.TryParse(CStr(_userRow("OwnerID")), groupOwnerId)

                              ' Both IDs must be positive; e.g. ID 5 with an unparsable OwnerID
                              ' gives an owner of 0, so no group is built.
                              If groupId > 0 And groupOwnerId > 0 Then

                                  groupName = _userRow("Name").ToString
                                  description = _userRow("Description").ToString


                                  Dim pGroupInfo As New XGroup(groupId, groupName, description, groupOwnerId, True)

                                  _group = New SPGroup(_parentWeb, pGroupInfo)

                              End If

                          End If
                      End If
                  Catch ex As Exception
                      ' The exception is logged with the row index and not rethrown, so callers
                      ' find failures only by checking User and Group for Nothing.
                      ErrorLog.ActiveErrorLogWriter.WriteToLog("MemberSearchHandler", "DispatchMemberObject", _idx, ex.Message)

                  End Try
              End If
          End Sub

          ''' <summary>
          ''' Returns the parsed kind even when no User or Group was built, so check those for
          ''' Nothing before use.
          ''' </summary>
          Public ReadOnly Property PrincipalType() As SPPrincipalType
              Get
                  Return _userType
              End Get
          End Property

          Public ReadOnly Property User() As SPUser
              Get
                  Return _user
              End Get
          End Property

          Public ReadOnly Property Group() As SPGroup
              Get
                  Return _group
              End Get
          End Property
      End Class
      '''<summary>
      ''' Enterprise search service request.
      ''' </summary>
      ''' <remarks></remarks>
      Friend Class EnterpriseSearchServiceRequest
          Implements ISearchServiceRequest
          ''' <summary>
          ''' Site whose URL and request manager this request uses; it is only assigned by the
          ''' constructor.
          ''' </summary>
          Private _parentWeb As SPWeb = Nothing

          Friend Sub New(ByVal web As SPWeb)
              _parentWeb = web
          End Sub

          Public ReadOnly Property Url() As String Implements ISearchServiceRequest.Url
              Get
                  Return _parentWeb.Url
              End Get
          End Property

          ''' <summary>
          ''' Hands itself to the SOAP request manager to open the connection; any failure is logged
          ''' and rethrown as a RemotingException whose text carries only the original message.
          ''' </summary>
          Public Function ConnectService() As IService Implements ISearchServiceRequest.ConnectService
              Try
                  Return _parentWeb.RequestManager.Soap.ConnectSearchService(Me)
              Catch ex As Exception
                  ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "ConnectService", ex.Message)
                  Throw New RemotingException("ConnectService failed: " & ex.Message)
              End Try
          End Function

      End Class
      ''' <summary>
      ''' Same contract as EnterpriseSearchServiceRequest, but builds a SearchService directly
      ''' against this site's URL instead of going through the SOAP manager.
      ''' </summary>
      Friend Class SingleSiteSearchHandler
          Implements ISearchServiceRequest
          Private _parentWeb As SPWeb = Nothing

          Friend Sub New(ByVal web As SPWeb)
              _parentWeb = web
          End Sub

          Public ReadOnly Property Url() As String Implements ISearchServiceRequest.Url
              Get
                  Return _parentWeb.Url
              End Get
          End Property

          Public Function ConnectService() As IService Implements ISearchServiceRequest.ConnectService
              Try
                  ' Errors from the SearchService constructor go through the same log-and-wrap
                  ' handler as the enterprise request.
                  Return New SearchService(_parentWeb.RequestManager, _parentWeb.Url, SearchServiceType.EnterpriseSearch, True, Nothing)
              Catch ex As Exception
                  ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "ConnectService", ex.Message)
                  Throw New RemotingException("ConnectService failed: " & ex.Message)
              End Try
          End Function
      End Class


      ''' <summary>
      ''' Receives members one at a time and stores them in a collection the caller owns; the caller
      ''' sees the additions directly because the same collection reference is kept.
      ''' </summary>
      Friend Class MemberCollectHandler
          Implements IMemberCollectRequest

          Private _groupCollection As SPMemberCollection
          Private _parentWeb As SPWeb

          ''' <summary>
          ''' With the two-argument constructor Name stays empty and Type stays Web; only the
          ''' four-argument form sets both.
          ''' </summary>
          Private _groupName As String = String.Empty
          Private _defType As SoapRequestManager.DefinitionType = SoapRequestManager.DefinitionType.Web
          Friend Sub New(ByVal web As SPWeb, ByVal dataCollection As SPMemberCollection)
              _parentWeb = web
              _groupCollection = dataCollection
          End Sub

          Friend Sub New(ByVal web As SPWeb, ByVal definitionName As String, ByVal definitionType As SoapRequestManager.DefinitionType, ByVal dataCollection As SPMemberCollection)
              _parentWeb = web
              _groupCollection = dataCollection
              _groupName = definitionName
              _defType = definitionType
          End Sub

          ''' <summary>
          ''' Each callback must carry a MemberCollectRequestResult, or CType throws
          ''' InvalidCastException; members are appended in arrival order with no duplicate check.
          ''' </summary>
          Public Sub OnCollect(ByVal result As RequestResult) Implements IMemberCollectRequest.OnCollect
              _groupCollection.Add(New SPMember(CType(result, MemberCollectRequestResult)))
          End Sub

          Public ReadOnly Property Name() As String Implements IMemberCollectRequest.Name
              Get
                  Return _groupName
              End Get
          End Property

          Public ReadOnly Property Type() As SoapRequestManager.DefinitionType Implements IMemberCollectRequest.Type
              Get
                  Return _defType
              End Get
          End Property

          ''' <summary>
          ''' Read from the parent web on every access, so Family and Url reflect the web's current
          ''' state rather than values captured at construction.
          ''' </summary>
          Public ReadOnly Property Family() As SPVersionFamily Implements IMemberCollectRequest.Family
              Get
                  Return _parentWeb.Version.Family
              End Get
          End Property

          Public ReadOnly Property Url() As String Implements IMemberCollectRequest.Url
              Get
                  Return _parentWeb.Url
              End Get
          End Property
      End Class


#End Region
  End Class

  ''' <summary>
  ''' Represents a collection of the SharePoint sites.
  ''' </summary>
  ''' <remarks></remarks>
  Public Class SPWebCollection
      Inherits CollectionBase
      Implements IWebCollectRequest

#Region "Fields."

      ''' <summary>
      ''' Parent for every SPWeb built in OnCollect, and the source of the Url this collect request
      ''' reports.
      ''' </summary>
      Private _parentWebObj As SPWeb

#End Region

#Region "Constructors."

      Friend Sub New(ByVal parentWeb As SPWeb)
          _parentWebObj = parentWeb
      End Sub

#End Region

#Region "Public properties."

      ''' <summary>
      ''' Get the web instance collection.
      ''' </summary>
      ''' <param name="index"></param>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Default Public ReadOnly Property Item(ByVal index As Integer) As SPWeb
          Get
              ' An index outside the list makes the underlying ArrayList throw
              ' ArgumentOutOfRangeException.
              Return DirectCast(InnerList(index), SPWeb)
          End Get
      End Property

      ''' <summary>
      ''' Get a site instance from the collection by title.
      ''' </summary>
      ''' <param name="title"></param>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Default Public ReadOnly Property Item(ByVal title As String) As SPWeb
          Get
              ' Linear scan using String.Equals, which is case-sensitive and ordinal; returns the
              ' first web with exactly that title, or Nothing when none matches.
              Dim webObj As SPWeb = Nothing
              For Each web As SPWeb In InnerList
                  If web.Title.Equals(title) Then
                      webObj = web
                      Exit For
                  End If
              Next
              Return webObj
          End Get
      End Property

      ''' <summary>
      ''' Get the parent web.
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public ReadOnly Property ParentWeb() As SPWeb
          Get
              Return _parentWebObj
          End Get
      End Property

#End Region

#Region "Internal methods."

      ''' <summary>
      ''' Add a sub web to the internal collection list.
      ''' </summary>
      ''' <param name="webObj"></param>
      ''' <remarks></remarks>
      Private Function InternalAdd(ByVal webObj As SPWeb) As Integer
          ' Returns the ArrayList index of the new entry; webs with the same URL or title can be
          ' added more than once.
          Return InnerList.Add(webObj)
      End Function

#End Region

#Region "ICollectDataRequest Members"

      ''' <summary>
      ''' Called once per site the request reports; each result must be a WebRequestResult, and the
      ''' new SPWeb gets this collection's parent web as its parent.
      ''' </summary>
      Public Sub OnCollect(ByVal result As RequestResult) Implements IWebCollectRequest.OnCollect
          Dim webCollectResult As WebRequestResult = CType(result, WebRequestResult)
          Me.InternalAdd(New SPWeb(webCollectResult.Url, webCollectResult.Title, _parentWebObj))
      End Sub

      Public ReadOnly Property Url() As String Implements IWebCollectRequest.Url
          Get
              Return _parentWebObj.Url
          End Get
      End Property

#End Region

  End Class

  ''' <summary>
  ''' SharePoint web part.
  ''' </summary>
  ''' <remarks></remarks>
  Public Class SPWebPart

#Region "Fields for web part."
      'Importing the web part properties into the site.
      'uniqueid"5B664A63-08B0-44D2-800A-0F27F8812EB0"
      Private _id As Guid
      'Title is "Web Part Title"
      Private _title As String
      'Description"Web Part Description"
      Private _desc As String
      'typeName"Namespace.WebPartClass, %%asmver"
      Private _typeName As String
      ''' <summary>
      ''' Selects which XML shape SetAttributes and ExportWebPart read; SetAttributes treats any
      ''' value other than V3 as V2 and resets it to V2.
      ''' </summary>
      Private _version As SPWebPartVersionType
      'FrameType="None"
      Private _frameType As String
      'ZoneID'="ZoneID"
      Private _zoneID As String
      'PartOrder'="0"
      Private _partOrder As Integer
      'FrameState="Normal"
      Private _frameState As String
      'Height'="300"
      Private _height As String
      'Width'="200"
      Private _weight As String
      'AllowRemove'="false"
      Private _allowRemove As Boolean
      'AllowZoneChange'="false"
      Private _allowZoneChange As Boolean
      'AllowMinimize'="false"
      Private _allowMinimize As Boolean
      'AllowConnect"="true"
      Private _allowConnect As Boolean
      ''' <summary>
      ''' Filled from AllowEdit, AllowHide and HelpMode; _hidden comes from Hidden in V3 and from
      ''' the inverse of IsVisible in V2.
      ''' </summary>
      Private _allowEdit As Boolean
      Private _allowHide As Boolean
      Private _hidden As Boolean
      Private _helpMode As String
      'ConnectionID"Unique Connection Identifier"
      Private _connectionID As String
      'Direction"Both"
      Private _direction As String
      'ListName"{42446507-9D58-4451-B7EF-899316D5C1FA}"
      Private _listName As String
      'ListId" "{1BBAAF72-52E6-4796"
      Private _listID As String
      ''' <summary>
      ''' Only V3 XML (the WebId property) sets this; V2 parsing leaves it unchanged.
      ''' </summary>
      Private _webID As String
      'XmlDefinition That contains the view definition.
      Private _xmlDefinition As String
      ''' <summary>
      ''' For V3, the text after the first comma of the type name attribute; for V2, the Assembly
      ''' element.
      ''' </summary>
      Private _assembly As String
      'Webpart xml definition.
      Private _webpartXml As XmlDocument
      ''' <summary>
      ''' For V2 parts, ExportWebPart cuts absolute http links in these to their local path.
      ''' </summary>
      Private _detailLink As String
      Private _helpLink As String
      Private _list As SPList
      'LibraryGuid
      Private _libraryGuid As String
      'ViewId"{BAA570E9-B3FD-4561-9E1D-0AA883DB0A68}
      Private _viewID As String
      'Site instance.
      Private _containingWeb As SPWeb
      ''' <summary>
      ''' Distinct list identifiers this part refers to (names, braced IDs, library GUIDs), compared
      ''' ignoring case; it must be created before SetAttributes runs.
      ''' </summary>
      Private _listReferences As List(Of String)

      'Web part file.
      Private _partFile As Object

#End Region

#Region "Internal methods."

      'Parse the web part xml and get the properties.
      Private Sub SetAttributes()
          ' Requires _webpartXml to be loaded and _listReferences to exist. V3 parts keep their
          ' values as named properties under a properties element, while V2 parts keep them as
          ' child elements of the root.
          If _version = SPWebPartVersionType.V3 Then

              Dim typeNodes As XmlNodeList = _webpartXml.GetElementsByTagName("type")
              If typeNodes IsNot Nothing Then
                  Dim nameAttr As String = typeNodes(0).Attributes("name").Value
                  ' Splits at the first comma, which the name must contain or Substring throws;
                  ' 'Ns.Part, Asm, Version=1' gives type 'Ns.Part' and assembly ' Asm, Version=1'
                  ' with its leading space.
                  _typeName = nameAttr.Substring(0, nameAttr.IndexOf(","))
                  _assembly = nameAttr.Substring(nameAttr.IndexOf(",") + 1)
              End If

              Dim propertyNodes As XmlNodeList = _webpartXml.GetElementsByTagName("properties")

              If propertyNodes IsNot Nothing Then
                  _title = SPUtility.GetAttributeValueV3webparts(propertyNodes, "Title")
                  _desc = SPUtility.GetAttributeValueV3webparts(propertyNodes, "Description")
                  _frameType = SPUtility.GetAttributeValueV3webparts(propertyNodes, "FrameType")
                  _frameState = SPUtility.GetAttributeValueV3webparts(propertyNodes, "FrameState")
                  _height = SPUtility.GetAttributeValueV3webparts(propertyNodes, "Height")
                  _weight = SPUtility.GetAttributeValueV3webparts(propertyNodes, "Width")
                  _allowRemove = SPUtility.ConvertToBoolean(SPUtility.GetAttributeValueV3webparts(propertyNodes, "AllowRemove"), False)
                  _allowZoneChange = SPUtility.ConvertToBoolean(SPUtility.GetAttributeValueV3webparts(propertyNodes, "AllowZoneChange"), False)
                  _allowMinimize = SPUtility.ConvertToBoolean(SPUtility.GetAttributeValueV3webparts(propertyNodes, "AllowMinimize"), False)
                  _allowConnect = SPUtility.ConvertToBoolean(SPUtility.GetAttributeValueV3webparts(propertyNodes, "AllowConnect"), False)
                  _allowEdit = SPUtility.ConvertToBoolean(SPUtility.GetAttributeValueV3webparts(propertyNodes, "AllowEdit"), False)
                  _allowHide = SPUtility.ConvertToBoolean(SPUtility.GetAttributeValueV3webparts(propertyNodes, "AllowHide"), False)
                  _hidden = SPUtility.ConvertToBoolean(SPUtility.GetAttributeValueV3webparts(propertyNodes, "Hidden"), False)
                  _helpMode = SPUtility.GetAttributeValueV3webparts(propertyNodes, "HelpMode")
                  _connectionID = SPUtility.GetAttributeValueV3webparts(propertyNodes, "ConnectionID")
                  _direction = SPUtility.GetAttributeValueV3webparts(propertyNodes, "Direction")
                  _listName = SPUtility.GetAttributeValueV3webparts(propertyNodes, "ListName")
                  ' The ID is always wrapped in braces, so a missing ListId becomes "{}", the
                  ' exact value ExportWebPart later skips.
                  _listID = "{" & SPUtility.GetAttributeValueV3webparts(propertyNodes, "ListId") & "}"
                  _libraryGuid = SPUtility.GetAttributeValueV3webparts(propertyNodes, "LibraryGuid")
                  _viewID = SPUtility.GetAttributeValueV3webparts(propertyNodes, "ViewId")
                  _xmlDefinition = SPUtility.GetAttributeValueV3webparts(propertyNodes, "XmlDefinition")
                  _detailLink = SPUtility.GetAttributeValueV3webparts(propertyNodes, "DetailLink")
                  _helpLink = SPUtility.GetAttributeValueV3webparts(propertyNodes, "HelpLink")
                  _webID = SPUtility.GetAttributeValueV3webparts(propertyNodes, "WebId")
              End If


          Else
              'V2 version webparts
              _version = SPWebPartVersionType.V2
              ' Any non-V3 version has just been reset to V2, so ExportWebPart later takes the V2
              ' path for it; V2 values come from the root's child elements.
              _title = SPUtility.GetNodeValueAsString("Title", _webpartXml.DocumentElement)
              _desc = SPUtility.GetNodeValueAsString("Description", _webpartXml.DocumentElement)
              _typeName = SPUtility.GetNodeValueAsString("TypeName", _webpartXml.DocumentElement)
              _frameType = SPUtility.GetNodeValueAsString("FrameType", _webpartXml.DocumentElement)
              _zoneID = SPUtility.GetNodeValueAsString("ZoneID", _webpartXml.DocumentElement)
              ' A missing or non-numeric PartOrder leaves _partOrder at 0, because TryParse writes
              ' 0 when it fails; only V2 parts set ZoneID and PartOrder.
              Integer.TryParse(SPUtility.GetNodeValueAsString("PartOrder", _webpartXml.DocumentElement), _partOrder)
              _frameState = SPUtility.GetNodeValueAsString("FrameState", _webpartXml.DocumentElement)
              _height = SPUtility.GetNodeValueAsString("Height", _webpartXml.DocumentElement)
              _weight = SPUtility.GetNodeValueAsString("Width", _webpartXml.DocumentElement)
              _allowRemove = SPUtility.GetNodeValueAsBoolean("AllowRemove", _webpartXml.DocumentElement)
              _allowZoneChange = SPUtility.GetNodeValueAsBoolean("AllowZoneChange", _webpartXml.DocumentElement)
              _allowMinimize = SPUtility.GetNodeValueAsBoolean("AllowMinimize", _webpartXml.DocumentElement)
              _allowConnect = SPUtility.GetNodeValueAsBoolean("AllowConnect", _webpartXml.DocumentElement)
              _allowEdit = SPUtility.GetNodeValueAsBoolean("AllowEdit", _webpartXml.DocumentElement)
              _allowHide = SPUtility.GetNodeValueAsBoolean("AllowHide", _webpartXml.DocumentElement)
              ' V2 states visibility positively, so the flag is inverted: IsVisible read as True
              ' gives _hidden False, and the reverse.
              _hidden = Not SPUtility.GetNodeValueAsBoolean("IsVisible", _webpartXml.DocumentElement)
              _helpMode = SPUtility.GetNodeValueAsString("HelpMode", _webpartXml.DocumentElement)
              _connectionID = SPUtility.GetNodeValueAsString("ConnectionID", _webpartXml.DocumentElement)
              ' V2 names these elements Dir and ListViewXml, where V3 uses the Direction and
              ' XmlDefinition properties.
              _direction = SPUtility.GetNodeValueAsString("Dir", _webpartXml.DocumentElement)
              _listName = SPUtility.GetNodeValueAsString("ListName", _webpartXml.DocumentElement)
              _xmlDefinition = SPUtility.GetNodeValueAsString("ListViewXml", _webpartXml.DocumentElement)
              _assembly = SPUtility.GetNodeValueAsString("Assembly", _webpartXml.DocumentElement)
              _detailLink = SPUtility.GetNodeValueAsString("DetailLink", _webpartXml.DocumentElement)
              _helpLink = SPUtility.GetNodeValueAsString("HelpLink", _webpartXml.DocumentElement)
          End If

          ' Each reference is recorded once, ignoring case, so 'Docs' and 'DOCS' count as one;
          ' because the V3 braced ID is never empty, even "{}" is recorded when ListId is missing.
          If Not String.IsNullOrEmpty(_listName) AndAlso Not _listReferences.Contains(_listName, StringComparer.InvariantCultureIgnoreCase) Then
              _listReferences.Add(_listName)
          End If
          If Not String.IsNullOrEmpty(_listID) AndAlso Not _listReferences.Contains(_listID, StringComparer.InvariantCultureIgnoreCase) Then
              _listReferences.Add(_listID)
          End If
          If Not String.IsNullOrEmpty(_libraryGuid) AndAlso Not _listReferences.Contains(_libraryGuid, StringComparer.InvariantCultureIgnoreCase) Then
              _listReferences.Add(_libraryGuid)
          End If
      End Sub

      ''' <summary>
      ''' Works on a deep clone, so _webpartXml and the parsed fields stay as they were. List GUIDs
      ''' found through _containingWeb.Lists are replaced with list titles, and stored view
      ''' references with the view's current XML. Returns the clone's root element.
      ''' </summary>
      Public Function ExportWebPart() As XmlNode
          'Getting a copy web part xml.
          Dim updatedWebpartXml As XmlDocument = DirectCast(_webpartXml.Clone(), XmlDocument)
          If _version = SPWebPartVersionType.V2 Then
              Dim rootElement As XmlElement = updatedWebpartXml.DocumentElement
              ' _listName must parse as a GUID here, or New Guid throws FormatException; an empty
              ' GUID skips the ListName replacement.
              If Not String.IsNullOrEmpty(_listName) Then
                  Dim listGuid As New Guid(_listName)
                  If Not Guid.Equals(listGuid, Guid.Empty) Then
                      Dim listObject As SPList = _containingWeb.Lists(listGuid)
                      rootElement("ListName").InnerText = listObject.Title
                  End If

                  'Changing the xml definition.
                  If Not String.IsNullOrEmpty(_xmlDefinition) Then
                      Dim definitionXmlDoc As New XmlDocument
                      definitionXmlDoc.LoadXml(_xmlDefinition)
                      Dim viewList As SPList = _containingWeb.Lists(New Guid(_listName))
                      ' The stored view definition's Name attribute holds the view GUID; the
                      ' matching view's current XML replaces ListViewXml in the copy.
                      Dim viewGuid As New Guid(definitionXmlDoc.DocumentElement.Attributes("Name").Value)
                      If Not Guid.Equals(viewGuid, Guid.Empty) Then
                          Dim view As SPView = viewList.Views(viewGuid)

                          rootElement("ListViewXml").InnerText = view.Xml.OuterXml
                      End If
                  End If
              End If

              ' Links starting with http (case ignored) are reduced to Uri.LocalPath, dropping
              ' scheme, host and query string; relative links are left as they are.
              If Not String.IsNullOrEmpty(_detailLink) AndAlso _detailLink.StartsWith("http", StringComparison.InvariantCultureIgnoreCase) Then
                  Dim detailUri As New Uri(_detailLink)
                  rootElement("DetailLink").InnerText = detailUri.LocalPath
              End If
              If Not String.IsNullOrEmpty(_helpLink) AndAlso _helpLink.StartsWith("http", StringComparison.InvariantCultureIgnoreCase) Then
                  Dim helpUri As New Uri(_helpLink)
                  rootElement("HelpLink").InnerText = helpUri.LocalPath
              End If
          Else
              ' V3 values sit under properties, so replacements go through
              ' SetAttributeValueV3webparts rather than the root's child elements.
              Dim properyNodes As XmlNodeList = updatedWebpartXml.GetElementsByTagName("properties")
              ' "{}" is what SetAttributes stores for a part without a ListId, so it is skipped
              ' along with empty values.
              If Not String.IsNullOrEmpty(_listID) AndAlso _listID <> "{}" Then
                  Dim listGuid As New Guid(_listID)
                  If Not Guid.Equals(listGuid, Guid.Empty) Then
                      Dim listObject As SPList = _containingWeb.Lists(listGuid)
                      SPUtility.SetAttributeValueV3webparts(properyNodes, "ListId", listObject.Title)
                  End If
              End If
              If Not String.IsNullOrEmpty(_listName) Then
                  Dim listGuid As New Guid(_listName)
                  If Not Guid.Equals(listGuid, Guid.Empty) Then
                      Dim listObject As SPList = _containingWeb.Lists(listGuid)
                      SPUtility.SetAttributeValueV3webparts(properyNodes, "ListName", listObject.Title)
                  End If
              End If

              ' A present library GUID is replaced by the library's title, and a stored ViewId
              ' writes that library view's XML into XmlDefinition.
              If Not String.IsNullOrEmpty(_libraryGuid) Then
                  Dim libraryGuid As New Guid(_libraryGuid)
                  If Not Guid.Equals(libraryGuid, Guid.Empty) Then
                      Dim listObject As SPList = _containingWeb.Lists(libraryGuid)
                      SPUtility.SetAttributeValueV3webparts(properyNodes, "LibraryGuid", listObject.Title)

                  End If
                  If Not String.IsNullOrEmpty(_viewID) Then
                      If Not Guid.Equals(libraryGuid, Guid.Empty) Then
                          Dim listObject As SPList = _containingWeb.Lists(_libraryGuid)
                          Dim viewObject As SPView = listObject.Views(_viewID)
                          SPUtility.SetAttributeValueV3webparts(properyNodes, "XmlDefinition", viewObject.Xml.OuterXml)
                      End If

                  End If
              End If
          End If

          Return updatedWebpartXml.DocumentElement
      End Function

      ''' <summary>
      ''' Turns a page built around a form element into a master page content page: directives are
      ''' kept, the markup between the form tags is wrapped in a PlaceHolderMain content control,
      ''' and the result comes back as a new UTF-8 MemoryStream. contentStream must be a seekable
      ''' Stream; when either form tag is missing, the same stream object is returned.
      ''' </summary>
      Public Shared Function Handle2003ASPX(ByVal contentStream As Object) As Stream
          Dim strStream As Stream = DirectCast(contentStream, Stream)
          strStream.Position = 0
          Dim sr As New StreamReader(strStream, System.Text.Encoding.UTF8)
          'Extract the contents from a ASPX page.
          Dim content As String = sr.ReadToEnd()
          Dim contentBody As String = String.Empty
          Dim pageHeader As String = String.Empty
          Dim pageOtherTags As String = String.Empty

          Dim regOptions As RegexOptions = (RegexOptions.[Compiled] Or RegexOptions.CultureInvariant Or RegexOptions.IgnoreCase)

          'We need top gather the contents inside form objects as in 2007 master pages the width and position of the controls will be set by 'the master page itself. So placing any thing after outside the place holder will result in display errors.
          'So we are moving every other part(inside the form tags) of the page into the placeholderMain place holder of 2007.
          Dim startFormPattern As New Regex("<form (.*?)>", regOptions)
          Dim endFormPattern As New Regex("</form(.*?)>", regOptions)
          Dim pagePattern As New Regex("<%@\s*Page(.*?)%>", regOptions)
          Dim assemblyPattern As New Regex("<%@\s*Assembly(.*?)%>", regOptions)
          Dim importPattern As New Regex("<%@\s*Import(.*?)%>", regOptions)
          Dim registerPattern As New Regex("<%@\s*Register(.*?)%>", regOptions)

          ' Only the first opening and first closing form tags are used; the opening pattern needs
          ' a space after 'form', so a bare '<form>' does not match and the page is not rewritten.
          Dim startFormMatch As Match = startFormPattern.Match(content)
          Dim endFormMatch As Match = endFormPattern.Match(content)
          Dim contentStartTag As String = " <asp:Content ContentPlaceHolderId=""PlaceHolderMain"" runat=""server"">"
          Dim contentEndTag As String = "</asp:Content>"
          If startFormMatch.Success AndAlso endFormMatch.Success Then
              'Replace the page tag with master page file.
              If pagePattern.Match(content).Success Then
                  pageHeader = content.Substring(pagePattern.Match(content).Index, pagePattern.Match(content).Length)
                  ' Inserts the master page attribute before the closing delimiter; '<%@ Page
                  ' Language="C#" %>' becomes '<%@ Page Language="C#"
                  ' MasterPageFile="~masterurl/default.master" %>'.
                  pageHeader = pageHeader.Replace("%>", " MasterPageFile=""~masterurl/default.master"" %>")

                  'assembly tags
                  If assemblyPattern.Match(content).Success Then
                      ' Directives are regrouped by kind (Assembly, then Import, then Register,
                      ' each in page order) and all placed after the Page directive.
                      For Each tagMatch As Match In assemblyPattern.Matches(content)
                          pageOtherTags += content.Substring(tagMatch.Groups(0).Index, tagMatch.Groups(0).Length)
                      Next

                  End If

                  'Import tags
                  If importPattern.Match(content).Success Then
                      For Each tagMatch As Match In importPattern.Matches(content)
                          pageOtherTags += content.Substring(tagMatch.Groups(0).Index, tagMatch.Groups(0).Length)
                      Next

                  End If

                  'register tags
                  If registerPattern.Match(content).Success Then
                      For Each tagMatch As Match In registerPattern.Matches(content)
                          pageOtherTags += content.Substring(tagMatch.Groups(0).Index, tagMatch.Groups(0).Length)
                      Next

                  End If

                  pageOtherTags = pageHeader & pageOtherTags

              End If
              ' Takes only the text strictly between the end of the opening form tag and the start
              ' of the closing one; '<form id="f">X</form>' yields 'X', and everything outside the
              ' form is dropped.
              contentBody = content.Substring(startFormMatch.Index + startFormMatch.Length, endFormMatch.Index - (startFormMatch.Index + startFormMatch.Length))
              'content is equal to an 'aspx page whose all the contents are surrounded by a html content object with ContentPlaceHolderId='PlaceHolderMain'
              content = pageOtherTags & contentStartTag & contentBody & contentEndTag

              'Convert the string back to stream.
              Dim contentbytes As Byte() = System.Text.Encoding.UTF8.GetBytes(content)
              ' Encoding.UTF8.GetBytes writes no byte order mark, and the new stream starts at
              ' position 0 in place of the original.
              strStream = New MemoryStream(contentbytes)

          End If

          Return strStream
      End Function
#End Region

#Region "Public properties."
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
      Public ReadOnly Property FileUrl() As String
          Get
              ' _partFile is held as Object and converted with CStr on every read, so it must hold
              ' a value that converts to String.
              Return CStr(_partFile)
          End Get
      End Property
#End Region

  End Class

  ''' <summary>
  ''' Represents a gloabl navigation node.
  ''' </summary>
  ''' <remarks></remarks>
  Public Class NavigationNodes

#Region "Fields."
      Private _title As String = String.Empty
      Private _url As String = String.Empty
      ''' <summary>
      ''' The constructor stores the caller's list itself, so later changes to that list show up in
      ''' ChildNodes.
      ''' </summary>
      Private _childNodes As List(Of NavigationNodes)
      ''' <summary>
      ''' Sort key for menu position; this class applies no ordering itself.
      ''' </summary>
      Private _menuOrder As Integer
#End Region

#Region "Constructors."

      ''' <summary>
      ''' Creates a navigation node.
      ''' </summary>
      ''' <remarks></remarks>
      Public Sub New(ByVal title As String, ByVal url As String, ByVal childNodes As List(Of NavigationNodes), ByVal order As Integer)
          Me._title = title
          Me._url = url
          Me._childNodes = childNodes
          Me._menuOrder = order
      End Sub

#End Region

#Region "Public properties."
      ''' <summary>
      ''' Get the title of the node.
      ''' </summary>
      Public Property Title() As String
          Get
              Return _title
          End Get
          Set(ByVal value As String)
              _title = value
          End Set
      End Property

      ''' <summary>
      ''' Get the URL of the node.
      ''' </summary>
      Public Property Url() As String
          Get
              Return _url
          End Get
          Set(ByVal value As String)
              _url = value
          End Set
      End Property

      ''' <summary>
      ''' Get the child nodes.
      ''' </summary>
      Public Property ChildNodes() As List(Of NavigationNodes)
          Get
              Return _childNodes
          End Get
          Set(ByVal value As List(Of NavigationNodes))
              _childNodes = value
          End Set
      End Property

      ''' <summary>
      ''' Get the order of this node.
      ''' </summary>
      Public Property Order() As Integer
          Get
              Return _menuOrder
          End Get
          Set(ByVal value As Integer)
              _menuOrder = value
          End Set
      End Property

#End Region

  End Class

  ''' <summary>
  ''' Plain value holder for a site template; the parameterless constructor leaves all three fields
  ''' Nothing.
  ''' </summary>
  Public Class Templates
      Public TemplateName As String
      Public TemplateTitle As String
      Public TemplateDescription As String

      Public Sub New()

      End Sub


      Public Sub New(ByVal name As String, ByVal title As String, ByVal description As String)
          Me.TemplateName = name
          Me.TemplateTitle = title
          Me.TemplateDescription = description

      End Sub


  End Class

  ''' <summary>
  ''' Plain value holder for a list template; the five-argument constructor takes the numeric type
  ''' first, unlike the field order, and the parameterless one leaves the strings Nothing and
  ''' TemplateType 0.
  ''' </summary>
  Public Class ListTemplate
      Public TemplateDisplayName As String
      Public TemplateType As Int32
      Public TemlateName As String
      Public TemplateBaseType As String
      Public TemplateFeatureId As String

      Public Sub New()

      End Sub

      Public Sub New(ByVal type As Int32, ByVal displayName As String, ByVal name As String, ByVal baseType As String, ByVal featureId As String)
          Me.TemplateType = type
          Me.TemplateDisplayName = displayName
          Me.TemlateName = name
          Me.TemplateBaseType = baseType
          Me.TemplateFeatureId = featureId

      End Sub

  End Class

End Namespace
