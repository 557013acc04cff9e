' Resolves lookup and user column values for an SPField against the remote site. It also probes
' whether lookup or reference caching is needed and builds the on-disk files for a per-field local
' cache. Before SharePoint 2010, lookups build CAML Query, ViewFields and QueryOptions nodes and
' call the lists.asmx GetListItems service; from 2010 on, they go through the request manager's
' CSOM helper. Errors are caught, logged and turned into a description string or a False result
' instead of being thrown. The nested LocalCacheProvider derives a cache folder from a root path,
' the list ID and the field ID, then writes an entity file, a DTD that declares it, and an XML
' document whose root only references that entity.
Imports System.Text
Imports System.Web
Imports System.Xml
Imports System.Web.Services.Protocols
Imports Pelvera.Windows.Application.Text
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.UserGroupManagement

Namespace Pelvera.SharePoint.Remoting

	Partial Public Class SPField
		Implements System.ICloneable, Pelvera.SharePoint.Remoting.RequestManagement.IRemoteObject, Pelvera.SharePoint.Remoting.RequestManagement.ICopyable(Of SPField, Pelvera.SharePoint.Remoting.Schema.FieldCreateSchema, Pelvera.SharePoint.Remoting.Schema.FieldCreateSchema)

#Region "Interfaces"

		''' <summary>
		''' Returns an empty string on success, otherwise a description prefixed with the field's
		''' display name. strUserType is filled by QueryUserID. Per the branches below, QueryUserID
		''' answers "-1" when nothing is found and "-2" when several users match.
		''' </summary>
		Friend Function GetUserDetailsByID(ByVal strUserID As String, ByRef strUserDetail As String, ByRef strUserType As String) As String
			Dim usergroupSvc As UserGroup = Nothing
			Dim ResponseDescription As String = String.Empty
			' Preset so the caller still sees "-1" when QueryUserID throws before assigning a
			' value.
			strUserDetail = "-1"
			Try
				strUserDetail = Me.ParentList.ParentWeb.QueryUserID(strUserID, Me.ParentList.UserValueType, strUserType)
				If strUserDetail = "-1" Then
					ResponseDescription = "[" & Me.DisplayName & "] - User or Group ID not found " & StringFormat.Quotes(strUserID)
				ElseIf strUserDetail = "-2" Then
					' The multiple-match marker is folded back to "-1", so callers test a single
					' failure value while the description still tells the two cases apart.
					strUserDetail = "-1"
					ResponseDescription = "[" & Me.DisplayName & "] - Multiple User IDs found for " & StringFormat.Quotes(strUserID)
				End If
			Catch ex As SoapException
				' A SOAP fault carries the server's message in Detail, so that text is reported
				' together with the quoted ID.
				ResponseDescription = "[" & Me.DisplayName & "] - " & ex.Detail.InnerText & " " & StringFormat.Quotes(strUserID)
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetIDForUserGroup", ResponseDescription)
			Catch ex As Exception
				ResponseDescription = "[" & Me.DisplayName & "] - User or Group ID not found " & StringFormat.Quotes(strUserID)
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetIDForUserGroup", "User Lookup", ResponseDescription, ex.Message)
			Finally
				If Not usergroupSvc Is Nothing Then
					usergroupSvc.Dispose()
					usergroupSvc = Nothing
				End If
			End Try
			Return ResponseDescription
		End Function

		''' <summary>
		''' Turns a lookup item ID into the text of LookupShowField from the lookup list. Returns an
		''' empty string on success or a failure description, and strValue stays empty unless a
		''' value is resolved. When CanResolveColumnValue is False, both results stay empty. Input
		''' that is not numeric is treated as a display value already: it is kept only if
		''' GetIDForColumnValue returns no description. For example, "12" reads the show field of
		''' item 12, while "Sales" stays "Sales" only when that check passes.
		''' </summary>
		Friend Function GetColumnValueForID(ByVal strColumnID As String, ByRef strValue As String) As String
			Dim listsSvc As Lists = Nothing
			Dim ResponseDescription As String = String.Empty
			Dim strLookupString As String = String.Empty
			Dim strLookupFieldName As String = String.Empty
			strValue = String.Empty
			If Me.CanResolveColumnValue Then
				Dim NodeQuery As XmlNode
				Dim NodeViewFields As XmlNode
				Dim NodeQueryOptions As XmlNode
				Dim NodeResults As XmlNode
				Dim intColumnID As Integer = -1
				Dim xmlNewDocument As XmlDocument
				Dim XmlNodeLog As XmlDocument
				' Older servers are queried through the lists.asmx service; SharePoint 2010 and
				' later use the branch below.
				If Me.ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
					Try
						' Only a numeric ID can be looked up; any other text takes the
						' display-value path further down.
						If Int32.TryParse(strColumnID, intColumnID) Then
							' Both the list GUID and the show field are needed to build the query,
							' so a missing one yields a description instead of a remote call.
							If String.IsNullOrEmpty(Me.LookupListGuid) OrElse String.IsNullOrEmpty(Me.LookupShowField) Then
								ResponseDescription = "Unable to retrieve column value [" & Me.DisplayName & "] [" & strColumnID & "] due to insufficient information"
							Else
								xmlNewDocument = New XmlDocument()
								XmlNodeLog = New XmlDocument()
								' The ID is encoded before it is placed inside the CAML Value
								' element.
								strLookupString = HttpUtility.HtmlEncode(strColumnID)
								strLookupFieldName = Me.LookupShowField
								NodeQuery = xmlNewDocument.CreateElement("Query")
								' Matches the single item whose ID equals the given value.
								NodeQuery.InnerXml = "<Where><Eq><FieldRef Name=""ID"" /><Value Type=""Text"">" & strLookupString & "</Value></Eq></Where>"
								NodeViewFields = xmlNewDocument.CreateElement("ViewFields")
								' Only the show field is requested, so the response carries just
								' that column plus what the server always adds.
								NodeViewFields.InnerXml = "<FieldRef Name=""" & strLookupFieldName & """ />"
								NodeQueryOptions = xmlNewDocument.CreateElement("QueryOptions")
								' Excluding mandatory columns keeps the row small, and
								' RecursiveAll lets the query reach items that sit inside folders.
								NodeQueryOptions.InnerXml = "<IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns><ViewAttributes Scope=""RecursiveAll"" />"
								listsSvc = New Lists()
								' The service endpoint is derived from the parent web URL, so the
								' query runs against that web's copy of the list.
								listsSvc.Url = Me.ParentList.ParentWeb.Url & "/_vti_bin/lists.asmx"
								listsSvc.Credentials = Me.ParentList.ParentWeb.RequestManager.Credentials
								' Applied after Credentials is set so the request manager's
								' configuration is attached to this proxy before the call.
								Me.ParentList.ParentWeb.RequestManager.AssociateCredentialConfiguration(listsSvc, Me.ParentList.ParentWeb.Url)
								' A row limit of "1" is enough because item IDs match at most one
								' row.
								NodeResults = listsSvc.GetListItems(Me.LookupListGuid, Nothing, NodeQuery, NodeViewFields, "1", NodeQueryOptions, Nothing)
								' The result is reloaded as a document so its rs:data element can
								' be looked up by qualified name.
								XmlNodeLog.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" & NodeResults.OuterXml)
								Dim eleData As XmlElement
								eleData = XmlNodeLog.DocumentElement("rs:data")
								' Rowset attributes carry an "ows_" prefix, so a show field of
								' "Title" is read from "ows_Title".
								Dim attributeName As String = "ows_" & strLookupFieldName
								' Only the first row is examined; if it lacks the attribute,
								' strValue stays empty.
								For Each element As XmlElement In eleData.ChildNodes
									If element.HasAttribute(attributeName) Then
										strValue = element.Attributes(attributeName).Value
									End If
									Exit For
								Next element
							End If
						Else
							strValue = strColumnID
							If Not String.IsNullOrEmpty(Me.GetIDForColumnValue(strValue, strColumnID)) Then
								strValue = String.Empty
							End If
						End If
					Catch ex As SoapException
						' The server's fault text is combined with the field name and ID so the
						' log identifies which lookup failed.
						ResponseDescription = ex.Detail.InnerText & " [" & Me.DisplayName & "] [" & strColumnID & "] "
						ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetColumnValueForID", ResponseDescription, strColumnID, Me.LookupListGuid)
					Catch ex As Exception
						ResponseDescription = ex.Message & " [" & Me.DisplayName & "] [" & strColumnID & "] "
						ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetColumnValueForID", ResponseDescription)
					Finally
						If Not listsSvc Is Nothing Then
							listsSvc.Dispose()
							listsSvc = Nothing
						End If
						xmlNewDocument = Nothing
						XmlNodeLog = Nothing
						NodeViewFields = Nothing
						NodeQueryOptions = Nothing
						NodeQuery = Nothing
						NodeResults = Nothing
					End Try
				Else
					' Same rules as the branch above, but the remote query is done by the CSOM
					' helper instead of lists.asmx.
					Try
						strLookupFieldName = Me.LookupShowField
						strLookupString = HttpUtility.HtmlEncode(strColumnID)
						If Int32.TryParse(strColumnID, intColumnID) Then
							If String.IsNullOrEmpty(Me.LookupListGuid) OrElse String.IsNullOrEmpty(Me.LookupShowField) Then
								ResponseDescription = "Unable to retrieve column value [" & Me.DisplayName & "] [" & strColumnID & "] due to insufficient information"
							Else
								' The encoded ID, the parent web, the lookup list GUID and the
								' show field are everything the helper gets to locate the value.
								strValue = Me.ParentWeb.RequestManager.CSOM.GetColumnValueForID(strLookupString, Me.ParentWeb, Me.LookupListGuid, Me.LookupShowField)
							End If
						Else
							strValue = strColumnID
							If Not String.IsNullOrEmpty(Me.GetIDForColumnValue(strValue, strColumnID)) Then
								strValue = String.Empty
							End If
						End If
					Catch ex As SoapException
						ResponseDescription = ex.Detail.InnerText & " [" & Me.DisplayName & "] [" & strColumnID & "] "
						ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetColumnValueForID", ResponseDescription, strColumnID, Me.LookupListGuid)
					Catch ex As Exception
						ResponseDescription = ex.Message & " [" & Me.DisplayName & "] [" & strColumnID & "] "
						ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetColumnValueForID", ResponseDescription)
					Finally
						If Not listsSvc Is Nothing Then
							listsSvc.Dispose()
							listsSvc = Nothing
						End If
						xmlNewDocument = Nothing
						XmlNodeLog = Nothing
						NodeViewFields = Nothing
						NodeQueryOptions = Nothing
						NodeQuery = Nothing
						NodeResults = Nothing
					End Try
				End If
			End If
			Return ResponseDescription
		End Function

		''' <summary>
		''' Probes the lookup list with a query filtering LookupShowField on the text "1", limited
		''' to one row. Returns True only when the server answers with a SOAP fault whose last
		''' detail child has exactly the text "0x80070024". A successful response, missing lookup
		''' settings or any other error all give False.
		''' </summary>
		Friend Function DoesLookupCacheRequiredForCurrenContext() As Boolean
			Dim bExist As Boolean = False
			Dim listsSvc As Lists = Nothing
			Dim strMessage As String = String.Empty
			Dim strLookupString As String = String.Empty
			' Fixed probe value; whether a row matches does not affect the result, only whether
			' the server rejects the query.
			Dim intColumnID As String = "1"
			Dim intEquivalentValue As String = "-1"
			Dim strLookupDocument As XmlDocument
			Dim xmlNewDocument As XmlDocument
			Dim NodeQuery As XmlNode
			Dim NodeViewFields As XmlNode
			Dim NodeQueryOptions As XmlNode
			Dim NodeResults As XmlNode
			Try
				If String.IsNullOrEmpty(Me.LookupListGuid) OrElse String.IsNullOrEmpty(Me.LookupShowField) Then
					bExist = False
				Else
					strLookupDocument = New XmlDocument()
					xmlNewDocument = New XmlDocument()
					strLookupString = HttpUtility.HtmlEncode(intColumnID)
					NodeQuery = strLookupDocument.CreateElement("Query")
					' The filter is on the show field rather than on ID, so the server has to
					' evaluate a condition on that column.
					NodeQuery.InnerXml = "<Where><Eq><FieldRef Name=""" & Me.LookupShowField & """ /><Value Type=""Text"">" & strLookupString & "</Value></Eq></Where>"
					NodeViewFields = strLookupDocument.CreateElement("ViewFields")
					NodeViewFields.InnerXml = "<FieldRef Name='ID' />"
					NodeQueryOptions = strLookupDocument.CreateElement("QueryOptions")
					NodeQueryOptions.InnerXml = "<IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns><ViewAttributes Scope=""RecursiveAll"" />"
					listsSvc = New Lists()
					listsSvc.Url = Me.ParentList.ParentWeb.Url & "/_vti_bin/lists.asmx"
					listsSvc.Credentials = Me.ParentList.ParentWeb.RequestManager.Credentials
					Me.ParentList.ParentWeb.RequestManager.AssociateCredentialConfiguration(listsSvc, Me.ParentList.ParentWeb.Url)
					NodeResults = listsSvc.GetListItems(Me.LookupListGuid, Nothing, NodeQuery, NodeViewFields, "1", NodeQueryOptions, Nothing)
					xmlNewDocument.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" & NodeResults.OuterXml)
					Dim eleData As XmlElement
					eleData = xmlNewDocument.DocumentElement("rs:data")
					For Each element As XmlElement In eleData.ChildNodes
						intEquivalentValue = element.Attributes("ows_ID").Value
						Exit For
					Next element
				End If
			Catch ex As SoapException
				strMessage = ex.Detail.InnerText & " [" & Me.DisplayName & "] [" & intColumnID & "] "
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "DoesLookupCacheRequiredForCurrenContext", strMessage)
				' The error code is taken from the last child of the fault detail and compared as
				' exact text.
				Dim errorDetails As XmlElement = CType(ex.Detail.LastChild, XmlElement)
				If Not errorDetails Is Nothing Then
					Dim strErrorCode As String = errorDetails.InnerText
					If strErrorCode = "0x80070024" Then
						bExist = True
					End If
				End If
			Catch ex As Exception
				' Non-SOAP failures, such as a network error, are logged and count as no caching
				' required.
				bExist = False
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "DoesLookupCacheRequiredForCurrenContext", ex.Message)
			Finally
				If Not listsSvc Is Nothing Then
					listsSvc.Dispose()
					listsSvc = Nothing
				End If
				strLookupDocument = Nothing
				xmlNewDocument = Nothing
				NodeViewFields = Nothing
				NodeQueryOptions = Nothing
				NodeQuery = Nothing
				NodeResults = Nothing
			End Try
			Return bExist
		End Function

		''' <summary>
		''' Same probe and True rule as the lookup check, but it targets this field's own parent
		''' list and filters on this field's InternalName. There is no guard for missing settings,
		''' so nothing is skipped before the remote call.
		''' </summary>
		Friend Function DoesReferenceCacheRequiredForCurrenContext() As Boolean
			Dim bExist As Boolean = False
			Dim listsSvc As Lists = Nothing
			Dim strMessage As String = String.Empty
			Dim strLookupString As String = String.Empty
			Dim intColumnID As String = "1"
			Dim intEquivalentValue As String = "-1"
			Dim strLookupDocument As XmlDocument
			Dim xmlNewDocument As XmlDocument
			Dim NodeQuery As XmlNode
			Dim NodeViewFields As XmlNode
			Dim NodeQueryOptions As XmlNode
			Dim NodeResults As XmlNode
			Try
				strLookupDocument = New XmlDocument()
				xmlNewDocument = New XmlDocument()
				strLookupString = HttpUtility.HtmlEncode(intColumnID)
				NodeQuery = strLookupDocument.CreateElement("Query")
				NodeQuery.InnerXml = "<Where><Eq><FieldRef Name=""" & Me.InternalName & """ /><Value Type=""Text"">" & strLookupString & "</Value></Eq></Where>"
				NodeViewFields = strLookupDocument.CreateElement("ViewFields")
				NodeViewFields.InnerXml = "<FieldRef Name='ID' />"
				NodeQueryOptions = strLookupDocument.CreateElement("QueryOptions")
				NodeQueryOptions.InnerXml = "<IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns><ViewAttributes Scope=""RecursiveAll"" />"
				listsSvc = New Lists()
				listsSvc.Url = Me.ParentList.ParentWeb.Url & "/_vti_bin/lists.asmx"
				listsSvc.Credentials = Me.ParentList.ParentWeb.RequestManager.Credentials
				Me.ParentList.ParentWeb.RequestManager.AssociateCredentialConfiguration(listsSvc, Me.ParentList.ParentWeb.Url)
				' The parent list is addressed by its ID, unlike the lookup probe, which uses
				' LookupListGuid.
				NodeResults = listsSvc.GetListItems(Me.ParentList.ID.ToString(), Nothing, NodeQuery, NodeViewFields, "1", NodeQueryOptions, Nothing)
				xmlNewDocument.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" & NodeResults.OuterXml)
				Dim eleData As XmlElement
				eleData = xmlNewDocument.DocumentElement("rs:data")
				For Each element As XmlElement In eleData.ChildNodes
					intEquivalentValue = element.Attributes("ows_ID").Value
					Exit For
				Next element
			Catch ex As SoapException
				strMessage = ex.Detail.InnerText & " [" & Me.DisplayName & "] [" & intColumnID & "] "
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "DoesReferenceCacheRequiredForCurrenContext", strMessage)
				Dim errorDetails As XmlElement = CType(ex.Detail.LastChild, XmlElement)
				If Not errorDetails Is Nothing Then
					Dim strErrorCode As String = errorDetails.InnerText
					If strErrorCode = "0x80070024" Then
						bExist = True
					End If
				End If
			Catch ex As Exception
				bExist = False
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "DoesReferenceCacheRequiredForCurrenContext", ex.Message)
			Finally
				If Not listsSvc Is Nothing Then
					listsSvc.Dispose()
					listsSvc = Nothing
				End If
				strLookupDocument = Nothing
				xmlNewDocument = Nothing
				NodeViewFields = Nothing
				NodeQueryOptions = Nothing
				NodeQuery = Nothing
				NodeResults = Nothing
			End Try
			Return bExist
		End Function

		''' <summary>
		''' On SharePoint 2010 and later, asks the CSOM helper for the client web at the parent web
		''' URL and returns that web's ID. On older versions, it follows ParentWeb links from
		''' currentWeb until it reaches a web without a parent and returns that ID. Any exception
		''' yields an empty string.
		''' </summary>
		Friend Function GetRootWebID(ByVal currentWeb As SPWeb) As String
			Dim rootWebID As String
			Try
				If Me.ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
					Dim clientParentWeb As SPWeb = CType(Me.RequestManager.CSOM.GetClientWebByWebUrlWithContext(Me.ParentWeb.Url), SPWeb)
					If Not clientParentWeb Is Nothing Then
						rootWebID = clientParentWeb.ID.ToString()
					End If
				Else
					If currentWeb.ParentWeb Is Nothing Then
						rootWebID = currentWeb.ID.ToString()
					Else
						' Recursion ends at the topmost web; for example, a site two levels deep
						' takes two recursive calls before returning the top web's ID.
						rootWebID = Me.GetRootWebID(currentWeb.ParentWeb)
					End If
				End If
			Catch ex As Exception
				rootWebID = String.Empty
			End Try
			Return rootWebID
		End Function

		''' <summary>
		''' Delegates to the SPField copy constructor, so what the clone carries over is decided
		''' there.
		''' </summary>
		Public Function Clone() As Object Implements System.ICloneable.Clone
			Dim otherSPField As New SPField(Me)
			Return otherSPField
		End Function

#End Region

#Region "Nested Classes"

		Partial Public Class LocalCacheProvider

#Region "Variables - Private"

			Private _spfield As SPField
			Private _list As SPList
			Private _requestManager As HttpRequestManager
			Private _cacheRootPath As String
			Private _cachePath As String
			Private _xmlWriter As System.IO.StreamWriter
			Private _xmlTextWriter As System.Xml.XmlTextWriter
			Private _entityStreamWriter As System.IO.StreamWriter
			Private _entityWriter As System.Xml.XmlTextWriter
			Private _dtdWriter As System.IO.StreamWriter
			Private _fileLocationDtd As String
			Private _fileLocationXml As String
			Private _fileLocationEntity As String
			''' <summary>
			''' Number of the entity file in use; it forms both the file name itemcache{n}.txt and
			''' the entity name entity{n}.
			''' </summary>
			Private _currentEntityReference As Integer
			''' <summary>
			''' Reset to 1 together with the current reference whenever a file set is prepared.
			''' </summary>
			Private _assignedEntityReference As Integer
			Private _sharePointColumnName As String
			Private _spColumnDisplayName As String
			Private _spColumnInternalName As String
			''' <summary>
			''' Built only when the field is not indexed and the list holds more items than the
			''' throttling limit; otherwise it stays Nothing.
			''' </summary>
			Private _query As SPQuery
			''' <summary>
			''' Set to True on construction.
			''' </summary>
			Private _canPerformCache As Boolean
			''' <summary>
			''' Starts as Guid.Empty on construction.
			''' </summary>
			Private _webID As Guid
			Private _excludeFilter As ExcludeFilterHandler

#End Region

#Region "Constructors"

			''' <summary>
			''' Initialize runs at once, so creating a provider for a SharePoint 2010 or later list
			''' creates the cache folder and files on disk.
			''' </summary>
			Friend Sub New(ByVal parent As SPField, ByVal cachePath As String)
				Me._spfield = parent
				Me._cacheRootPath = cachePath
				Me._canPerformCache = True
				Me._webID = Guid.Empty
				Me.Initialize()
			End Sub

#End Region

#Region "Methods - Private"

			Private Sub Initialize()
				Me._list = Me._spfield.ContainingList
				If Not Me._list Is Nothing Then
					Me._requestManager = Me._list.RequestManager
				End If
				Me._currentEntityReference = 1
				Me._assignedEntityReference = 1
				' Query setup and the file set are both skipped when there is no list or the
				' server is older than 2010, which leaves _cachePath unset.
				If Not Me._list Is Nothing AndAlso Me._list.ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
					Try
						Dim totalItems As Integer = Me._list.ItemCount
						Dim throttlingOperationCount As Integer = Me._list.MaxItemsPerThrottledOperation
						Dim isIndexed As Boolean = Me._spfield.Indexed
						Me._sharePointColumnName = Me._spfield.InternalName
						' For example, 6000 items with a limit of 5000 on an unindexed field build
						' the query; 4000 items only log a message.
						If Not isIndexed AndAlso totalItems > throttlingOperationCount Then
							Me._query = New SPQuery()
							' Requests the item ID plus this column, the two values the cache
							' needs per item.
							Me._query.ViewFields = "<FieldRef Name='ID'/><FieldRef Name=" & StringFormat.Quotes(Me._sharePointColumnName) & "/>"
							' Override='TRUE' replaces any view ordering with descending ID.
							Me._query.Query = "<OrderBy Override='TRUE'><FieldRef Name='ID' Ascending='FALSE' /></OrderBy>"
							' Recursive scope makes the query include items inside folders.
							Me._query.RecursiveScope = True
						Else
							ErrorLog.ActiveErrorLogWriter.WriteToLog("LocalCacheProvider", "Initialize", "It seems there is no need to have local caching")
						End If
					Catch ex As Exception
						ErrorLog.ActiveErrorLogWriter.WriteToLog("LocalCacheProvider", "Initialize", ex.Message)
					End Try
					Dim listID As String = String.Empty
					Dim fieldID As String = String.Empty
					Try
						listID = Me._list.ID.ToString()
						fieldID = Me._spfield.ID.ToString()
						' The folder becomes root\listID\fieldID, so each field of each list gets
						' its own cache directory.
						Me._cachePath = Me._cacheRootPath
						Me._cachePath = System.IO.Path.Combine(Me._cachePath, listID)
						Me._cachePath = System.IO.Path.Combine(Me._cachePath, fieldID)
						If Not System.IO.Directory.Exists(Me._cachePath) Then
							System.IO.Directory.CreateDirectory(Me._cachePath)
						End If
						' PrepareXmlFileSet sets the three paths that the following calls write
						' to, so it has to run first.
						Me.PrepareXmlFileSet()
						Me.CreateNewEntityFile()
						Me.CreateDtdFile()
						Me.CreateXmlFile()
					Catch ex As Exception
						ErrorLog.ActiveErrorLogWriter.WriteToLog("LocalCacheProvider", "OnPrepareCollect", ex.Message)
					Finally
						' Logged in Finally so the target path is recorded even when preparing the
						' files failed.
						ErrorLog.ActiveErrorLogWriter.WriteToLog("LocalCacheProvider", "OnPrepareCollect", "Target Cache Path", Me._cachePath, Me._spfield.Title)
					End Try
				End If
			End Sub

			''' <summary>
			''' Resets both counters to 1, so the first entity file is itemcache1.txt. The XML and
			''' DTD names are fixed, so a new provider for the same field overwrites them.
			''' </summary>
			Private Sub PrepareXmlFileSet()
				Try
					Me._currentEntityReference = 1
					Me._assignedEntityReference = 1
					Me._fileLocationXml = System.IO.Path.Combine(Me._cachePath, "itemcache.xml")
					Me._fileLocationDtd = System.IO.Path.Combine(Me._cachePath, "itemcache.dtd")
					Me._fileLocationEntity = System.IO.Path.Combine(Me._cachePath, String.Format("itemcache{0}.txt", Me._currentEntityReference))
				Catch ex As Exception
					ErrorLog.ActiveErrorLogWriter.WriteToLog("LocalCacheProvider", "PrepareXmlFileSet", ex.Message)
				End Try
			End Sub

			''' <summary>
			''' Overwrites the XML file. Its DOCTYPE points to the DTD's full path, and its root
			''' IncrementalLocalCache holds only an entity reference, so a parser that processes the
			''' DTD pulls the items in from the entity file.
			''' </summary>
			Private Sub CreateXmlFile()
				Try
					Me._xmlWriter = New System.IO.StreamWriter(Me._fileLocationXml, False, System.Text.Encoding.UTF8)
					Me._xmlTextWriter = New System.Xml.XmlTextWriter(Me._xmlWriter)
					Me._xmlTextWriter.Formatting = System.Xml.Formatting.Indented
					Me._xmlTextWriter.WriteStartDocument()
					Me._xmlTextWriter.WriteDocType("IncrementalLocalCache", Nothing, New System.IO.FileInfo(Me._fileLocationDtd).FullName, Nothing)
					Me._xmlTextWriter.WriteStartElement("IncrementalLocalCache")
					' With the counter at 1, this writes &entity1;, the entity declared in the
					' DTD.
					Me._xmlTextWriter.WriteEntityRef("entity" & Me._currentEntityReference)
					Me._xmlTextWriter.WriteEndElement()
					Me._xmlTextWriter.WriteEndDocument()
					Me._xmlTextWriter.Flush()
					' The writer is closed at once; the XML file is never rewritten while items
					' are collected.
					Me._xmlTextWriter.Close()
					Me._xmlTextWriter = Nothing
				Catch ex As Exception
					ErrorLog.ActiveErrorLogWriter.WriteToLog("LocalCacheProvider", "CreateNewXmlFile", "Unable to create a new xml cache file", ex.Message)
				End Try
			End Sub

			''' <summary>
			''' Overwrites the DTD. It declares IncrementalLocalCache as any number of Item elements
			''' and Item with the children URL, ID, IsFolder and Value. It then declares each child
			''' through WriteElementDeclaration and ends with the entity for the current entity
			''' file.
			''' </summary>
			Private Sub CreateDtdFile()
				Dim dtd As New System.Text.StringBuilder("<!ELEMENT Item (")
				Dim definition As New List(Of String)()
				Try
					definition.Add("URL")
					definition.Add("ID")
					definition.Add("IsFolder")
					definition.Add("Value")
					Me._dtdWriter = New System.IO.StreamWriter(Me._fileLocationDtd, False, System.Text.Encoding.UTF8)
					If Not Me._dtdWriter Is Nothing Then
						Me._dtdWriter.WriteLine("<!ELEMENT IncrementalLocalCache " & vbTab & "(Item*)>")
						' CleanLastTrail finishes the Item content model from the opening text and
						' the four child names.
						Me._dtdWriter.WriteLine(Me.CleanLastTrail(dtd, definition))
						definition.ForEach(AddressOf Me.WriteElementDeclaration)
						' The entity file is named without its folder, e.g. SYSTEM
						' "itemcache1.txt", so it resolves next to the DTD.
						Me._dtdWriter.WriteLine("<!ENTITY entity" & Me._currentEntityReference & " SYSTEM " & StringFormat.DoubleQuotes(New System.IO.FileInfo(Me._fileLocationEntity).Name) & ">")
						Me._dtdWriter.Flush()
						Me._dtdWriter.Close()
						Me._dtdWriter = Nothing
					End If
				Catch ex As Exception
					ErrorLog.ActiveErrorLogWriter.WriteToLog("LocalCacheProvider", "CreateDtdFile", ex.Message)
				End Try
			End Sub

			''' <summary>
			''' Opens the entity file in append mode and keeps both writers in fields for later item
			''' writing. Nothing is written yet, so the file may stay empty.
			''' </summary>
			Private Sub CreateNewEntityFile()
				Try
					Me._entityStreamWriter = New System.IO.StreamWriter(Me._fileLocationEntity, True, System.Text.Encoding.UTF8)
					Me._entityWriter = New System.Xml.XmlTextWriter(Me._entityStreamWriter)
					Me._entityWriter.Formatting = System.Xml.Formatting.Indented
					Me._entityWriter.Flush()
				Catch ex As Exception
					ErrorLog.ActiveErrorLogWriter.WriteToLog("LocalCacheProvider", "CreateNewEntityFile", ex.Message)
				End Try
			End Sub

			''' <summary>
			''' Reopens the DTD in append mode and adds an ENTITY declaration for the current
			''' counter and entity path, then moves on to the next entity file. For example, a
			''' counter of 2 with path itemcache2.txt adds entity2 pointing to itemcache2.txt.
			''' </summary>
			Private Sub UpdateWriterEntries()
				Try
					Me._dtdWriter = New System.IO.StreamWriter(Me._fileLocationDtd, True, System.Text.Encoding.UTF8)
					If Not Me._dtdWriter Is Nothing Then
						Me._dtdWriter.WriteLine("<!ENTITY entity" & Me._currentEntityReference & " SYSTEM " & StringFormat.DoubleQuotes(New System.IO.FileInfo(Me._fileLocationEntity).Name) & ">")
						Me._dtdWriter.Flush()
						Me._dtdWriter.Close()
						Me._dtdWriter = Nothing
						Me.CreateNextEntityFile()
					End If
				Catch ex As Exception
					ErrorLog.ActiveErrorLogWriter.WriteToLog("LocalCacheProvider", "UpdateWriterEntries", ex.Message)
				End Try
			End Sub

#End Region

		End Class

#End Region

	End Class

End Namespace
