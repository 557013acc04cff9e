' Represents one remote SharePoint list for sync and copy work. It holds the list's settings,
' which come from a list XML element or a client-object-model List, and it reaches the server
' through the owning SharePointWeb's RequestManager. Each call chooses between legacy SOAP
' services and the newer client collectors by version family. Fields, views, role assignments,
' effective permissions and the default content type load on first read and are then cached in
' fields. List content types are appended as id/name pairs to a per-user, per-web, per-list XML
' cache file, which the FindContentType lookups read back after EnsureSchemaLoaded has filled it
' once. CopyWebParts moves web parts between pages, remaps their list, web and URL references, and
' then replays the saved views on the target.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Globalization
Imports System.Web.Services.Protocols
Imports App.SharePointSync
Imports SharePointDefinition
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.Windows.Application.Logging
Imports spo = Microsoft.SharePoint.Client

Namespace SiteManagement
Partial Public Class ListDefinition
    Implements IDisposable, IRemoteObject, ICopyable(Of ListDefinition, ListCreateSchema, ListUpdateSchema)

    ''' <summary>
    ''' Handed to the status check in IsStatusValid. StatusMessage returns whatever this field holds
    ''' afterwards, and it is empty before the first check.
    ''' </summary>
    Private _statusMessage As String = ""
    ''' <summary>
    ''' Set after the first FindContentTypeById or FindContentTypeByName call has tried to fill the
    ''' cache file, even when that attempt failed. The cache is therefore filled at most once per
    ''' instance through the lookups, and later lookups read the file as it stands.
    ''' </summary>
    Private _contentTypeCacheLoaded As Boolean = False

    ''' <summary>
    ''' Gets or sets the DateTimeKind of date and time metadata values. By default UTC time is used.
    ''' </summary>
    Public Property DateTimeKind As System.DateTimeKind = System.DateTimeKind.Utc

    ''' <summary>
    ''' Holds the items collected through AddMethodItem. ClearMethodItems swaps in a new list
    ''' instead of emptying this one, so a reference taken earlier from MethodItems keeps the old
    ''' items.
    ''' </summary>
    Private _methodItems As List(Of XMethodListItem) = New List(Of XMethodListItem)
    Private _isCatalog As Boolean
    Private _allowMultiResponses As Boolean
    Private _listTemplateType As Integer
    Private _listTemplateName As String
    Private _baseType As Integer
    Private _createdDate As DateTime
    Private _defaultViewUrl As String
    Private _description As String
    Private _direction As String
    Private _documentTemplateUrl As String
    Private _rootFolderPath As String
    Private _enableAttachments As Boolean
    Private _contentTypesEnabled As Boolean
    Private _enableModeration As Boolean
    Private _isSearchable As Boolean
    Private _enableFolderCreation As Boolean
    Private _isRecycleBinEnabled As Boolean
    Private _listPageType As String
    Private _enableVersioning As Boolean
    Private _enableMinorVersions As Boolean
    Private _majorVersionLimit As Integer
    Private _majorWithMinorLimit As Integer
    ''' <summary>
    ''' Starts at Reader. GetUpdateSchema copies this value from a source list into
    ''' DraftVersionVisibility when the copy type is Equivalent.
    ''' </summary>
    Private _draftVisibility As DraftVisibilityType = DraftVisibilityType.Reader
    Private _allowContentTypes As Boolean = False
    ''' <summary>
    ''' Starts True. LastModifiedDate and RefreshListFlags pass this field to LoadListFlags together
    ''' with _allowContentTypes and the modified date.
    ''' </summary>
    Private _onQuickLaunch As Boolean = True
    ''' <summary>
    ''' Cached by EffectivePermissions after a successful fetch. Nothing means the value has not
    ''' been fetched yet or the web lacks the extended API.
    ''' </summary>
    Private _effectivePermissions As spo.BasePermissions
    Private _permissionsScope As String
    Private _securityPath As String
    Private _forceCheckout As Boolean
    Private _defaultEditForm As String
    Private _defaultDisplayForm As String
    Private _itemLimit As Integer
    Private _isHidden As Boolean
    Private _listId As Guid
    Private _imageUrl As String
    Private _itemCount As Integer
    Private _itemsPerPage As Integer
    Private _defaultContentType As ContentTypeInfo
    Private _lastSyncTime As DateTime
    Private _lastModifiedDate As DateTime
    Private _isMultipleDataList As Boolean
    Private _title As String
    Private _isPublic As Boolean
    Private _listVersion As Integer
    Private _templateFeature As String
    Private _templateType As Integer
    Private _canAddFolders As Boolean
    Private _folderDepth As Integer
    Private _listTitle As String
    Private _schemaVersion As Integer
    ''' <summary>
    ''' Built on the first read of RootFolder from RelativeFolderPath and reused after that, so a
    ''' later change of that path is not reflected.
    ''' </summary>
    Private _rootFolder As RemoteListItem = Nothing
    Private _viewCount As Integer
    Private _formCount As Integer
    Private _contentTypeCount As Integer
    Private _parentWebUrl As String
    Private _siteLocaleId As Integer
    Private _localeId As Integer
    Private _timeZoneOffset As Integer
    Private _flags As Short = 1
    Private _hasWorkflowAssociations As Boolean = False
    Private _isEnabled As Boolean = True
    Private _rootUrl As String
    Private _parentFolder As String
    Private _relativeFolderPath As String
    Private _listSchemaXml As XmlElement
    Private _fields As FieldCollection2
    Private _views As ViewCollection2
    ''' <summary>
    ''' Maps choice labels to their numeric values. FillListPropertiesFromListXmlElement fills it
    ''' from one specific field, and GetChoiceLabel reads it, using fixed labels while it is
    ''' Nothing.
    ''' </summary>
    Private _choiceValues As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Only ResetContentTypes touches this field, and it only sets it to Nothing.
    ''' </summary>
    Private _serverContentTypes As Microsoft.SharePoint.SPContentTypeCollection = Nothing
    Private _sourceListTitle As String = ""
    Private _sourceWebUrl As String = ""
    Private _isIncludedInCopy As Boolean = False
    Private _userIdQuery As UserIDQueryType = UserIDQueryType.Automatic
    ''' <summary>
    ''' Starts at 100. The QueryPageSize setter accepts any integer, including zero or a negative
    ''' number.
    ''' </summary>
    Private _queryPageSize As Integer = 100
    Private _includeHidden As Boolean = False
    Private _fillInAppendMode As FillInFieldAppendType = FillInFieldAppendType.UseSharePointDefault
    Private _urlPath As String
    Private _listName As String
    Private _subtitle As String
    Private _ownerName As String
    Private _formNames As List(Of String)
    ''' <summary>
    ''' Created empty for each instance. The FieldNameMap setter replaces the whole dictionary and
    ''' accepts Nothing as is.
    ''' </summary>
    Private _fieldNameMap As Dictionary(Of String, String) = New Dictionary(Of String, String)
    ''' <summary>
    ''' Filled once by LoadRoleAssignments for families up to 2007. It stays Nothing for newer
    ''' families.
    ''' </summary>
    Private _roleAssignments As RoleDefinitionCollection2
    Private _webPartProperties As XmlNode = Nothing
    ''' <summary>
    ''' The owning web. Every server call goes through its RequestManager, so each constructor must
    ''' set this field before it reads Context.
    ''' </summary>
    Private _context As SharePointWeb
    Private _parentItem As RemoteListItem
    Private _listElement As XmlElement
    ''' <summary>
    ''' Set only by the constructor that takes an spo.List. ListObject returns Nothing for instances
    ''' built any other way.
    ''' </summary>
    Private _listObject As spo.List
    ''' <summary>
    ''' Copied from the web when the instance is constructed. The newer-version branch of
    ''' DefaultContentType passes it to the collector.
    ''' </summary>
    Private _clientContext As spo.ClientContext
    ''' <summary>
    ''' Created by the first GetFolderProperties call of either overload and shared by both.
    ''' </summary>
    Private _documentLoader As DocumentLoader
    Private _disposed As Boolean = False
    ''' <summary>
    ''' Counts the content types that both caching paths pass to WriteContentTypeToCache. It is
    ''' never reset, so each repeated EnsureSchemaLoaded call keeps adding to it.
    ''' </summary>
    Private _contentTypesCopied As Integer = 0

    ''' <summary>
    ''' InitListProperties runs first because it resets every property field; InitProperties then
    ''' overwrites them from the element. _context is assigned before Context.ClientContext is read,
    ''' because Context simply returns that field.
    ''' </summary>
    Public Sub New(ByVal lXmlElement As XmlElement, ByVal oWeb As SharePointWeb)
        InitListProperties()
        _context = oWeb
        _listElement = lXmlElement
        _clientContext = Context.ClientContext
        InitProperties(lXmlElement)
    End Sub

    ''' <summary>
    ''' Uses the same order as the XML constructor, but the properties come from a
    ''' client-object-model List through the spo.List overload of InitProperties, and the List is
    ''' kept in _listObject.
    ''' </summary>
    Friend Sub New(ByVal ListE As spo.List, ByVal oWeb As SharePointWeb)
        InitListProperties()
        _context = oWeb
        _listObject = ListE
        _clientContext = Context.ClientContext
        InitProperties(ListE)
    End Sub

    ''' <summary>
    ''' Only the title is known here. No properties are loaded, ListId keeps the Guid.Empty set by
    ''' InitListProperties, and every member that addresses the list by id passes that empty Guid.
    ''' </summary>
    Friend Sub New(ByVal sListTitle As String, ByVal oWeb As SharePointWeb)
        InitListProperties()
        _listTitle = sListTitle
        _context = oWeb
        _listElement = Nothing
        _clientContext = Context.ClientContext
    End Sub

    Public ReadOnly Property Context() As SharePointWeb
        Get
            Return _context
        End Get
    End Property

    ''' <summary>
    ''' Shortcut to the web's connection. Every SOAP proxy and collector call in this class gets its
    ''' credentials and collectors through it.
    ''' </summary>
    Public ReadOnly Property RequestManager() As SharePointConnection
        Get
            Return _context.RequestManager
        End Get
    End Property

    ''' <summary>
    ''' Holds the fields element stored by the last FillListPropertiesFromListXmlElement call, not
    ''' the whole list element. It is Nothing until a newer-version Fields load has run.
    ''' </summary>
    Public ReadOnly Property ListSchemaXml() As XmlElement
        Get
            Return _listSchemaXml
        End Get
    End Property

    ''' <summary>
    ''' Loads only while _fields is Nothing, and exceptions from either branch reach the caller. If
    ''' a load leaves _fields as Nothing, every later read repeats the server request.
    ''' </summary>
    Public ReadOnly Property Fields() As FieldCollection2
        Get
            If _fields Is Nothing Then
                ' Fields branches on the connection's SharePointVersion, while most other members
                ' branch on Context.Version.Family. The two values decide their branches
                ' independently. Below 2010, the legacy schema goes to the XmlElement overload of
                ' InitProperties and its raw XML is logged.
                If Context.RequestManager.SharePointVersion < SPVersionFamily.SharePoint2010 Then
                    Dim lXmlListElement As XmlElement = Context.RequestManager.LegacyCollector.GetListSchema(Context.SiteUrl, ListId, ListTitle, False)
                    InitProperties(lXmlListElement)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hfp(), lXmlListElement.OuterXml)
                Else
                    ' The modern collector's schema is parsed by
                    ' FillListPropertiesFromListXmlElement, which builds _fields and ChoiceValues.
                    Dim oListResult As XmlElement = CType(Context.RequestManager.ModernCollector.GetListSchema(Context, ListId.ToString), XmlElement)
                    FillListPropertiesFromListXmlElement(oListResult)
                End If
            End If
            Return _fields
        End Get
    End Property

    Public ReadOnly Property Views As ViewCollection2
        Get
            Try
                ' The collection is assigned before the collect request is dispatched. If the
                ' dispatch throws, the error is logged and the same, possibly unfilled, collection
                ' is returned now and on every later read without a retry.
                If _views Is Nothing Then
                    _views = New ViewCollection2(Context.SiteUrl, Me)
                    Context.RequestManager.DispatchCollectRequest(RequestType.CollectViewWithXmlResult, _views, False, "")
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hfo(), ex.Message)
            End Try
            Return _views
        End Get
    End Property

    Public ReadOnly Property CacheFilePath As String
        Get
            ' The path is LoginUserName, then the web id, then the list id plus the ªΣ suffix,
            ' with braces trimmed from both GUID strings. Reading the property creates the web
            ' folder when it is missing, so each read touches the file system.
            Dim sLoginFolder As String = RequestManager.LoginUserName
            Dim sWebFolder As String
            sWebFolder = Path.Combine(sLoginFolder, Context.WebId.ToString.TrimStart("{"c).TrimEnd("}"c))
            If (Not Directory.Exists(sWebFolder)) Then
                Directory.CreateDirectory(sWebFolder)
            End If
            Return Path.Combine(sWebFolder, ListId.ToString.TrimStart("{"c).TrimEnd("}"c) & ResourceStrings.ªΣ())
        End Get
    End Property

    Public ReadOnly Property ListObject As spo.List
        Get
            Return _listObject
        End Get
    End Property

    ''' <summary>
    ''' Only drops the cached server content type collection. The cache file and
    ''' _contentTypeCacheLoaded stay as they are, so the FindContentType lookups keep reading the
    ''' existing file.
    ''' </summary>
    Public Sub ResetContentTypes()
        Try
            _serverContentTypes = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hfn(), ex.Message)
        End Try
    End Sub

    Public ReadOnly Property IsCatalog() As Boolean
        Get
            Return _isCatalog
        End Get
    End Property

    ''' <summary>
    ''' Setting this issues a SOAP UpdateList at once. The backing field changes only when that call
    ''' returns without throwing, so after a failed update the property still reads the old value.
    ''' </summary>
    Public Property AllowMultiResponses As Boolean
        Get
            Return _allowMultiResponses
        End Get
        Set(value As Boolean)
            Me.UpdateAllowMultiResponses(value)
        End Set
    End Property

    ''' <summary>
    ''' Follows the same pattern as AllowMultiResponses: the setter writes to the server through
    ''' UpdateCanAddFolders, and the old value stays on failure.
    ''' </summary>
    Public Property CanAddFolders As Boolean
        Get
            Return _canAddFolders
        End Get
        Set(value As Boolean)
            Me.UpdateCanAddFolders(value)
        End Set
    End Property

    ''' <summary>
    ''' Only families above 2010 ask the server, and every read makes a fresh request. Every other
    ''' family gets False without any request, and _statusMessage is left untouched in that case.
    ''' </summary>
    Public ReadOnly Property IsStatusValid As Boolean
        Get
            If Context.Version.Family > SPVersionFamily.SharePoint2010 Then
                Return RequestManager.ModernCollector.CheckListStatus(Context, ListId, _statusMessage)
            End If
            Return False
        End Get
    End Property

    Public ReadOnly Property StatusMessage As String
        Get
            Return _statusMessage
        End Get
    End Property

    ''' <summary>
    ''' Only the server-side title changes. Title and ListTitle keep their old values on this
    ''' instance until the list is loaded again.
    ''' </summary>
    Public Sub UpdateTitle(ByVal sTitle As String)
        RequestManager.ModernCollector.UpdateListTitle(Context, ListId, sTitle)
    End Sub

    ''' <summary>
    ''' Delegates with the list passed in, not with this instance, so the result depends only on the
    ''' two arguments.
    ''' </summary>
    Public Function ResolveItemUrl(ByVal target As ItemNode, ByVal list As ListDefinition) As String
        Return RequestManager.ModernCollector.ResolveItemUrl(target, list)
    End Function

    Public Function ResolveItemUrlIn(ByVal target As ItemNode, ByVal list As ListDefinition, ByVal selectioncontentTypes As String) As String
        Return RequestManager.ModernCollector.ResolveItemUrlIn(target, list, selectioncontentTypes)
    End Function

    ''' <summary>
    ''' Appends one entry holding the id and name to the cache file while keeping the file a
    ''' complete document. A new file gets the declaration, the root ªΐ element, the entry and the
    ''' closing tags. For an existing file, the method seeks back by the byte length of the hfm
    ''' text, writes the entry over that text and then writes the text again. This relies on the
    ''' file ending with exactly those bytes. For example, with a 500-byte file and a 12-byte
    ''' trailer, writing starts at offset 488. Duplicate entries are not checked.
    ''' </summary>
    Private Sub WriteContentTypeToCache(ByVal Id As String, ByVal sName As String)
        Dim sLocalFileLocation As String = Me.CacheFilePath
        Dim dtStartTime As DateTime = DateTime.Now
        Dim bFileExists As Boolean = False

        Dim objXmlTextWriter As XmlTextWriter = Nothing
        Dim strWrite As FileStream = Nothing
        Try
            ' The closing text is encoded once here. Its UTF-8 length decides how far back the
            ' writer seeks, and the same bytes are written back after the new entry.
            Dim byteText() As Byte = Encoding.UTF8.GetBytes(ResourceStrings.hfm())
            If System.IO.File.Exists(sLocalFileLocation) Then
                bFileExists = True
                strWrite = System.IO.File.OpenWrite(sLocalFileLocation)
                ' OpenWrite keeps the existing content. Seeking from the end puts the writer at
                ' the start of the trailer, so the new entry replaces it.
                strWrite.Seek(-byteText.Length, SeekOrigin.End)
                objXmlTextWriter = New XmlTextWriter(strWrite, Encoding.UTF8)
            Else
                ' For a new file, the writer creates the path itself. The root element is opened
                ' here so that the extra WriteEndElement below balances it.
                objXmlTextWriter = New XmlTextWriter(sLocalFileLocation, Encoding.UTF8)
                objXmlTextWriter.WriteStartDocument(True)
                objXmlTextWriter.WriteStartElement(ResourceStrings.ªΐ())
            End If

            objXmlTextWriter.Indentation = 4
            ' Convert.ToChar needs the ªΠ text to be exactly one character. Anything else throws,
            ' and the Catch below logs it, so the entry is not written.
            objXmlTextWriter.IndentChar = Convert.ToChar(ResourceStrings.Π())
            objXmlTextWriter.Formatting = Formatting.Indented
            objXmlTextWriter.WriteStartElement(ResourceStrings.enr())
            objXmlTextWriter.WriteAttributeString(ResourceStrings.ebn(), Id)
            objXmlTextWriter.WriteAttributeString(ResourceStrings.ekt(), sName)
            objXmlTextWriter.WriteEndElement()

            If Not bFileExists Then
                ' This is end of the document so write the end tag. Otherwise the file would be corrupted.
                objXmlTextWriter.WriteEndElement()
                objXmlTextWriter.WriteEndDocument()
            Else
                ' File exists, so write the closing tag back after the new node.
                objXmlTextWriter.Flush()
                objXmlTextWriter.BaseStream.Write(byteText, 0, byteText.Length)
            End If

            If Not objXmlTextWriter Is Nothing Then
                objXmlTextWriter.Flush()
            End If

            ' Closing the writer also closes the stream it wraps. The Finally block repeats both
            ' closes for the paths where an exception skipped this line.
            If objXmlTextWriter.WriteState <> WriteState.Closed Then
                objXmlTextWriter.Close()
            End If
        Catch ex As Exception
            ' Write failures are logged and swallowed, so no caller sees them. The caching loops
            ' increment _contentTypesCopied after this call whether or not the entry reached the
            ' file.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.glm(), ResourceStrings.gln(), ex.Message)
        Finally
            If objXmlTextWriter IsNot Nothing AndAlso objXmlTextWriter.WriteState <> WriteState.Closed Then
                objXmlTextWriter.Close()
            End If
            If strWrite IsNot Nothing Then
                strWrite.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The first call on an instance fills the cache through EnsureSchemaLoaded. The method then
    ''' scans the file for the first non-root element whose ekt attribute, the value
    ''' WriteContentTypeToCache stores as the name, matches the key, ignoring case and surrounding
    ''' spaces. It builds a ContentTypeInfo from that element's ebn and ekt values. It returns
    ''' Nothing when nothing matches or reading fails.
    ''' </summary>
    Public Function FindContentTypeById(ByVal key As String) As ContentTypeInfo
        Dim objContentType As ContentTypeInfo = Nothing
        Dim objContentTypeDesc As ContentTypeInfo
        Dim objXmlReader As XmlReader
        Dim xmlReaderSettings As XmlReaderSettings = New XmlReaderSettings()
        objXmlReader = Nothing

        Try
            Dim strGUID As String
            Dim strName As String
            If Not _contentTypeCacheLoaded Then
                Try
                    EnsureSchemaLoaded()
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hfj(), ResourceStrings.hfk(), ex.Message)
                End Try
                _contentTypeCacheLoaded = True
            End If
            xmlReaderSettings.ConformanceLevel = ConformanceLevel.Fragment
            ' CacheFilePath is evaluated again here, so each lookup may also create the web
            ' folder. A missing cache file makes XmlReader.Create throw, which ends in the Catch
            ' and returns Nothing.
            objXmlReader = XmlReader.Create(CacheFilePath, xmlReaderSettings)
            objXmlReader.MoveToElement()
            While objXmlReader.Read()
                ' The root element carries no entry attributes, so it is skipped by name. Every
                ' other element is read as an entry.
                If objXmlReader.NodeType = XmlNodeType.Element AndAlso Not String.Equals(ResourceStrings.ªΐ(), objXmlReader.Name, StringComparison.InvariantCultureIgnoreCase) Then
                    strGUID = objXmlReader.GetAttribute(ResourceStrings.ebn())
                    strName = objXmlReader.GetAttribute(ResourceStrings.ekt())
                    ' An entry without an ekt attribute yields Nothing here, and Trim then throws.
                    ' That ends the scan through the Catch and returns Nothing, even if a later
                    ' entry would have matched.
                    If String.Equals(key.Trim(), strName.Trim(), StringComparison.InvariantCultureIgnoreCase) Then
                        objContentTypeDesc = New ContentTypeInfo(strName, strGUID, Context)
                        Return objContentTypeDesc
                    End If
                End If
            End While
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hfl(), ex.Message)
        Finally
            If Not objXmlReader Is Nothing Then
                objXmlReader.Close()
            End If
        End Try
        Return objContentType
    End Function

    ''' <summary>
    ''' Runs the same scan as FindContentTypeById, but compares the key with the ebn attribute, the
    ''' value WriteContentTypeToCache stores as the id. DefaultContentType relies on this when it
    ''' looks up a content type id.
    ''' </summary>
    Public Function FindContentTypeByName(ByVal key As String) As ContentTypeInfo
        Dim objContentType As ContentTypeInfo = Nothing
        Dim objContentTypeDesc As ContentTypeInfo
        Dim objXmlReader As XmlReader
        Dim xmlReaderSettings As XmlReaderSettings = New XmlReaderSettings()
        objXmlReader = Nothing

        Try
            Dim strGUID As String
            Dim strName As String
            If Not _contentTypeCacheLoaded Then
                Try
                    EnsureSchemaLoaded()
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hfj(), ResourceStrings.hfk(), ex.Message)
                End Try
                _contentTypeCacheLoaded = True
            End If
            xmlReaderSettings.ConformanceLevel = ConformanceLevel.Fragment
            objXmlReader = XmlReader.Create(CacheFilePath, xmlReaderSettings)
            objXmlReader.MoveToElement()
            While objXmlReader.Read()
                If objXmlReader.NodeType = XmlNodeType.Element AndAlso Not String.Equals(ResourceStrings.ªΐ(), objXmlReader.Name, StringComparison.InvariantCultureIgnoreCase) Then
                    strGUID = objXmlReader.GetAttribute(ResourceStrings.ebn())
                    strName = objXmlReader.GetAttribute(ResourceStrings.ekt())
                    If String.Equals(key.Trim(), strGUID.Trim(), StringComparison.InvariantCultureIgnoreCase) Then
                        objContentTypeDesc = New ContentTypeInfo(strName, strGUID, Context)
                        Return objContentTypeDesc
                    End If
                End If
            End While
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ghb(), ResourceStrings.glp(), ex.Message)
        Finally
            If Not objXmlReader Is Nothing Then
                objXmlReader.Close()
            End If
        End Try
        Return objContentType
    End Function

    ''' <summary>
    ''' Families up to 2007 use the Lists SOAP service and newer families use the client object
    ''' model. Both append to the cache file and raise ContentTypesCopied. Nothing guards this
    ''' public method, so each direct call appends every content type again.
    ''' </summary>
    Public Sub EnsureSchemaLoaded()
        If Context.Version.Family <= SPVersionFamily.SharePoint2007 Then
            CacheListContentTypesSoap()
        Else
            CacheListContentTypesClient()
        End If
    End Sub

    ''' <summary>
    ''' Loads the list's content type collection first, then requests SchemaXml, Name and Id for
    ''' each content type in its own round trip. The schema is parsed only as a check: an entry is
    ''' cached and counted only when LoadXml succeeds. A failure outside the per-type blocks is
    ''' logged and ends the whole pass.
    ''' </summary>
    Private Sub CacheListContentTypesClient()
        Try
            ' The Using block disposes this client context when the pass ends. It is a separate
            ' context from the _clientContext the instance holds.
            Using cc As spo.ClientContext = Context.RequestManager.GetClientContext(Context.SiteUrl)
                Dim web1 As spo.Web = cc.Web
                Dim list1 As spo.List = web1.Lists.GetById(ListId)
                Try
                    cc.Load(list1, Function(c2) c2.ContentTypes)
                    cc.ExecuteQuery()
                Catch wEX As Net.WebException
                    If CType(wEX.Response, Net.HttpWebResponse).StatusCode = Net.HttpStatusCode.Forbidden AndAlso Context.RequestManager.AuthProvider = StsProvider.Federated Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªΓ(), ResourceStrings.hff(), ResourceStrings.eax(), DateTime.Now)
                        Context.RequestManager.ReloadFederatedContext()
                        cc.Load(list1, Function(c2) c2.ContentTypes)
                        cc.ExecuteQuery()
                    End If
                End Try

                ' If the collection load above did not complete, iterating it throws. The outer
                ' Catch logs that as a failure of the whole pass.
                For Each oContentType As spo.ContentType In list1.ContentTypes
                    Try
                        cc.Load(oContentType, Function(ct) ct.SchemaXml, Function(ct) ct.Name, Function(ct) ct.Id)
                        cc.ExecuteQuery()
                    Catch wEX As Net.WebException
                        If CType(wEX.Response, Net.HttpWebResponse).StatusCode = Net.HttpStatusCode.Forbidden AndAlso Context.RequestManager.AuthProvider = StsProvider.Federated Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªΓ(), ResourceStrings.hfg(), ResourceStrings.eax(), DateTime.Now)
                            Context.RequestManager.ReloadFederatedContext()
                            cc.Load(oContentType, Function(ct) ct.SchemaXml, Function(ct) ct.Name, Function(ct) ct.Id)
                            cc.ExecuteQuery()
                        End If
                    End Try

                    Dim cTName As String = oContentType.Name
                    Dim cTId As String = oContentType.Id.ToString
                    Try
                        Dim dom = New XmlDocument
                        ' XmlResolver is set to Nothing so that parsing the schema never fetches
                        ' external resources such as a DTD.
                        dom.XmlResolver = Nothing
                        dom.LoadXml(oContentType.SchemaXml)
                        WriteContentTypeToCache(cTId, cTName)
                        _contentTypesCopied = _contentTypesCopied + 1
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªΓ(), ResourceStrings.hfi(), ex.Message)
                    End Try
                Next
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªΓ(), ResourceStrings.hff(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the Lists service for the list's content types and caches each one's ebn and ekt
    ''' attributes. The guard inside admits only 2007 and later, while EnsureSchemaLoaded calls this
    ''' method only for 2007 and earlier, so only the 2007 family actually makes the request.
    ''' </summary>
    Private Sub CacheListContentTypesSoap()
        Dim xContentTypes As XmlElement
        Dim lists As ListManagement.Lists = Nothing
        Dim itemCount As Integer

        Try
            If Context.Version.Family >= SPVersionFamily.SharePoint2007 Then
                lists = New ListManagement.Lists
                lists.Url = SharePointConnection.BuildServiceUrl(Context.SiteUrl, SharePointConnection.ManagementType.List)
                lists.Credentials = Context.RequestManager.Credentials
                Context.RequestManager.ApplySoapAuthentication(lists, Context.SiteUrl)

                xContentTypes = CType(lists.GetListContentTypes(ListId.ToString, ResourceStrings.hfb()), XmlElement)
                itemCount = 0
                ' A child without the ekt or ebn attribute throws outside the inner Try. That ends
                ' the pass through the outer Catch, and the remaining content types are not
                ' cached.
                For Each xContentType As XmlElement In xContentTypes
                    Dim objContentTypeName As String = xContentType.Attributes(ResourceStrings.ekt()).Value
                    Dim objContentTypeId As String = xContentType.Attributes(ResourceStrings.ebn()).Value
                    Try
                        WriteContentTypeToCache(objContentTypeId, objContentTypeName)
                        _contentTypesCopied = _contentTypesCopied + 1
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªΓ(), ResourceStrings.hfc(), ex.Message)
                        ' After a failed write, the loop pauses 10 seconds before the next content
                        ' type, for at most four failures. itemCount goes 0, 1, 2, 3, 4, and at 4
                        ' the check fails, so later failures are logged without any pause.
                        If itemCount <= 3 Then
                            System.Threading.Thread.Sleep(10000)
                            itemCount += 1
                        End If
                    End Try
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªΓ(), ResourceStrings.hfd(), ex.Message)
            ' A failure of the whole request also waits 10 seconds before returning, which holds
            ' the calling thread.
            System.Threading.Thread.Sleep(10000)
        Finally
            ' The SOAP proxy is disposed whether the pass succeeded, failed or never started.
            If Not lists Is Nothing Then
                lists.Dispose()
                lists = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same version split as EnsureSchemaLoaded. Instead of writing to the cache file,
    ''' each content type is delivered with its schema XML to the handler's OnCreateUnavailable.
    ''' </summary>
    Public Sub LoadContentTypes(ByVal listevents As IContentTypeUnavailableHandler)
        If Context.Version.Family <= SPVersionFamily.SharePoint2007 Then
            LoadListContentTypesSoap(listevents)
        Else
            LoadListContentTypesClient(listevents)
        End If
    End Sub

    ''' <summary>
    ''' The collector performs the update and returns its text result; sDocumentId is passed through
    ''' by reference. When a ContentTypeInfo is present in schemaHash afterwards, its id and name
    ''' are appended to the cache file so later lookups can find it.
    ''' </summary>
    Public Function UpdateContentType(ByVal contentType As ContentTypeInfo, Optional ByRef sDocumentId As String = "") As String
        Dim returnValue As String
        Dim schemaHash As ContentTypeInfo = Nothing
        returnValue = RequestManager.ModernCollector.UpdateContentType(Me, contentType, schemaHash, sDocumentId)

        If Not schemaHash Is Nothing Then
            WriteContentTypeToCache(schemaHash.Id, schemaHash.Name)
        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' Mirrors CacheListContentTypesClient: one load for the collection and one per content type,
    ''' with a single reload-and-retry after a federated 403. Each schema is parsed with external
    ''' resolution turned off, and its root element goes to the handler. A parse failure or a
    ''' handler exception is logged, and the loop moves on to the next content type.
    ''' </summary>
    Private Sub LoadListContentTypesClient(ByVal listevents As IContentTypeUnavailableHandler)
        Try
            Using cc As spo.ClientContext = Context.RequestManager.GetClientContext(Context.SiteUrl)
                Dim web1 As spo.Web = cc.Web
                Dim list1 As spo.List = web1.Lists.GetById(ListId)
                Try
                    cc.Load(list1, Function(c) c.ContentTypes)
                    cc.ExecuteQuery()
                Catch wEX As Net.WebException
                    If CType(wEX.Response, Net.HttpWebResponse).StatusCode = Net.HttpStatusCode.Forbidden AndAlso Context.RequestManager.AuthProvider = StsProvider.Federated Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªΓ(), ResourceStrings.hff(), ResourceStrings.eax(), DateTime.Now)
                        Context.RequestManager.ReloadFederatedContext()
                        cc.Load(list1, Function(c) c.ContentTypes)
                        cc.ExecuteQuery()
                    End If
                End Try

                For Each oContentType As spo.ContentType In list1.ContentTypes
                    Try
                        cc.Load(oContentType, Function(ct) ct.SchemaXml, Function(ct) ct.Name, Function(ct) ct.Id)
                        cc.ExecuteQuery()
                    Catch wEX As Net.WebException
                        If CType(wEX.Response, Net.HttpWebResponse).StatusCode = Net.HttpStatusCode.Forbidden AndAlso Context.RequestManager.AuthProvider = StsProvider.Federated Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªΓ(), ResourceStrings.hfg(), ResourceStrings.eax(), DateTime.Now)
                            Context.RequestManager.ReloadFederatedContext()
                            cc.Load(oContentType, Function(ct) ct.SchemaXml, Function(ct) ct.Name, Function(ct) ct.Id)
                            cc.ExecuteQuery()
                            ' Logged only when a retry after a federated 403 has succeeded,
                            ' recording the name and id of the content type that needed it.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªΓ(), ResourceStrings.hfh(), oContentType.Name, oContentType.Id)
                        End If
                    End Try

                    Dim cTName As String = oContentType.Name
                    Dim cTId As String = oContentType.Id.ToString
                    Try
                        Dim dom = New XmlDocument
                        dom.XmlResolver = Nothing
                        dom.LoadXml(oContentType.SchemaXml)
                        ' The handler receives the name, the id, the parsed schema root and the
                        ' web.
                        listevents.OnCreateUnavailable(New ContentTypeInfo(cTName, cTId, dom.DocumentElement, Context))
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªΓ(), ResourceStrings.hfi(), ex.Message)
                    End Try
                Next
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªΓ(), ResourceStrings.hff(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the content types, then fetches each one's full definition by id with
    ''' GetListContentType and passes it to the handler, so each content type costs one extra
    ''' service call. Per-item failures share the four-pause limit used in
    ''' CacheListContentTypesSoap. Because of the same version guard, only the 2007 family reaches
    ''' the service through LoadContentTypes.
    ''' </summary>
    Private Sub LoadListContentTypesSoap(ByVal listevents As IContentTypeUnavailableHandler)
        Dim xContentTypes As XmlElement
        Dim lists As ListManagement.Lists = Nothing
        Dim itemCount As Integer

        Try
            If Context.Version.Family >= SPVersionFamily.SharePoint2007 Then
                lists = New ListManagement.Lists
                lists.Url = SharePointConnection.BuildServiceUrl(Context.SiteUrl, SharePointConnection.ManagementType.List)
                lists.Credentials = Context.RequestManager.Credentials
                Context.RequestManager.ApplySoapAuthentication(lists, Context.SiteUrl)

                xContentTypes = CType(lists.GetListContentTypes(ListId.ToString, ResourceStrings.hfb()), XmlElement)
                itemCount = 0
                For Each xContentType As XmlElement In xContentTypes
                    Dim objContentTypeName As String = xContentType.Attributes(ResourceStrings.ekt()).Value
                    Dim objContentTypeId As String = xContentType.Attributes(ResourceStrings.ebn()).Value
                    Try
                        Dim objContentTypeDocument As XmlElement = CType(lists.GetListContentType(ListId.ToString, objContentTypeId), XmlElement)
                        listevents.OnCreateUnavailable(New ContentTypeInfo(objContentTypeName, objContentTypeId, objContentTypeDocument, Context))
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªΓ(), ResourceStrings.hfc(), ex.Message)
                        If itemCount <= 3 Then
                            System.Threading.Thread.Sleep(10000)
                            itemCount += 1
                        End If
                    End Try
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªΓ(), ResourceStrings.hfd(), ex.Message)
            System.Threading.Thread.Sleep(10000)
        Finally
            If Not lists Is Nothing Then
                lists.Dispose()
                lists = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sends a properties element with a single attribute, an hew element holding hdh set to dyn or
    ''' dyo, through the Lists service UpdateList; the other UpdateList arguments are Nothing. SOAP
    ''' faults are logged with their detail text and other errors with their message.
    ''' </summary>
    Private Sub UpdateAllowMultiResponses(ByVal bValue As Boolean)
        Try
            Dim lListService As New ListManagement.Lists()
            lListService.Url = SharePointConnection.BuildServiceUrl(Context.SiteUrl, SharePointConnection.ManagementType.List)
            lListService.Credentials = RequestManager.Credentials
            RequestManager.ApplySoapAuthentication(lListService, Context.SiteUrl)
            Dim xmlDoc As XmlDocument = New XmlDocument()
            ' The XmlDocument only serves as a node factory. The element is never added to the
            ' document, and the service receives the detached node.
            Dim xmlProperties As XmlNode = xmlDoc.CreateNode(XmlNodeType.Element, ResourceStrings.hew(), "")
            Dim xmlAttr As XmlAttribute = CType(xmlDoc.CreateNode(XmlNodeType.Attribute, ResourceStrings.hdh(), ""), XmlAttribute)
            If bValue Then
                xmlAttr.Value = ResourceStrings.dyn()
            Else
                xmlAttr.Value = ResourceStrings.dyo()
            End If
            xmlProperties.Attributes.Append(xmlAttr)
            lListService.UpdateList(ListId.ToString, xmlProperties, Nothing, Nothing, Nothing, Nothing)
            ' This sits last inside the Try, so the cached value follows the request only when
            ' UpdateList returned without throwing.
            _allowMultiResponses = bValue
        Catch ex As SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hex(), ex.Detail.InnerText)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hey(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same request as UpdateAllowMultiResponses but with the elm attribute, and updates
    ''' no local field. The result is True only when UpdateList returned without throwing, and False
    ''' after any logged failure.
    ''' </summary>
    Public Function TryUpdateListFlag(ByVal bValue As Boolean) As Boolean
        Dim bIsSuccess As Boolean = False

        Try
            Dim lListService As New ListManagement.Lists()
            lListService.Url = SharePointConnection.BuildServiceUrl(Context.SiteUrl, SharePointConnection.ManagementType.List)
            lListService.Credentials = RequestManager.Credentials
            RequestManager.ApplySoapAuthentication(lListService, Context.SiteUrl)
            Dim xmlDoc As XmlDocument = New XmlDocument()
            Dim xmlProperties As XmlNode = xmlDoc.CreateNode(XmlNodeType.Element, ResourceStrings.hew(), "")
            Dim xmlAttr As XmlAttribute = CType(xmlDoc.CreateNode(XmlNodeType.Attribute, ResourceStrings.elm(), ""), XmlAttribute)
            If bValue Then
                xmlAttr.Value = ResourceStrings.dyn()
            Else
                xmlAttr.Value = ResourceStrings.dyo()
            End If
            xmlProperties.Attributes.Append(xmlAttr)
            lListService.UpdateList(ListId.ToString, xmlProperties, Nothing, Nothing, Nothing, Nothing)
            bIsSuccess = True
        Catch ex As SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hez(), ex.Detail.InnerText)
            bIsSuccess = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hfa(), ex.Message)
            bIsSuccess = False
        End Try
        Return bIsSuccess
    End Function

    ''' <summary>
    ''' Its only effect is setting _enableFolderCreation, so EnableFolderCreation reports True
    ''' afterwards. Nothing is sent to the server.
    ''' </summary>
    Public Sub MarkContentTypesChanged()
        _enableFolderCreation = True
    End Sub

    ''' <summary>
    ''' Builds the same request as UpdateAllowMultiResponses with the hef attribute. On success,
    ''' _canAddFolders follows the value that was sent. Failures reuse the hex and hey log codes of
    ''' UpdateAllowMultiResponses.
    ''' </summary>
    Private Sub UpdateCanAddFolders(ByVal bValue As Boolean)
        Try
            Dim lListService As New ListManagement.Lists()
            lListService.Url = SharePointConnection.BuildServiceUrl(Context.SiteUrl, SharePointConnection.ManagementType.List)
            lListService.Credentials = RequestManager.Credentials
            RequestManager.ApplySoapAuthentication(lListService, Context.SiteUrl)
            Dim xmlDoc As XmlDocument = New XmlDocument()
            Dim xmlProperties As XmlNode = xmlDoc.CreateNode(XmlNodeType.Element, ResourceStrings.hew(), "")
            Dim xmlAttr As XmlAttribute = CType(xmlDoc.CreateNode(XmlNodeType.Attribute, ResourceStrings.hef(), ""), XmlAttribute)
            If bValue Then
                xmlAttr.Value = ResourceStrings.dyn()
            Else
                xmlAttr.Value = ResourceStrings.dyo()
            End If
            xmlProperties.Attributes.Append(xmlAttr)
            lListService.UpdateList(ListId.ToString, xmlProperties, Nothing, Nothing, Nothing, Nothing)
            _canAddFolders = bValue
        Catch ex As SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hex(), ex.Detail.InnerText)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hey(), ex.Message)
        End Try
    End Sub

    Public ReadOnly Property ListTemplateType() As Integer
        Get
            Return _listTemplateType
        End Get
    End Property

    Public ReadOnly Property ListTemplateName() As String
        Get
            Return _listTemplateName
        End Get
    End Property

    Public ReadOnly Property BaseType() As Integer
        Get
            Return _baseType
        End Get
    End Property

    ''' <summary>
    ''' Nothing until FillListPropertiesFromListXmlElement meets the matching field, so callers must
    ''' allow for Nothing.
    ''' </summary>
    Public ReadOnly Property ChoiceValues() As Dictionary(Of String, Integer)
        Get
            Return _choiceValues
        End Get
    End Property

    Public ReadOnly Property CreatedDate() As DateTime
        Get
            Return _createdDate
        End Get
    End Property

    Public ReadOnly Property DefaultViewUrl As String
        Get
            Return _defaultViewUrl
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return _description
        End Get
    End Property

    Public ReadOnly Property Direction As String
        Get
            Return _direction
        End Get
    End Property

    Public ReadOnly Property DocumentTemplateUrl As String
        Get
            Return _documentTemplateUrl
        End Get
    End Property

    Public ReadOnly Property RootFolderPath As String
        Get
            Return _rootFolderPath
        End Get
    End Property

    Public ReadOnly Property EnableAttachments() As Boolean
        Get
            Return _enableAttachments
        End Get
    End Property

    Public ReadOnly Property ContentTypesEnabled As Boolean
        Get
            Return _contentTypesEnabled
        End Get
    End Property

    ''' <summary>
    ''' Parses as (Not _baseType = 4) And (Not _templateType = 102), because Not binds looser than
    ''' =. The list counts as visible only when neither value matches.
    ''' </summary>
    Public ReadOnly Property IsListVisible As Boolean
        Get
            Return Not _baseType = 4 And Not _templateType = 102
        End Get
    End Property

    Public ReadOnly Property EnableModeration As Boolean
        Get
            Return _enableModeration
        End Get
    End Property

    Public ReadOnly Property DraftVisibility As DraftVisibilityType
        Get
            Return _draftVisibility
        End Get
    End Property

    Public Property IsEnabled As Boolean
        Get
            Return _isEnabled
        End Get
        Set(value As Boolean)
            _isEnabled = value
        End Set
    End Property

    Public ReadOnly Property EnableVersioning As Boolean
        Get
            Return _enableVersioning
        End Get
    End Property

    Public ReadOnly Property ListName As String
        Get
            Return _listName
        End Get
    End Property

    Public ReadOnly Property UrlPath As String
        Get
            Return _urlPath
        End Get
    End Property

    Public ReadOnly Property Subtitle As String
        Get
            Return _subtitle
        End Get
    End Property

    Public ReadOnly Property OwnerName As String
        Get
            Return _ownerName
        End Get
    End Property

    Public ReadOnly Property EnableMinorVersions As Boolean
        Get
            Return _enableMinorVersions
        End Get
    End Property

    Public ReadOnly Property MajorVersionLimit As Integer
        Get
            Return _majorVersionLimit
        End Get
    End Property

    Public ReadOnly Property MajorWithMinorLimit As Integer
        Get
            Return _majorWithMinorLimit
        End Get
    End Property

    Public ReadOnly Property IsSearchable As Boolean
        Get
            Return _isSearchable
        End Get
    End Property

    Public ReadOnly Property EnableFolderCreation As Boolean
        Get
            Return _enableFolderCreation
        End Get
    End Property

    Public ReadOnly Property IsRecycleBinEnabled As Boolean
        Get
            Return _isRecycleBinEnabled
        End Get
    End Property

    Public ReadOnly Property ListPageType As String
        Get
            Return _listPageType
        End Get
    End Property

    Public ReadOnly Property OnQuickLaunch As Boolean
        Get
            Return _onQuickLaunch
        End Get
    End Property

    ''' <summary>
    ''' On versions above 2007, this value is refreshed as a side effect of reading LastModifiedDate
    ''' or calling RefreshListFlags.
    ''' </summary>
    Public ReadOnly Property AllowContentTypes As Boolean
        Get
            Return _allowContentTypes
        End Get
    End Property

    Public ReadOnly Property SecurityPath As String
        Get
            Return _securityPath
        End Get
    End Property

    Public ReadOnly Property DefaultEditForm As String
        Get
            Return _defaultEditForm
        End Get
    End Property

    Public ReadOnly Property DefaultDisplayForm As String
        Get
            Return _defaultDisplayForm
        End Get
    End Property

    Public ReadOnly Property ForceCheckout As Boolean
        Get
            Return _forceCheckout
        End Get
    End Property

    Public ReadOnly Property ItemLimit As Integer
        Get
            Return _itemLimit
        End Get
    End Property

    Public ReadOnly Property IsHidden As Boolean
        Get
            Return _isHidden
        End Get
    End Property

    ''' <summary>
    ''' Guid.Empty until a loader sets it. The title-only constructor leaves it that way, and every
    ''' id-based server call passes it unchanged.
    ''' </summary>
    Public ReadOnly Property ListId As Guid
        Get
            Return _listId
        End Get
    End Property

    Public ReadOnly Property ImageUrl As String
        Get
            Return _imageUrl
        End Get
    End Property

    Public ReadOnly Property ItemCount As Integer
        Get
            Return _itemCount
        End Get
    End Property

    Public ReadOnly Property ItemsPerPage As Integer
        Get
            Return _itemsPerPage
        End Get
    End Property

    Public ReadOnly Property LastSyncTime As DateTime
        Get
            Return _lastSyncTime
        End Get
    End Property

    ''' <summary>
    ''' Every read asks the server. Families above 2007 call LoadListFlags with _allowContentTypes
    ''' and _onQuickLaunch alongside the date field, the same call RefreshListFlags makes. Older
    ''' families read list metadata by title and keep the previous date when no metadata comes back.
    ''' Exceptions reach the caller.
    ''' </summary>
    Public ReadOnly Property LastModifiedDate As DateTime
        Get
            If Context.Version.Family > SPVersionFamily.SharePoint2007 Then
                Context.RequestManager.ModernCollector.LoadListFlags(Context, ListId, _allowContentTypes, _onQuickLaunch, _lastModifiedDate)
            Else
                Dim oMetadata As SiteDataManagement._sListMetadata = Context.RequestManager.LegacyCollector.GetListMetadata(Context.SiteUrl, ListTitle)
                If oMetadata IsNot Nothing Then
                    _lastModifiedDate = oMetadata.LastModified
                End If
            End If
            Return _lastModifiedDate
        End Get
    End Property

    Public ReadOnly Property IsMultipleDataList As Boolean
        Get
            Return _isMultipleDataList
        End Get
    End Property

    Public ReadOnly Property Title As String
        Get
            Return _title
        End Get
    End Property

    Public ReadOnly Property IsPublic As Boolean
        Get
            Return _isPublic
        End Get
    End Property

    Public ReadOnly Property ListVersion As Integer
        Get
            Return _listVersion
        End Get
    End Property

    ''' <summary>
    ''' Add content type to a list
    ''' </summary>
    Public Sub AddMethodItem(ByVal sLi As XMethodListItem)
        ' Appends the item to MethodItems exactly as given, with no check for duplicates or
        ' Nothing.
        _methodItems.Add(sLi)
    End Sub

    Public Sub ClearMethodItems()
        _methodItems = New List(Of XMethodListItem)
    End Sub

    Public ReadOnly Property MethodItems As List(Of XMethodListItem)
        Get
            Return _methodItems
        End Get
    End Property

    Public ReadOnly Property TemplateType As Integer
        Get
            Return _templateType
        End Get
    End Property

    Public ReadOnly Property FolderDepth As Integer
        Get
            Return _folderDepth
        End Get
    End Property

    Public ReadOnly Property ClientContext As spo.ClientContext
        Get
            Return _clientContext
        End Get
    End Property

    Public ReadOnly Property ListTitle As String
        Get
            Return _listTitle
        End Get
    End Property

    Public ReadOnly Property SchemaVersion As Integer
        Get
            Return _schemaVersion
        End Get
    End Property

    Public ReadOnly Property ViewCount As Integer
        Get
            Return _viewCount
        End Get
    End Property

    Public ReadOnly Property FormCount As Integer
        Get
            Return _formCount
        End Get
    End Property

    Public ReadOnly Property ContentTypeCount As Integer
        Get
            Return _contentTypeCount
        End Get
    End Property

    Public ReadOnly Property ParentWebUrl As String
        Get
            Return _parentWebUrl
        End Get
    End Property

    Public ReadOnly Property LocaleId As Integer
        Get
            Return _localeId
        End Get
    End Property

    Public ReadOnly Property SiteLocaleId As Integer
        Get
            Return _siteLocaleId
        End Get
    End Property

    Public ReadOnly Property TimeZoneOffset As Integer
        Get
            Return _timeZoneOffset
        End Get
    End Property

    Public ReadOnly Property Flags As Short
        Get
            Return _flags
        End Get
    End Property

    Public ReadOnly Property HasWorkflowAssociations As Boolean
        Get
            Return _hasWorkflowAssociations
        End Get
    End Property

    Public ReadOnly Property ParentFolder As String
        Get
            Return _parentFolder
        End Get
    End Property

    Public ReadOnly Property RelativeFolderPath As String
        Get
            Return _relativeFolderPath
        End Get
    End Property

    Public ReadOnly Property RootUrl As String
        Get
            Return _rootUrl
        End Get
    End Property

    Public Property SourceWebUrl As String
        Get
            Return _sourceWebUrl
        End Get
        Set(value As String)
            _sourceWebUrl = value
        End Set
    End Property

    Public Property SourceListTitle As String
        Get
            Return _sourceListTitle
        End Get
        Set(value As String)
            _sourceListTitle = value
        End Set
    End Property

    Public Property UserIdQuery As UserIDQueryType
        Get
            Return _userIdQuery
        End Get
        Set(value As UserIDQueryType)
            _userIdQuery = value
        End Set
    End Property

    Public Property FillInAppendMode As FillInFieldAppendType
        Get
            Return _fillInAppendMode
        End Get
        Set(value As FillInFieldAppendType)
            _fillInAppendMode = value
        End Set
    End Property

    Public Property QueryPageSize As Integer
        Get
            Return _queryPageSize
        End Get
        Set(value As Integer)
            _queryPageSize = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the live dictionary, so callers that change it change the map this
    ''' instance holds.
    ''' </summary>
    Public Property FieldNameMap As Dictionary(Of String, String)
        Get
            Return _fieldNameMap
        End Get
        Set(value As Dictionary(Of String, String))
            _fieldNameMap = value
        End Set
    End Property

    Public Property IncludeHidden As Boolean
        Get
            Return _includeHidden
        End Get
        Set(value As Boolean)
            _includeHidden = value
        End Set
    End Property

    ''' <summary>
    ''' Fetched from the modern collector only when the web reports the extended API, then cached.
    ''' Without that API the property stays Nothing. A Nothing result from the collector means the
    ''' next read asks again.
    ''' </summary>
    Public ReadOnly Property EffectivePermissions As spo.BasePermissions
        Get
            If Context.HasExtendedApi AndAlso _effectivePermissions Is Nothing Then
                _effectivePermissions = Context.RequestManager.ModernCollector.GetEffectivePermissions(Context, ListId)
            End If
            Return _effectivePermissions
        End Get
    End Property

    Public ReadOnly Property PermissionsScope As String
        Get
            Return _permissionsScope
        End Get
    End Property

    Public Property IsIncludedInCopy As Boolean
        Get
            Return _isIncludedInCopy
        End Get
        Set(value As Boolean)
            _isIncludedInCopy = value
        End Set
    End Property

    ''' <summary>
    ''' Initialize the list properties with default values
    ''' </summary>
    Private Sub InitListProperties()
        ' Clearing _fields and _views makes Fields and Views load again on their next read.
        _listSchemaXml = Nothing
        _fields = Nothing
        _views = Nothing
        _isCatalog = False
        _allowMultiResponses = False
        _listTemplateType = 0
        _listTemplateName = String.Empty
        _baseType = 0
        _isSearchable = False
        _enableFolderCreation = False
        _isRecycleBinEnabled = False
        _listPageType = String.Empty
        _createdDate = Nothing
        _defaultViewUrl = String.Empty
        _description = String.Empty
        _direction = String.Empty
        _documentTemplateUrl = String.Empty
        _rootFolderPath = String.Empty
        _enableAttachments = False
        _enableModeration = False
        _enableVersioning = False
        _enableMinorVersions = False
        _securityPath = String.Empty
        _forceCheckout = False
        _defaultEditForm = String.Empty
        _defaultDisplayForm = String.Empty
        _itemLimit = 0
        _isHidden = False
        _listId = Guid.Empty
        _imageUrl = String.Empty
        _itemCount = 0
        _itemsPerPage = 5000
        _lastSyncTime = Nothing
        _lastModifiedDate = Nothing
        _isMultipleDataList = False
        _title = String.Empty
        _isPublic = False
        _listVersion = 0
        _templateFeature = String.Empty
        _templateType = 0
        _canAddFolders = False
        _folderDepth = 0
        _listTitle = String.Empty
        _schemaVersion = 0
        _viewCount = 0
        _formCount = 0
        _contentTypeCount = 0
        ' _parentWebUrl and _parentFolder start as the Ψ text. FindFile, FindFolder and FindItem
        ' treat a ParentFolder equal to it as having no folder to put in front of a relative URL.
        _parentWebUrl = ResourceStrings.Ψ()
        ' These locale, time zone and ItemsPerPage defaults stay in place unless a loader replaces
        ' them. The spo.List overload of InitProperties does not set them.
        _localeId = 1033
        _siteLocaleId = 1033
        _timeZoneOffset = -330
        _parentFolder = ResourceStrings.Ψ()
        _listName = String.Empty
        _subtitle = ""
        _urlPath = ""
        _ownerName = ""
    End Sub

    ''' <summary>
    ''' Copies the list's settings, stamps _lastSyncTime with the local clock, and then derives
    ''' ParentFolder, RelativeFolderPath and RootUrl from DefaultViewUrl. The List must already have
    ''' these properties loaded in its client context, because reading an unloaded client-object
    ''' property throws. Such an exception is not caught here and reaches the constructor's caller.
    ''' </summary>
    Private Sub InitProperties(ByVal oList As spo.List)
        _baseType = CInt(oList.BaseType)
        _defaultViewUrl = oList.DefaultViewUrl
        _description = oList.Description
        _direction = oList.Direction
        _documentTemplateUrl = oList.DocumentTemplateUrl
        _contentTypesEnabled = oList.ContentTypesEnabled
        _enableAttachments = oList.EnableAttachments
        _enableModeration = oList.EnableModeration
        _enableVersioning = oList.EnableVersioning
        _enableMinorVersions = oList.EnableMinorVersions
        _forceCheckout = oList.ForceCheckout
        _enableFolderCreation = oList.EnableFolderCreation
        _isHidden = oList.Hidden
        _listId = oList.Id
        _imageUrl = oList.ImageUrl
        _itemCount = oList.ItemCount
        _lastSyncTime = DateTime.Now
        _lastModifiedDate = oList.LastItemModifiedDate
        _isMultipleDataList = oList.MultipleDataList
        _title = oList.Title
        _listTitle = oList.Title
        _parentWebUrl = oList.ParentWebUrl
        Try
            ' Without a default view URL, none of the path fields are derived. ParentFolder keeps
            ' its Ψ default, and RelativeFolderPath and RootUrl stay Nothing.
            If Not String.IsNullOrEmpty(_defaultViewUrl) Then
                ' A view URL ending in the edc text is cut at its last Ψ, leaving the folder that
                ' holds the view. Any other view URL is used whole.
                If DefaultViewUrl.EndsWith(ResourceStrings.edc(), StringComparison.InvariantCultureIgnoreCase) Then
                    _parentFolder = DefaultViewUrl.Substring(0, DefaultViewUrl.LastIndexOf(ResourceStrings.Ψ(), StringComparison.InvariantCultureIgnoreCase)).Trim
                Else
                    _parentFolder = DefaultViewUrl
                End If
                ' For BaseType 1, a folder ending with the eel text is cut back one more level.
                ' When no Ψ is found, LastIndexOf returns -1 and Substring throws. The Catch then
                ' leaves the remaining path fields unset.
                If BaseType = 1 AndAlso _parentFolder.EndsWith(ResourceStrings.eel()) Then
                    _parentFolder = _parentFolder.Substring(0, _parentFolder.LastIndexOf(ResourceStrings.Ψ(), StringComparison.InvariantCultureIgnoreCase)).Trim
                End If

                ' At this point the folder is the list's own path. It becomes RelativeFolderPath
                ' and the tail of RootUrl, and ParentFolder is that path with its last segment
                ' removed.
                Dim sTempServerUrl As String = _parentFolder
                _relativeFolderPath = sTempServerUrl
                If Not String.IsNullOrEmpty(_parentFolder) Then
                    _parentFolder = _parentFolder.Substring(0, _parentFolder.LastIndexOf(ResourceStrings.Ψ(), StringComparison.InvariantCultureIgnoreCase)).Trim
                End If

                ' A list directly under the root leaves an empty parent, which is normalized to
                ' the Ψ text.
                If String.IsNullOrEmpty(_parentFolder) Then
                    _parentFolder = ResourceStrings.Ψ()
                End If
                ' When SiteUrl ends with ParentWebUrl, that suffix is removed before the list path
                ' is appended. For example, with SiteUrl = H + W, ParentWebUrl = W and list path
                ' P, RootUrl is H + P. When SiteUrl does not end with ParentWebUrl, RootUrl is
                ' SiteUrl + P.
                If Context.SiteUrl.EndsWith(_parentWebUrl, True, CultureInfo.InvariantCulture) Then
                    _rootUrl = Context.SiteUrl.Remove(Context.SiteUrl.LastIndexOf(_parentWebUrl, StringComparison.InvariantCultureIgnoreCase)) + sTempServerUrl
                Else
                    _rootUrl = Context.SiteUrl + sTempServerUrl
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.eeo(), ResourceStrings.eeq(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Families above 2007 ask the modern collector with the Guid itself; older families ask the
    ''' legacy one with the id as a string.
    ''' </summary>
    Private Function GetProgId() As String
        If Context.Version.Family > SPVersionFamily.SharePoint2007 Then
            Return Context.RequestManager.ModernCollector.GetProgId(Context.SiteUrl, ListId)
        End If
        Return Context.RequestManager.LegacyCollector.GetProgId(Context.SiteUrl, ListId.ToString)
    End Function

    ''' <summary>
    ''' Rebuilds _fields from the ely child of the list element, replacing any earlier collection,
    ''' and stores that child as ListSchemaXml. An element without children changes nothing. Each
    ''' field child becomes a FieldDefinition. A child that fails to build is logged with its XML
    ''' and skipped, so the collection can hold fewer fields than the schema.
    ''' </summary>
    Private Sub FillListPropertiesFromListXmlElement(ByVal lXmlElement As XmlNode)
        If lXmlElement.ChildNodes.Count > 0 Then
            Dim xFieldCollection As XmlNode = lXmlElement.Item(ResourceStrings.ely())
            _fields = New FieldCollection2(Me)

            Dim lxnField As FieldDefinition = Nothing
            Try
                If Not xFieldCollection Is Nothing Then
                    ' The cast sits inside a Try, so a non-element node is logged instead of
                    ' thrown. The loop below needs the ely child to exist, because it reads its
                    ' ChildNodes outside any Try.
                    _listSchemaXml = CType(xFieldCollection, XmlElement)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.elz(), ResourceStrings.hdf(), ex.Message)
            End Try

            For Each lXmlFieldElement As XmlElement In xFieldCollection.ChildNodes
                Try
                    lxnField = New FieldDefinition(Me, lXmlFieldElement, CType(lXmlElement, XmlElement))
                    _fields.AddField(lxnField)
                    ' Only the field whose Name equals the ele text feeds ChoiceValues. A later
                    ' field with the same name would replace the dictionary.
                    If lxnField.Name = ResourceStrings.ele() Then
                        _choiceValues = New Dictionary(Of String, Integer)
                        Try
                            For Each lXmlFieldElementLookup As XmlElement In lXmlFieldElement.Item(ResourceStrings.gly())
                                Dim lsFieldValue As String = lXmlFieldElementLookup.InnerText.Trim()
                                ' The number is taken from the text before the first Α, and the
                                ' label from ResourceLinkRewriter.StripPrefix. A missing Α, a
                                ' non-numeric prefix or a repeated label throws. That ends this
                                ' field's choice parsing through the Catch, and the pairs already
                                ' added are kept.
                                Dim lsFieldId As Integer = Convert.ToInt32(lsFieldValue.Substring(0, lsFieldValue.IndexOf(ResourceStrings.Α())))
                                Dim lsFieldName As String = ResourceLinkRewriter.StripPrefix(lsFieldValue)
                                _choiceValues.Add(lsFieldName, lsFieldId)
                            Next
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.eeo(), ResourceStrings.glz(), ex.Message)
                        End Try
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.eeo(), ResourceStrings.ema(), ex.Message, lXmlFieldElement.OuterXml)
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns String.Empty, never Nothing, when the attribute is missing.
    ''' </summary>
    Private Function GetAttributeText(ByVal sName As String, ByVal oElement As XmlElement) As String
        Dim sValue As String = String.Empty
        If oElement.HasAttribute(sName) Then
            sValue = oElement.Attributes(sName).Value
        End If
        Return sValue
    End Function

    ''' <summary>
    ''' Integer.TryParse writes 0 to iValue when it fails, so iDefault is restored explicitly. For
    ''' example, the value "abc" with iDefault 5 gives 5, not 0, and a missing attribute also gives
    ''' iDefault.
    ''' </summary>
    Private Function GetAttributeInteger(ByVal sName As String, ByVal oElement As XmlElement, Optional ByVal iDefault As Integer = 0) As Integer
        Dim iValue As Integer
        Dim sValue As String = String.Empty
        iValue = iDefault
        If oElement.HasAttribute(sName) Then
            sValue = oElement.Attributes(sName).Value
            If Not Integer.TryParse(sValue, iValue) Then
                iValue = iDefault
            End If
        End If
        Return iValue
    End Function

    ''' <summary>
    ''' True only when the attribute equals the egw text, ignoring case. Any other value, or a
    ''' missing attribute, gives False.
    ''' </summary>
    Private Function GetAttributeBoolean(ByVal sName As String, ByVal oElement As XmlElement) As Boolean
        Dim bValue As Boolean = False
        If oElement.HasAttribute(sName) Then
            Dim sValue As String = oElement.Attributes(sName).Value
            bValue = String.Compare(sValue, ResourceStrings.egw(), True) = 0
        End If
        Return bValue
    End Function

    ''' <summary>
    ''' Loads once, and only for families up to 2007, so for newer families RoleAssignments returns
    ''' Nothing. When the legacy call returns Nothing, _roleAssignments stays Nothing and the next
    ''' read asks again.
    ''' </summary>
    Private Sub EnsureRoleAssignments()
        Try
            If _roleAssignments Is Nothing AndAlso Context.Version.Family <= SPVersionFamily.SharePoint2007 Then
                Dim oPermissions As XmlNode = RequestManager.LegacyCollector.GetListPermissions(Context.SiteUrl, ListTitle)
                LoadRoleAssignments(oPermissions)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hde(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the same server call as the newer-version branch of LastModifiedDate. It refreshes the
    ''' flag and date fields without going through the property.
    ''' </summary>
    Private Sub RefreshListFlags()
        Context.RequestManager.ModernCollector.LoadListFlags(Context, ListId, _allowContentTypes, _onQuickLaunch, _lastModifiedDate)
    End Sub

    ''' <summary>
    ''' Builds a new collection from the children of the permissions node's first child; anything
    ''' else under that node is ignored. Each entry's gmi attribute becomes SPRights and, through
    ''' PermissionConverter, a base permission. The principal id comes from gmh. A gmg attribute
    ''' marks a group and supplies its name; otherwise hdb, or failing that ªª, supplies a non-group
    ''' name. An entry that fails is logged and skipped.
    ''' </summary>
    Private Sub LoadRoleAssignments(ByVal oPermissions As XmlNode)
        Dim oRoleDefinition As RoleDefinitionItem
        Dim oAssignment As RoleAssignmentInfo
        Dim oBasePermission As SPBasePermission
        Dim oRights As SPRights
        Try
            If oPermissions IsNot Nothing Then
                _roleAssignments = New RoleDefinitionCollection2(Context)
                oRoleDefinition = Nothing
                For Each xPermission As XmlElement In oPermissions.FirstChild.ChildNodes
                    Try
                        oAssignment = Nothing
                        ' Repeats the version condition of EnsureRoleAssignments, so entries are
                        ' added only for families up to 2007.
                        If Context.Version.Family <= SPVersionFamily.SharePoint2007 Then
                            oRights = CType(xPermission.GetAttribute(ResourceStrings.gmi()), SPRights)
                            oBasePermission = PermissionConverter.ToBasePermission(oRights)
                            If xPermission.HasAttribute(ResourceStrings.gmg()) Then
                                oAssignment = New RoleAssignmentInfo(CLng(xPermission.GetAttribute(ResourceStrings.gmh())), xPermission.GetAttribute(ResourceStrings.gmg()), "", SPRoleType.None, oBasePermission, oRights)
                                oAssignment.IsGroup = True
                            ElseIf xPermission.HasAttribute(ResourceStrings.hdb()) Then
                                oAssignment = New RoleAssignmentInfo(CLng(xPermission.GetAttribute(ResourceStrings.gmh())), xPermission.GetAttribute(ResourceStrings.hdb()), "", SPRoleType.None, oBasePermission, oRights)
                                oAssignment.IsGroup = False
                            Else
                                oAssignment = New RoleAssignmentInfo(CLng(xPermission.GetAttribute(ResourceStrings.gmh())), xPermission.GetAttribute(ResourceStrings.ªª()), "", SPRoleType.None, oBasePermission, oRights)
                                oAssignment.IsGroup = False
                            End If
                            oRoleDefinition = New RoleDefinitionItem(Context, oAssignment)
                            _roleAssignments.AddRoleDefinition(oRoleDefinition)
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hdc(), ex.Message)
                    Finally
                        oPermissions = Nothing
                    End Try
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hdd(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The first read may trigger a legacy permissions request through EnsureRoleAssignments.
    ''' </summary>
    Public ReadOnly Property RoleAssignments As RoleDefinitionCollection2
        Get
            EnsureRoleAssignments()
            Return _roleAssignments
        End Get
    End Property

    ''' <summary>
    ''' Always drops the cached fields, so the next Fields read loads them again. Only the exact
    ''' 2007 family also clears the legacy collector's cache and re-reads the schema at once through
    ''' the XmlElement overload of InitProperties.
    ''' </summary>
    Public Sub Reload()
        Try
            _fields = Nothing
            If Context.Version.Family = SPVersionFamily.SharePoint2007 Then
                Context.RequestManager.LegacyCollector.ClearCache()
                Dim lxmlElement As XmlElement = Context.RequestManager.LegacyCollector.GetListSchema(Context.SiteUrl, ListId, ListTitle, False)
                InitProperties(lxmlElement)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªΖ(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Families from 2010 ask the modern collector. Families up to 2007 invert the legacy
    ''' metadata's InheritedSecurity, which is read without a Nothing check, so an absent metadata
    ''' result throws to the caller.
    ''' </summary>
    Public Function HasUniquePermissions() As Boolean
        Dim bResult As Boolean = False
        If Context.Version.Family >= SPVersionFamily.SharePoint2010 Then
            Return Context.RequestManager.ModernCollector.HasUniquePermissions(Context, ListId)
        End If
        If Context.Version.Family <= SPVersionFamily.SharePoint2007 Then
            Dim oMetadata As SiteDataManagement._sListMetadata = Context.RequestManager.LegacyCollector.GetListMetadata(Context.SiteUrl, ListTitle)
            Return Not oMetadata.InheritedSecurity
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' Families above 2003 use GetWebPartProperties2 with Version3 behaviour, and older ones use
    ''' the original call; both read shared storage. Failures are logged and Nothing is returned.
    ''' </summary>
    Public Function GetWebPartProperties(ByVal sPageUrl As String) As XmlNode
        Dim xResult As XmlNode = Nothing
        Dim oService As WebPartPagesManagement.WebPartPagesWebService = New WebPartPagesManagement.WebPartPagesWebService()
        oService.Url = SharePointConnection.BuildServiceUrl(Context.SiteUrl, SharePointConnection.ManagementType.WebPart)
        oService.Credentials = RequestManager.Credentials
        Try
            If RequestManager.SharePointVersion > SPVersionFamily.SharePoint2003 Then
                xResult = oService.GetWebPartProperties2(sPageUrl, WebPartPagesManagement.Storage.Shared, WebPartPagesManagement.SPWebServiceBehavior.Version3)
            Else
                xResult = oService.GetWebPartProperties(sPageUrl, WebPartPagesManagement.Storage.Shared)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hda(), ex.Message)
        End Try
        Return xResult
    End Function

    Public Function BuildFieldXml(ByVal oFields As List(Of FieldDefinition)) As String
        Return RequestManager.ModernCollector.BuildFieldXml(Me, oFields)
    End Function

    ''' <summary>
    ''' Below 2010, uses the Forms service keyed by ListTitle. It skips forms whose egy attribute
    ''' equals hcz and keeps the text after the last Ψ of each gmd attribute. Newer families ask the
    ''' modern collector with RelativeFolderPath. On failure, the list built so far is returned, so
    ''' the result can be partial or empty.
    ''' </summary>
    Public Function GetFormNames() As List(Of String)
        Dim oFormsService As FormsManagement.Forms = Nothing
        Dim lFormNames As List(Of String) = New List(Of String)
        Try
            If Context.Version.Family < SPVersionFamily.SharePoint2010 Then
                oFormsService = New FormsManagement.Forms()
                oFormsService.Url = SharePointConnection.BuildServiceUrl(Context.SiteUrl, SharePointConnection.ManagementType.Forms)
                oFormsService.Credentials = RequestManager.Credentials
                Dim xForms As XmlNode = oFormsService.GetFormCollection(ListTitle)
                For Each xForm As XmlNode In xForms.ChildNodes
                    If xForm.Attributes(ResourceStrings.egy()).Value <> ResourceStrings.hcz() Then
                        Dim sFormName As String = xForm.Attributes(ResourceStrings.gmd()).Value
                        sFormName = sFormName.Substring(sFormName.LastIndexOf(ResourceStrings.Ψ()) + 1)
                        lFormNames.Add(sFormName)
                    End If
                Next
            Else
                lFormNames = Context.RequestManager.ModernCollector.GetFormNames(Context, ListId, RelativeFolderPath)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.eaf(), ex.Message, RootUrl)
        End Try
        Return lFormNames
    End Function

    ''' <summary>
    ''' Visits only the children of the first node in the list. A child whose erq attribute equals
    ''' sCompareString gets sUpdateString, but only when its current text is not empty, so blank
    ''' properties stay blank. CopyWebParts uses this to point list, view and web id properties at
    ''' the target.
    ''' </summary>
    Public Shared Sub SetMatchingNodeText(ByVal ndche As XmlNodeList, ByVal sCompareString As String, ByVal sUpdateString As String)
        Try
            If Not (ndche(0).ChildNodes Is Nothing) Then
                For Each xChildNode As XmlNode In ndche(0).ChildNodes
                    ' A child that has attributes but no erq attribute throws here. The Catch logs
                    ' it and ends the whole pass, so the children after it are not updated.
                    If xChildNode.Attributes IsNot Nothing AndAlso xChildNode.Attributes(ResourceStrings.erq()).Value.Equals(sCompareString) AndAlso Not xChildNode.InnerText.Equals(String.Empty) Then
                        xChildNode.InnerText = sUpdateString
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªЧ(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies each web part listed in webPartsNode from sourcePageUrl on sourceWeb to targetPageUrl
    ''' on this list's web. For every part, it fetches the XML, resolves the source list and a
    ''' target list with the same title, rewrites list, web, folder and content URLs to their target
    ''' equivalents, and adds the part at its source zone and position when that is known. Parts
    ''' that cannot be placed go into failedWebParts with their XML. A second pass replays saved
    ''' views onto the added parts. Returns the error list, or Nothing if setup failed.
    ''' </summary>
    Public Function CopyWebParts(ByVal sourceWeb As SharePointWeb, ByVal targetWeb As SharePointWeb, ByVal sourcePageUrl As String, ByVal targetPageUrl As String, ByVal webPartsNode As XmlNode, ByRef failedWebParts As List(Of WebPartDescriptor)) As List(Of String)
        Dim result As List(Of String) = Nothing
        Dim bCanAdd, bSameList As Boolean
        Dim errors As List(Of String)
        Dim sourceList, targetList As ListDefinition
        Dim sourceService As WebPartPagesManagement.WebPartPagesWebService
        Dim newWebPartId As Guid
        Dim targetService As WebPartPagesManagement.WebPartPagesWebService
        Dim viewXml As String
        Dim addedWebParts As Dictionary(Of String, WebPartContext)
        Dim bAdded As Boolean
        Dim webPartTitle, webPartXml As String
        Dim pageWebParts As List(Of WebPartInfo)
        Dim bWebLink, bListLink, bContentLink, bFolderLink As Boolean
        Dim propertyNodes As XmlNodeList
        Dim bQueryLink, bSourceLink As Boolean
        Dim typeNodes As XmlNodeList
        Dim typeName As String
        Dim webPartDoc As XmlDocument
        Dim matchingUrls As IEnumerable(Of String)
        Dim viewDoc As XmlDocument
        Dim linkUrl As String
        Dim valueNode As XmlNode
        Dim parsedId As Guid
        Dim authority As String
        Dim siteUri As Uri
        Dim linkedWeb, targetLinkedWeb As SharePointWeb
        Dim targetUrl As String
        Dim linkedList As ListDefinition
        Dim linkedSite As SharePointWeb
        Dim targetLinkedList As ListDefinition
        Dim targetSite As SharePointWeb
        Dim mappedUrl As String
        Dim contentUrl As String
        Dim contentList As ListDefinition
        Dim contentSite As SharePointWeb
        Dim targetContentList As ListDefinition
        Dim targetContentSite As SharePointWeb
        Dim contentAuthority As String
        Dim contentUri As Uri
        Dim mappedContentUrl, mappedSiteUrl As String
        Dim targetListRef, sourceListRef As String
        Dim listIdNodes As XmlNodeList
        Dim bFound As Boolean
        Dim descriptor As WebPartDescriptor
        Dim failedDescriptor As WebPartDescriptor
        Dim addedContext As WebPartContext
        Dim targetWebParts As XmlNode
        Dim targetPropertyNodes As XmlNodeList
        Dim viewList, savedSourceList As ListDefinition
        Dim webPartKey, viewName, savedViewXml As String
        Dim viewElement As XmlElement
        Dim targetDoc, viewDoc2 As XmlDocument
        Dim sLinkText As String
        Dim targetValueNode As XmlNode
        Dim viewPropertyDoc As XmlDocument
        Dim parsedTargetId As Guid
        Dim savedViewDoc As XmlDocument
        Dim listView As ListView2

        Try
            sourceService = Nothing
            targetService = Nothing
            newWebPartId = Nothing
            sourceList = Nothing
            targetList = Nothing
            webPartXml = String.Empty
            errors = New List(Of String)
            webPartTitle = String.Empty
            bCanAdd = True
            bSameList = False
            bAdded = False
            viewXml = String.Empty
            addedWebParts = New Dictionary(Of String, WebPartContext)
            ' failedWebParts is replaced with a new list, so anything the caller passed in is
            ' discarded.
            failedWebParts = New List(Of WebPartDescriptor)
            pageWebParts = New List(Of WebPartInfo)
            Try
                sourceService = New WebPartPagesManagement.WebPartPagesWebService
                ' Two proxies are set up. The source proxy is authenticated against sourceWeb, and
                ' the target proxy against this list's web, where the parts are added.
                sourceService.Url = SharePointConnection.BuildServiceUrl(sourceWeb.SiteUrl, SharePointConnection.ManagementType.WebPart)
                sourceService.Credentials = sourceWeb.RequestManager.Credentials
                sourceWeb.RequestManager.ApplySoapAuthentication(sourceService, sourceWeb.SiteUrl)
                targetService = New WebPartPagesManagement.WebPartPagesWebService
                targetService.Url = SharePointConnection.BuildServiceUrl(Context.SiteUrl, SharePointConnection.ManagementType.WebPart)
                targetService.Credentials = RequestManager.Credentials
                RequestManager.ApplySoapAuthentication(targetService, Context.SiteUrl)

                ' Per-part state such as bAdded, the title and the list references is reset at the
                ' top of the loop or in the Finally. bCanAdd is reset only in the not-added
                ' branch, after it has been used.
                For Each webPartNode As XmlNode In webPartsNode
                    Dim webPartId As String
                    bAdded = False
                    webPartTitle = String.Empty
                    webPartId = webPartNode.Attributes(ResourceStrings.ebn()).Value
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), sourcePageUrl, targetPageUrl, webPartId)
                    ' Parts in the ªδ or ªε namespace take their title from the source page's part
                    ' list; other parts take it from their own ebt child. The page list is fetched
                    ' once, on the first such part, and later parts use the Url of the entry with
                    ' the same id.
                    If webPartNode.NamespaceURI.Equals(ResourceStrings.ªδ(), StringComparison.InvariantCultureIgnoreCase) Or webPartNode.NamespaceURI.Equals(ResourceStrings.ªε(), StringComparison.InvariantCultureIgnoreCase) Then
                        If pageWebParts.Count = 0 Then
                            pageWebParts = GetWebPartsOnPage(sourceWeb, sourcePageUrl)
                        Else
                            matchingUrls = pageWebParts.Where(Function(p) String.Equals(p.Id.ToString(), webPartId, StringComparison.InvariantCultureIgnoreCase)).Select(Function(p) p.Url)
                            If matchingUrls IsNot Nothing AndAlso matchingUrls.Count() > 0 Then
                                webPartTitle = matchingUrls.First()
                            End If
                        End If
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.hbl(), webPartTitle)
                    Else
                        If Not IsNothing(webPartNode(ResourceStrings.ebt())) Then
                            webPartTitle = webPartNode(ResourceStrings.ebt()).InnerText
                        End If
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.hbm(), webPartTitle)
                    End If

                    ' Families above 2003 use GetWebPart2 with Version3 behaviour. A webPartId
                    ' that is not a GUID makes New Guid throw outside any inner Try, which ends
                    ' the whole first pass through the outer Catch.
                    If sourceWeb.RequestManager.SharePointVersion > SPVersionFamily.SharePoint2003 Then
                        webPartXml = sourceService.GetWebPart2(sourcePageUrl, New Guid(webPartId), WebPartPagesManagement.Storage.Shared, WebPartPagesManagement.SPWebServiceBehavior.Version3)
                    Else
                        webPartXml = sourceService.GetWebPart(sourcePageUrl, New Guid(webPartId), WebPartPagesManagement.Storage.Shared)
                    End If
                    webPartDoc = New XmlDocument()
                    ' The resolver is turned off on every DOM parse of web part or view XML, so no
                    ' external resources are fetched.
                    webPartDoc.XmlResolver = Nothing
                    webPartDoc.LoadXml(webPartXml)
                    ' The source list is found by the id in ªζ, or failing that in ªη. The target
                    ' is the list with the same title on targetWeb. Either one may be Nothing,
                    ' which the placement step below handles.
                    If webPartDoc.DocumentElement(ResourceStrings.ªζ()) IsNot Nothing AndAlso webPartDoc.DocumentElement(ResourceStrings.ªζ()).InnerText IsNot Nothing Then
                        sourceList = sourceWeb.GetSiteCollectionById(webPartDoc.DocumentElement(ResourceStrings.ªζ()).InnerText)
                        If sourceList IsNot Nothing Then
                            targetList = targetWeb.GetSiteCollectionByName(sourceList.ListTitle)
                        End If
                    ElseIf webPartDoc.DocumentElement(ResourceStrings.ªη()) IsNot Nothing AndAlso webPartDoc.DocumentElement(ResourceStrings.ªη()).InnerText IsNot Nothing Then
                        sourceList = sourceWeb.GetSiteCollectionById(webPartDoc.DocumentElement(ResourceStrings.ªη()).InnerText)
                        If sourceList IsNot Nothing Then
                            targetList = targetWeb.GetSiteCollectionByName(sourceList.ListTitle)
                        End If
                    End If
                    ' The part's view XML is kept in viewXml. It is stored with the added part and
                    ' replayed onto the target in the second pass.
                    If webPartDoc.DocumentElement(ResourceStrings.ªθ()) IsNot Nothing AndAlso webPartDoc.DocumentElement(ResourceStrings.ªθ()).InnerText IsNot Nothing Then
                        viewDoc = New XmlDocument()
                        viewDoc.XmlResolver = Nothing
                        viewDoc.LoadXml(webPartDoc.DocumentElement(ResourceStrings.ªθ()).InnerText)
                        viewXml = viewDoc.DocumentElement.OuterXml.ToString()
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.ªθ(), viewXml)
                    End If

                    bSourceLink = False
                    bWebLink = False
                    bListLink = False
                    bFolderLink = False
                    bContentLink = False
                    bQueryLink = False
                    ' The type name sets one of the web, list or folder link flags. The ªο element
                    ' separately sets the content, query or source link flag. In each If/ElseIf
                    ' chain, the first match wins.
                    typeNodes = webPartDoc.GetElementsByTagName(ResourceStrings.ªκ())
                    typeName = String.Empty
                    If typeNodes IsNot Nothing AndAlso typeNodes.Count > 0 AndAlso typeNodes(0).Attributes(ResourceStrings.erq()) IsNot Nothing Then
                        typeName = typeNodes(0).Attributes(ResourceStrings.erq()).Value
                        If typeName.Contains(ResourceStrings.ªλ()) Then
                            bWebLink = True
                        ElseIf typeName.Contains(ResourceStrings.ªμ()) Then
                            bWebLink = True
                        ElseIf typeName.Contains(ResourceStrings.ªν()) Then
                            bListLink = True
                        ElseIf typeName.Contains(ResourceStrings.ªξ()) Then
                            bFolderLink = True
                        End If
                    End If
                    If webPartDoc.DocumentElement(ResourceStrings.ªο()) IsNot Nothing AndAlso webPartDoc.DocumentElement(ResourceStrings.ªο()).InnerText IsNot Nothing Then
                        typeName = webPartDoc.DocumentElement(ResourceStrings.ªο()).InnerText
                        If typeName.Contains(ResourceStrings.ªπ()) Then
                            bContentLink = True
                        ElseIf typeName.Contains(ResourceStrings.ªρ()) Then
                            bQueryLink = True
                        ElseIf typeName.Contains(ResourceStrings.ªς()) Then
                            bSourceLink = True
                        End If
                    End If

                    ' Walks the children of the first ªσ element. The list id properties ªζ, ggc
                    ' and ªη resolve the source list again and then its same-titled target. Web,
                    ' list or folder link properties, depending on the flags, supply linkUrl for
                    ' remapping. A failing property is logged with its XML, and the next property
                    ' is tried.
                    propertyNodes = webPartDoc.GetElementsByTagName(ResourceStrings.ªσ())
                    If Not propertyNodes Is Nothing And propertyNodes.Count > 0 Then
                        For Each propertyNode As XmlNode In propertyNodes(0).ChildNodes
                            linkUrl = String.Empty
                            Try
                                If propertyNode.Attributes(ResourceStrings.erq()) IsNot Nothing Then
                                    valueNode = propertyNode
                                    If (propertyNode.Attributes(ResourceStrings.erq()).Value.Equals(ResourceStrings.ªζ()) Or propertyNode.Attributes(ResourceStrings.erq()).Value.Equals(ResourceStrings.ggc()) Or propertyNode.Attributes(ResourceStrings.erq()).Value.Equals(ResourceStrings.ªη())) And valueNode.InnerText IsNot String.Empty Then
                                        ' A value that parses as a GUID looks the list up by id;
                                        ' anything else looks it up by title.
                                        If Guid.TryParse(valueNode.InnerText, parsedId) Then
                                            sourceList = sourceWeb.GetSiteCollectionById(propertyNode.InnerText)
                                        Else
                                            sourceList = sourceWeb.GetSiteCollectionByName(valueNode.InnerText)
                                        End If
                                        If sourceList IsNot Nothing Then
                                            targetList = targetWeb.GetSiteCollectionByName(sourceList.ListTitle)
                                        End If
                                    ElseIf bWebLink AndAlso propertyNode.Attributes(ResourceStrings.erq()).Value.Equals(ResourceStrings.ªυ()) AndAlso Not String.IsNullOrEmpty(valueNode.InnerText) Then
                                        linkUrl = valueNode.InnerText
                                    ElseIf bListLink AndAlso propertyNode.Attributes(ResourceStrings.erq()).Value.Equals(ResourceStrings.ªφ()) AndAlso Not String.IsNullOrEmpty(valueNode.InnerText) Then
                                        linkUrl = valueNode.InnerText
                                    ElseIf bFolderLink AndAlso propertyNode.Attributes(ResourceStrings.erq()).Value.Equals(ResourceStrings.ªχ()) AndAlso Not String.IsNullOrEmpty(valueNode.InnerText) Then
                                        linkUrl = valueNode.InnerText
                                    End If
                                    If Not String.IsNullOrEmpty(linkUrl) Then
                                        ' A link that starts with Ψ is made absolute with the
                                        ' source site's scheme and authority before it is
                                        ' resolved.
                                        siteUri = New Uri(SharePointConnection.SafeUnescapeUrl(sourceWeb.SiteUrl))
                                        authority = siteUri.GetLeftPart(UriPartial.Authority)
                                        If linkUrl.StartsWith(ResourceStrings.Ψ()) Then
                                            linkUrl = authority & linkUrl
                                        End If
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbo(), linkUrl)
                                        ' For web links, a link to the source web itself becomes
                                        ' the target web's URL. Any other web is mapped by
                                        ' swapping the ResolvedUrl and is rewritten only when that
                                        ' target web exists.
                                        If bWebLink Then
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbp())
                                            If sourceWeb.Version.Family <= SPVersionFamily.SharePoint2007 Then
                                                linkedWeb = sourceWeb.RequestManager.LegacyCollector.GetWeb(linkUrl, Nothing, False)
                                            Else
                                                linkedWeb = sourceWeb.RequestManager.ModernCollector.GetWeb(linkUrl, Nothing)
                                            End If
                                            If linkedWeb IsNot Nothing Then
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbp(), linkedWeb.SiteUrl)
                                                If String.Equals(linkedWeb.SiteUrl, sourceWeb.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                                                    valueNode.InnerText = targetWeb.SiteUrl
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbp(), ResourceStrings.hbq(), valueNode.InnerText)
                                                Else
                                                    ' Replaces the source web's ResolvedUrl with the
                                                    ' target's. For example, ResolvedA + S becomes
                                                    ' ResolvedB + S, so subsites keep their relative
                                                    ' path. A link that does not contain ResolvedA is
                                                    ' left unchanged.
                                                    targetUrl = linkUrl.Replace(sourceWeb.ResolvedUrl, targetWeb.ResolvedUrl)
                                                    If targetWeb.Version.Family <= SPVersionFamily.SharePoint2007 Then
                                                        targetLinkedWeb = targetWeb.RequestManager.LegacyCollector.GetWeb(targetUrl, Nothing, False)
                                                    Else
                                                        targetLinkedWeb = targetWeb.RequestManager.ModernCollector.GetWeb(targetUrl, Nothing)
                                                    End If
                                                    If targetLinkedWeb IsNot Nothing Then
                                                        valueNode.InnerText = targetLinkedWeb.SiteUrl
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbp(), ResourceStrings.hbr(), valueNode.InnerText)
                                                    End If
                                                End If
                                            End If
                                        ElseIf bListLink OrElse bFolderLink Then
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.ªψ())
                                            ' A Nothing site makes FindListDefinition throw here.
                                            ' The property Catch logs it, and the loop moves on to
                                            ' the next property.
                                            linkedSite = sourceWeb.RequestManager.FetchSiteData(linkUrl, "", Nothing)
                                            linkedList = linkedSite.FindListDefinition(linkUrl)
                                            If linkedList IsNot Nothing Then
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.ªψ(), linkedList.RootUrl)
                                                If String.Equals(linkedSite.SiteUrl, sourceWeb.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                                                    targetLinkedList = targetWeb.GetSiteCollectionByName(linkedList.ListTitle)
                                                    If targetLinkedList IsNot Nothing Then
                                                        ' Only the list root inside the link is swapped, and
                                                        ' the rest is kept. For example, RootA + X becomes
                                                        ' RootB + X, where RootB is the same-titled target
                                                        ' list's RootUrl.
                                                        valueNode.InnerText = linkUrl.Replace(linkedList.RootUrl, targetLinkedList.RootUrl)
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.ªψ(), ResourceStrings.hbq(), valueNode.InnerText)
                                                    End If
                                                Else
                                                    mappedUrl = linkUrl.Replace(sourceWeb.ResolvedUrl, targetWeb.ResolvedUrl)
                                                    targetSite = targetWeb.RequestManager.FetchSiteData(mappedUrl, "", Nothing)
                                                    If targetSite IsNot Nothing Then
                                                        targetLinkedList = targetSite.GetSiteCollectionByName(linkedList.ListTitle)
                                                        If targetLinkedList IsNot Nothing Then
                                                            valueNode.InnerText = linkUrl.Replace(linkedList.RootUrl, targetLinkedList.RootUrl)
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.ªψ(), ResourceStrings.hbr(), valueNode.InnerText)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.ªω(), ex.Message, propertyNode.OuterXml)
                            End Try
                        Next
                    End If

                    ' Content, query and source links are rewritten on the document element
                    ' itself. A query link counts only when ªό equals eof, ignoring case. When the
                    ' URL belongs to a list, the list root is swapped, and only content and query
                    ' links are rewritten in that case. When it does not belong to a list, the
                    ' site URL is swapped, which also covers source links.
                    If bContentLink OrElse bQueryLink OrElse bSourceLink Then
                        Try
                            contentUrl = String.Empty
                            If bContentLink AndAlso webPartDoc.DocumentElement(ResourceStrings.ªϊ()) IsNot Nothing AndAlso webPartDoc.DocumentElement(ResourceStrings.ªϊ()).InnerText IsNot Nothing Then
                                contentUrl = webPartDoc.DocumentElement(ResourceStrings.ªϊ()).InnerText
                            ElseIf bQueryLink AndAlso webPartDoc.DocumentElement(ResourceStrings.ªϋ()) IsNot Nothing AndAlso webPartDoc.DocumentElement(ResourceStrings.ªϋ()).InnerText IsNot Nothing AndAlso webPartDoc.DocumentElement(ResourceStrings.ªό()) IsNot Nothing AndAlso webPartDoc.DocumentElement(ResourceStrings.ªό()).InnerText IsNot Nothing AndAlso String.Equals(webPartDoc.DocumentElement(ResourceStrings.ªό()).InnerText, ResourceStrings.eof(), StringComparison.InvariantCultureIgnoreCase) Then
                                contentUrl = webPartDoc.DocumentElement(ResourceStrings.ªϋ()).InnerText
                            ElseIf bSourceLink AndAlso webPartDoc.DocumentElement(ResourceStrings.ªύ()) IsNot Nothing AndAlso webPartDoc.DocumentElement(ResourceStrings.ªύ()).InnerText IsNot Nothing Then
                                contentUrl = webPartDoc.DocumentElement(ResourceStrings.ªύ()).InnerText
                            End If
                            If Not String.IsNullOrEmpty(contentUrl) Then
                                contentUri = New Uri(SharePointConnection.SafeUnescapeUrl(sourceWeb.SiteUrl))
                                contentAuthority = contentUri.GetLeftPart(UriPartial.Authority)
                                If contentUrl.StartsWith(ResourceStrings.Ψ()) Then
                                    contentUrl = contentAuthority & contentUrl
                                End If
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbo(), contentUrl)
                                ' FetchSiteData's result is used without a Nothing check. Any
                                ' failure lands in this block's Catch, which logs the whole part
                                ' XML, and the part continues to placement.
                                contentSite = sourceWeb.RequestManager.FetchSiteData(contentUrl, "", Nothing)
                                contentList = contentSite.FindListDefinition(contentUrl)
                                If contentList IsNot Nothing Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbs(), contentList.RootUrl)
                                    If String.Equals(contentSite.SiteUrl, sourceWeb.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                                        targetContentList = targetWeb.GetSiteCollectionByName(contentList.ListTitle)
                                        If targetContentList IsNot Nothing Then
                                            If bContentLink Then
                                                webPartDoc.DocumentElement(ResourceStrings.ªϊ()).InnerText = contentUrl.Replace(contentList.RootUrl, targetContentList.RootUrl)
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbt(), webPartDoc.DocumentElement(ResourceStrings.ªϊ()).InnerText)
                                            ElseIf bQueryLink Then
                                                webPartDoc.DocumentElement(ResourceStrings.ªϋ()).InnerText = contentUrl.Replace(contentList.RootUrl, targetContentList.RootUrl)
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbu(), webPartDoc.DocumentElement(ResourceStrings.ªϋ()).InnerText)
                                            End If
                                        End If
                                    Else
                                        mappedContentUrl = contentUrl.Replace(sourceWeb.ResolvedUrl, targetWeb.ResolvedUrl)
                                        targetContentSite = targetWeb.RequestManager.FetchSiteData(mappedContentUrl, "", Nothing)
                                        If targetContentSite IsNot Nothing Then
                                            targetContentList = targetContentSite.GetSiteCollectionByName(contentList.ListTitle)
                                            If targetContentList IsNot Nothing Then
                                                If bContentLink Then
                                                    webPartDoc.DocumentElement(ResourceStrings.ªϊ()).InnerText = contentUrl.Replace(contentList.RootUrl, targetContentList.RootUrl)
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbt(), webPartDoc.DocumentElement(ResourceStrings.ªϊ()).InnerText)
                                                ElseIf bQueryLink Then
                                                    webPartDoc.DocumentElement(ResourceStrings.ªϋ()).InnerText = contentUrl.Replace(contentList.RootUrl, targetContentList.RootUrl)
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbu(), webPartDoc.DocumentElement(ResourceStrings.ªϋ()).InnerText)
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf String.Equals(contentSite.SiteUrl, sourceWeb.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                                    If bContentLink Then
                                        webPartDoc.DocumentElement(ResourceStrings.ªϊ()).InnerText = contentUrl.Replace(sourceWeb.SiteUrl, targetWeb.SiteUrl)
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbt(), webPartDoc.DocumentElement(ResourceStrings.ªϊ()).InnerText)
                                    ElseIf bQueryLink Then
                                        webPartDoc.DocumentElement(ResourceStrings.ªϋ()).InnerText = contentUrl.Replace(sourceWeb.SiteUrl, targetWeb.SiteUrl)
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbu(), webPartDoc.DocumentElement(ResourceStrings.ªϋ()).InnerText)
                                    ElseIf bSourceLink Then
                                        webPartDoc.DocumentElement(ResourceStrings.ªύ()).InnerText = contentUrl.Replace(sourceWeb.SiteUrl, targetWeb.SiteUrl)
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbv(), webPartDoc.DocumentElement(ResourceStrings.ªύ()).InnerText)
                                    End If
                                Else
                                    mappedSiteUrl = contentUrl.Replace(sourceWeb.ResolvedUrl, targetWeb.ResolvedUrl)
                                    targetContentSite = targetWeb.RequestManager.FetchSiteData(mappedSiteUrl, "", Nothing)
                                    If targetContentSite IsNot Nothing Then
                                        If bContentLink Then
                                            webPartDoc.DocumentElement(ResourceStrings.ªϊ()).InnerText = contentUrl.Replace(contentSite.SiteUrl, targetContentSite.SiteUrl)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbt(), webPartDoc.DocumentElement(ResourceStrings.ªϊ()).InnerText)
                                        ElseIf bQueryLink Then
                                            webPartDoc.DocumentElement(ResourceStrings.ªϋ()).InnerText = contentUrl.Replace(contentSite.SiteUrl, targetContentSite.SiteUrl)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbu(), webPartDoc.DocumentElement(ResourceStrings.ªϋ()).InnerText)
                                        ElseIf bSourceLink Then
                                            webPartDoc.DocumentElement(ResourceStrings.ªύ()).InnerText = contentUrl.Replace(contentSite.SiteUrl, targetContentSite.SiteUrl)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.hbv(), webPartDoc.DocumentElement(ResourceStrings.ªύ()).InnerText)
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbn(), ResourceStrings.ªώ(), ex.Message, webPartDoc.OuterXml)
                        End Try
                    End If

                    ' A target list was found, so the part is pointed at it. For sources of 2010
                    ' and later, a target list whose ListId equals this list's ListId skips the
                    ' part entirely, with no error and no failed entry.
                    If targetList IsNot Nothing Then
                        If sourceWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbw(), ResourceStrings.hbx(), targetList.ListId, ListId)
                            If Object.Equals(targetList.ListId, ListId) Then
                                sourceList = Nothing
                                ' Continue For skips the Try below, whose Finally would otherwise
                                ' clear these, so they are cleared here to keep them from leaking
                                ' into the next part.
                                targetList = Nothing
                                Continue For
                            End If
                        End If
                        ' Parts with a property block get uppercase GUIDs for the list id
                        ' properties, with ggc wrapped in ªЁ and fes. They also get the target's
                        ' folder path, default view id and web id. Empty properties stay empty
                        ' because SetMatchingNodeText skips them.
                        If propertyNodes IsNot Nothing AndAlso propertyNodes.Count > 0 Then
                            SetMatchingNodeText(propertyNodes, ResourceStrings.ªζ(), targetList.ListId.ToString().ToUpper())
                            SetMatchingNodeText(propertyNodes, ResourceStrings.ggc(), ResourceStrings.ªЁ() & targetList.ListId.ToString().ToUpper() & ResourceStrings.fes())
                            SetMatchingNodeText(propertyNodes, ResourceStrings.ªη(), targetList.ListId.ToString().ToUpper())
                            SetMatchingNodeText(propertyNodes, ResourceStrings.ªЂ(), targetList.RelativeFolderPath)
                            If targetList.Views.DefaultView IsNot Nothing Then
                                SetMatchingNodeText(propertyNodes, ResourceStrings.ªЃ(), targetList.Views.DefaultView.Id.ToString().ToUpper())
                            End If
                            SetMatchingNodeText(propertyNodes, ResourceStrings.ªЄ(), targetList.Context.WebId.ToString().ToUpper())
                        Else
                            ' Parts without a property block get the list reference written on the
                            ' document element. When that reference equals the one built from this
                            ' list's id, the part is not added, and bSameList keeps it out of the
                            ' error list.
                            sourceListRef = ResourceStrings.ªЁ() & ListId.ToString() & ResourceStrings.fes()
                            targetListRef = ResourceStrings.ªЁ() & targetList.ListId.ToString() & ResourceStrings.fes()
                            If String.Equals(sourceListRef, targetListRef, StringComparison.InvariantCultureIgnoreCase) Then
                                bCanAdd = False
                                bSameList = True
                            End If
                            webPartDoc.DocumentElement(ResourceStrings.ªζ()).InnerText = ResourceStrings.ªЁ() & targetList.ListId.ToString() & ResourceStrings.fes()
                            Try
                                listIdNodes = webPartDoc.GetElementsByTagName(ResourceStrings.ggc())
                                ' ggc gets the plain GUID here, unlike the wrapped form used on
                                ' the property path. A missing ªЅ child makes the next line throw;
                                ' the Catch logs it, and the part is still added with the changes
                                ' made so far.
                                If listIdNodes.Count > 0 Then
                                    webPartDoc.DocumentElement(ResourceStrings.ggc()).InnerText = targetList.ListId.ToString()
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hby(), ResourceStrings.hbn(), ResourceStrings.ªІ(), ResourceStrings.hbz())
                                End If
                                webPartDoc.DocumentElement(ResourceStrings.ªЅ()).InnerText = targetList.RelativeFolderPath
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hby(), ResourceStrings.hbn(), ResourceStrings.ªІ(), ex.Message, webPartDoc.OuterXml)
                            End Try
                        End If
                    ElseIf sourceList IsNot Nothing AndAlso targetList Is Nothing Then
                        errors.Add(ResourceStrings.ªЇ() & sourceList.ListTitle & ResourceStrings.ªЈ())
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hby(), ResourceStrings.hbn(), ResourceStrings.ªЇ() & sourceList.ListTitle & ResourceStrings.ªЈ())
                        bCanAdd = False
                    End If

                    Try
                        ' A part that has an entry in the source page list is added with that
                        ' entry's Name as zone and Ordinal as zone index. Otherwise, or when the
                        ' page list is empty, AddWebPart places it by default.
                        If bCanAdd Then
                            bAdded = True
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.hca(), ResourceStrings.gnd())
                            If pageWebParts.Count > 0 Then
                                bFound = False
                                For Each pageWebPart As WebPartInfo In pageWebParts
                                    If webPartId = pageWebPart.Id.ToString() Then
                                        newWebPartId = targetService.AddWebPartToZone(targetPageUrl, webPartDoc.OuterXml, WebPartPagesManagement.Storage.Shared, pageWebPart.Name, pageWebPart.Ordinal)
                                        bFound = True
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hcb(), ResourceStrings.ªБ(), pageWebPart.Name, pageWebPart.Ordinal)
                                        Exit For
                                    End If
                                Next
                                If Not bFound Then
                                    newWebPartId = targetService.AddWebPart(targetPageUrl, webPartDoc.OuterXml, WebPartPagesManagement.Storage.Shared)
                                End If
                            Else
                                newWebPartId = targetService.AddWebPart(targetPageUrl, webPartDoc.OuterXml, WebPartPagesManagement.Storage.Shared)
                            End If
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.hca(), ResourceStrings.gza())
                            ' A part that is not added is kept as a descriptor. Description holds
                            ' this list's title, ZoneName the zone, PartTitle the ordinal as text,
                            ' and ConnectionId the rewritten XML. Zone and ordinal are filled only
                            ' when the page list has a matching entry.
                            descriptor = New WebPartDescriptor()
                            descriptor.Description = ListTitle
                            If pageWebParts.Count > 0 Then
                                For Each pageWebPart As WebPartInfo In pageWebParts
                                    If String.Equals(pageWebPart.Id.ToString(), webPartId) Then
                                        descriptor.ZoneName = pageWebPart.Name
                                        descriptor.PartTitle = pageWebPart.Ordinal.ToString()
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hcc(), ResourceStrings.hcd(), descriptor.ZoneName, descriptor.PartTitle)
                                    End If
                                Next
                            End If
                            descriptor.ConnectionId = webPartDoc.OuterXml
                            failedWebParts.Add(descriptor)
                            ' A part skipped as the same list gets a failed descriptor but no
                            ' error message. Other refusals name the part by its title, or by its
                            ' id when the title is empty.
                            If Not bSameList Then
                                If String.IsNullOrEmpty(webPartTitle) Then
                                    errors.Add(ResourceStrings.efi() & webPartId & ResourceStrings.ªЎ())
                                Else
                                    errors.Add(ResourceStrings.efi() & webPartTitle & ResourceStrings.ªЎ())
                                End If
                            End If
                            ' Restored so that the next part starts from the default.
                            bCanAdd = True
                        End If
                    Catch ex As SoapException
                        ' A SOAP fault during the add produces an error carrying the fault detail
                        ' and a failed descriptor, as in the refusal branch. Other exceptions only
                        ' add an error message.
                        bAdded = False
                        If String.IsNullOrEmpty(webPartTitle) Then
                            errors.Add(ResourceStrings.efi() & webPartId & ResourceStrings.egb() & ex.Detail.InnerText)
                        Else
                            errors.Add(ResourceStrings.efi() & webPartTitle & ResourceStrings.egb() & ex.Detail.InnerText)
                        End If
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hce(), ResourceStrings.hcf(), targetPageUrl, ex.Detail.InnerText & webPartTitle & webPartDoc.OuterXml)
                        failedDescriptor = New WebPartDescriptor()
                        failedDescriptor.Description = ListTitle
                        If pageWebParts.Count > 0 Then
                            For Each pageWebPart As WebPartInfo In pageWebParts
                                If String.Equals(pageWebPart.Id.ToString(), webPartId) Then
                                    failedDescriptor.ZoneName = pageWebPart.Name
                                    failedDescriptor.PartTitle = pageWebPart.Ordinal.ToString()
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hcg(), ResourceStrings.hch(), failedDescriptor.ZoneName, failedDescriptor.PartTitle)
                                End If
                            Next
                        End If
                        failedDescriptor.ConnectionId = webPartDoc.OuterXml
                        failedWebParts.Add(failedDescriptor)
                    Catch ex As Exception
                        bAdded = False
                        errors.Add(ResourceStrings.efi() & webPartTitle & ResourceStrings.egb() & ex.Message)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hby(), ResourceStrings.hci(), ex.Message & webPartTitle & webPartDoc.OuterXml)
                    Finally
                        ' Only added parts are recorded. Each is keyed by the new id's ToString
                        ' and stores the source view XML and source list for the second pass.
                        If bAdded Then
                            addedContext = New WebPartContext()
                            addedContext.Label = viewXml
                            addedContext.Server = sourceList
                            addedWebParts.Add(newWebPartId.ToString(), addedContext)
                        End If
                        sourceList = Nothing
                        targetList = Nothing
                    End Try
                Next
            Catch ex As SoapException
                If Not String.IsNullOrEmpty(webPartTitle) Then
                    errors.Add(ResourceStrings.efi() & webPartTitle & ResourceStrings.egb() & ex.Detail.InnerText)
                End If
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hby(), ResourceStrings.hcj(), ex.Detail.InnerText & webPartTitle & targetPageUrl)
            Catch ex As Exception
                errors.Add(ResourceStrings.efi() & webPartTitle & ResourceStrings.egb() & ex.Message)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hck(), ex.Message & targetPageUrl)
            Finally
                ' The proxies are disposed and pageWebParts is released here, before the view pass
                ' starts.
                If sourceService IsNot Nothing Then
                    sourceService.Dispose()
                End If
                If targetService IsNot Nothing Then
                    targetService.Dispose()
                End If
                pageWebParts = Nothing
            End Try

            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.ece())
            Try
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.ªЙ())
                ' Second pass: each part now on RootUrl is matched to an added part by id.
                ' Failures inside the loop are logged per part; a failure to obtain or iterate the
                ' list is logged once, and the errors are still returned.
                targetWebParts = GetWebPartProperties(RootUrl)
                For Each targetNode As XmlNode In targetWebParts
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hcl(), ResourceStrings.hcm(), targetNode.OuterXml)
                    Try
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.ªЛ())
                        viewList = Nothing
                        ' dzi is replaced by fgd so that the id text matches the keys stored from
                        ' newWebPartId.ToString(). A part that was not added by this call throws
                        ' KeyNotFoundException here and is skipped through the per-part Catch.
                        webPartKey = targetNode.Attributes(ResourceStrings.ebn()).Value.Replace(ResourceStrings.dzi(), ResourceStrings.fgd())
                        savedViewXml = addedWebParts(webPartKey).Label
                        savedSourceList = addedWebParts(webPartKey).Server
                        viewElement = Nothing
                        viewName = Nothing
                        If Not IsNothing(targetNode(ResourceStrings.ebt())) Then
                            webPartTitle = targetNode(ResourceStrings.ebt()).InnerText
                        End If
                        If RequestManager.SharePointVersion > SPVersionFamily.SharePoint2003 Then
                            webPartXml = targetService.GetWebPart2(RootUrl, New Guid(webPartKey), WebPartPagesManagement.Storage.Shared, WebPartPagesManagement.SPWebServiceBehavior.Version3)
                        Else
                            webPartXml = targetService.GetWebPart(RootUrl, New Guid(webPartKey), WebPartPagesManagement.Storage.Shared)
                        End If
                        targetDoc = New XmlDocument()
                        targetDoc.XmlResolver = Nothing
                        targetDoc.LoadXml(webPartXml)
                        ' The list whose view is updated comes from ªζ, then from the list id
                        ' properties. The view name comes from ªН, then from the ekt attribute of
                        ' the ªθ view XML, then from the ªτ property or the ªН and ªС properties.
                        ' Each later source overrides an earlier one.
                        If targetDoc.DocumentElement(ResourceStrings.ªζ()) IsNot Nothing AndAlso targetDoc.DocumentElement(ResourceStrings.ªζ()).InnerText IsNot Nothing Then
                            viewList = Context.GetSiteCollectionById(targetDoc.DocumentElement(ResourceStrings.ªζ()).InnerText)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.ªМ(), viewList.ListTitle)
                        End If
                        If targetDoc.DocumentElement(ResourceStrings.ªН()) IsNot Nothing AndAlso targetDoc.DocumentElement(ResourceStrings.ªН()).InnerText IsNot Nothing Then
                            viewName = targetDoc.DocumentElement(ResourceStrings.ªН()).InnerText
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.ªО(), viewName)
                        End If
                        If targetDoc.DocumentElement(ResourceStrings.ªθ()) IsNot Nothing AndAlso targetDoc.DocumentElement(ResourceStrings.ªθ()).InnerText IsNot Nothing Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.ªП())
                            viewDoc2 = New XmlDocument()
                            viewDoc2.XmlResolver = Nothing
                            viewDoc2.LoadXml(targetDoc.DocumentElement(ResourceStrings.ªθ()).InnerText)
                            viewName = viewDoc2.DocumentElement.GetAttribute(ResourceStrings.ekt())
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.ªР(), viewName)
                        End If
                        targetPropertyNodes = targetDoc.GetElementsByTagName(ResourceStrings.ªσ())
                        If Not targetPropertyNodes Is Nothing And targetPropertyNodes.Count > 0 Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.hcn())
                            For Each targetPropertyNode As XmlNode In targetPropertyNodes(0).ChildNodes
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.hco())
                                sLinkText = String.Empty
                                If targetPropertyNode.Attributes(ResourceStrings.erq()) IsNot Nothing Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.hcp())
                                    targetValueNode = targetPropertyNode
                                    If targetPropertyNode.Attributes(ResourceStrings.erq()).Value.Equals(ResourceStrings.ªτ(), StringComparison.InvariantCultureIgnoreCase) Then
                                        viewXml = targetValueNode.InnerText
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.hcq(), viewXml)
                                        viewPropertyDoc = New XmlDocument()
                                        viewPropertyDoc.XmlResolver = Nothing
                                        viewPropertyDoc.LoadXml(viewXml)
                                        viewName = viewPropertyDoc.DocumentElement.GetAttribute(ResourceStrings.ekt())
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.hcr(), viewName)
                                    End If
                                    If (targetPropertyNode.Attributes(ResourceStrings.erq()).Value.Equals(ResourceStrings.ªζ()) Or targetPropertyNode.Attributes(ResourceStrings.erq()).Value.Equals(ResourceStrings.ggc()) Or targetPropertyNode.Attributes(ResourceStrings.erq()).Value.Equals(ResourceStrings.ªη())) And targetValueNode.InnerText IsNot String.Empty Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.hcs())
                                        If Guid.TryParse(targetValueNode.InnerText, parsedTargetId) Then
                                            viewList = Context.GetSiteCollectionById(targetPropertyNode.InnerText)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.hct(), viewList.ListTitle)
                                        Else
                                            viewList = Context.GetSiteCollectionByName(targetValueNode.InnerText)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.hcu(), viewList.ListTitle)
                                        End If
                                    ElseIf (targetPropertyNode.Attributes(ResourceStrings.erq()).Value.Equals(ResourceStrings.ªН()) Or targetPropertyNode.Attributes(ResourceStrings.erq()).Value.Equals(ResourceStrings.ªС())) And targetValueNode.InnerText IsNot String.Empty Then
                                        viewName = targetDoc.DocumentElement(ResourceStrings.ªН()).InnerText
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.hcv(), viewName)
                                    End If
                                End If
                            Next
                        End If
                        ' With a view name, the view saved from the source part is parsed into a
                        ' ListView2 for the resolved list and pushed with UpdateListView, along
                        ' with the source list. Without a view name, the part stays as added.
                        If Not String.IsNullOrEmpty(viewName) Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.hcw())
                            savedViewDoc = New XmlDocument()
                            savedViewDoc.XmlResolver = Nothing
                            savedViewDoc.LoadXml(savedViewXml)
                            viewElement = savedViewDoc.DocumentElement
                            listView = New ListView2(viewElement, viewList)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.hcx(), listView.Title)
                            Context.RequestManager.ModernCollector.UpdateListView(viewList, Context, listView, viewName, savedSourceList, False)
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.ªТ(), ex.Message)
                    End Try
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.ªУ(), ex.Message)
            End Try
            ' errors is returned even when a failure ended the first pass early, so the caller
            ' sees the errors gathered up to that point.
            result = errors
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.ªК(), ResourceStrings.hcy(), ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Always returns Nothing; the call is made only for its effect through the collector.
    ''' </summary>
    Public Function NotifyContentType(ByVal contentType As ContentTypeInfo) As Object
        RequestManager.ModernCollector.NotifyContentType(Me, contentType)
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies the server's reply back into the cached flags, passing each current value as the
    ''' second argument of PermissionConverter.ParseBool. Version is parsed with the invariant
    ''' culture and updates SchemaVersion only when it is an integer. The next UpdateList sends the
    ''' refreshed number.
    ''' </summary>
    Private Sub ApplyListProperties(ByVal oProperties As ListPropertiesSchema)
        _enableAttachments = PermissionConverter.ParseBool(oProperties.EnableAttachments, _enableAttachments)
        _enableVersioning = PermissionConverter.ParseBool(oProperties.EnableVersioning, _enableVersioning)
        _enableMinorVersions = PermissionConverter.ParseBool(oProperties.EnableMinorVersion, _enableMinorVersions)
        _enableModeration = PermissionConverter.ParseBool(oProperties.EnableModeration, _enableModeration)
        _allowMultiResponses = PermissionConverter.ParseBool(oProperties.AllowMultiResponses, _allowMultiResponses)
        _forceCheckout = PermissionConverter.ParseBool(oProperties.RequireCheckout, _forceCheckout)
        Dim iVersion As Integer
        If Integer.TryParse(Convert.ToString(oProperties.Version), NumberStyles.Integer, CultureInfo.InvariantCulture, iVersion) Then
            _schemaVersion = iVersion
        End If
    End Sub

    ''' <summary>
    ''' The first read creates a folder reference with an empty name for RelativeFolderPath and
    ''' caches it.
    ''' </summary>
    Public ReadOnly Property RootFolder As RemoteListItem
        Get
            If _rootFolder Is Nothing Then
                _rootFolder = New RemoteListItem(String.Empty, RelativeFolderPath, Nothing, Me, True)
            End If
            Return _rootFolder
        End Get
    End Property

    ''' <summary>
    ''' Uploads through the target list's own connection. The result is True whenever UploadFile
    ''' returns, and its exceptions reach the caller.
    ''' </summary>
    Public Function CopyFileTo(ByVal targetList As ListDefinition, ByVal sFileName As String, ByVal oContent As Stream) As Boolean
        Dim sTargetUrl As String
        Dim sSourceUrl As String
        Dim bResult As Boolean
        sTargetUrl = targetList.Context.SiteUrl.Trim().TrimEnd("/"c) & ResourceStrings.Ψ() & sFileName
        sSourceUrl = Context.SiteUrl.Trim().TrimEnd("/"c) & ResourceStrings.Ψ() & sFileName
        targetList.RequestManager.ModernCollector.UploadFile(targetList, sFileName, oContent)
        bResult = True
        Return bResult
    End Function

    ''' <summary>
    ''' Resolved once and cached. Up to 2007, the connection returns the id text for RootUrl; when
    ''' that text contains eod, only the part before the first comma is used, so A,B gives A. Newer
    ''' families ask the modern collector with _clientContext. The id is then looked up with
    ''' FindContentTypeByName, which compares against cached ids. A failed lookup leaves the value
    ''' Nothing, so the next read tries again.
    ''' </summary>
    Public ReadOnly Property DefaultContentType As ContentTypeInfo
        Get
            Dim locs As String
            Dim sContentTypeIds As String
            Try
                If _defaultContentType Is Nothing Then
                    locs = String.Empty
                    If Context.RequestManager.SharePointVersion <= SPVersionFamily.SharePoint2007 Then
                        sContentTypeIds = Context.RequestManager.RequestClient.GetDefaultContentTypeIds(Context.SiteUrl, RootUrl)
                        If Not String.IsNullOrEmpty(sContentTypeIds) Then
                            If sContentTypeIds.Contains(ResourceStrings.eod()) Then
                                locs = sContentTypeIds.Split(","c)(0)
                            Else
                                locs = sContentTypeIds
                            End If
                        End If
                    Else
                        locs = Context.RequestManager.ModernCollector.GetDefaultContentTypeId(_clientContext, ListId)
                    End If
                    If Not String.IsNullOrEmpty(locs) Then
                        _defaultContentType = FindContentTypeByName(locs)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbk(), ex.Message)
            End Try
            Return _defaultContentType
        End Get
    End Property

    ''' <summary>
    ''' The DocumentLoader is created on first use and kept. Failures are logged, and an empty
    ''' dictionary is returned.
    ''' </summary>
    Public Function GetFolderProperties(ByVal folder As RemoteListItem) As Dictionary(Of String, String)
        Dim oProperties As New Dictionary(Of String, String)
        Try
            If _documentLoader Is Nothing Then
                _documentLoader = New DocumentLoader(Me)
            End If
            oProperties = _documentLoader.GetProperties(folder)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbh(), ex.Message)
        End Try
        Return oProperties
    End Function

    ''' <summary>
    ''' Acts only after Fields has been loaded. The existing collection is cleared in place, and the
    ''' schema is re-read through the legacy collector whatever the version family.
    ''' </summary>
    Friend Sub RefreshPropertiesBag()
        Try
            If Not _fields Is Nothing Then
                _fields.Clear()
                Dim lxmlElement As XmlElement = Context.RequestManager.LegacyCollector.GetListSchema(Context.SiteUrl, ListId, ListTitle, False)
                InitProperties(lxmlElement)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbi(), ResourceStrings.hbj())
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbi(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A URL under SiteUrl, compared without regard to case, is made relative and prefixed with
    ''' ParentFolder, unless ParentFolder still holds the Ψ default. Other URLs are used unchanged.
    ''' The name is the text after the last Ψ. For example, SiteUrl + R with ParentFolder F gives
    ''' the relative URL F + R.
    ''' </summary>
    Public Function FindFile(ByVal sUrl As String) As ResourceLinkRewriter
        Dim sName As String
        Dim sRelativeUrl As String = sUrl
        If sRelativeUrl.StartsWith(Context.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
            sRelativeUrl = sRelativeUrl.Substring(Context.SiteUrl.Length)
            If ParentFolder <> ResourceStrings.Ψ() Then
                sRelativeUrl = ParentFolder & sRelativeUrl
            End If
        End If
        sName = sRelativeUrl.Substring(sRelativeUrl.LastIndexOf(ResourceStrings.Ψ()) + 1)
        Return MakeFileReference(sName, sRelativeUrl, True)
    End Function

    ''' <summary>
    ''' The node is cast to XmlElement, so a non-element node throws InvalidCastException.
    ''' </summary>
    Public Function FindFile(ByVal xNode As XmlNode) As ResourceLinkRewriter
        Return New ResourceLinkRewriter(CType(xNode, XmlElement), Nothing, Me)
    End Function

    ''' <summary>
    ''' Handles the URL the same way as FindFile(String) but returns a folder reference.
    ''' </summary>
    Public Function FindFolder(ByVal sUrl As String) As RemoteListItem
        Dim sName As String
        Dim sRelativeUrl As String = sUrl
        If sRelativeUrl.StartsWith(Context.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
            sRelativeUrl = sRelativeUrl.Substring(Context.SiteUrl.Length)
            If ParentFolder <> ResourceStrings.Ψ() Then
                sRelativeUrl = ParentFolder & sRelativeUrl
            End If
        End If
        sName = sRelativeUrl.Substring(sRelativeUrl.LastIndexOf(ResourceStrings.Ψ()) + 1)
        Return MakeFolderReference(sName, sRelativeUrl, True)
    End Function

    Public Function GetFolderProperties(ByVal sUrl As String, ByVal folder As RemoteListItem) As Dictionary(Of String, String)
        Dim oProperties As New Dictionary(Of String, String)
        Try
            If _documentLoader Is Nothing Then
                _documentLoader = New DocumentLoader(Me)
            End If
            oProperties = _documentLoader.GetProperties(sUrl, folder)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbh(), ex.Message)
        End Try
        Return oProperties
    End Function

    Public Function FindFolder(ByVal xNode As XmlNode) As RemoteListItem
        Return New RemoteListItem(CType(xNode, XmlElement), Nothing, Me)
    End Function

    ''' <summary>
    ''' Handles the URL the same way as FindFile(String) but returns an ItemNode with id 0.
    ''' </summary>
    Public Function FindItem(ByVal sUrl As String) As ItemNode
        Dim sName As String
        Dim sRelativeUrl As String = sUrl
        If sRelativeUrl.StartsWith(Context.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
            sRelativeUrl = sRelativeUrl.Substring(Context.SiteUrl.Length)
            If ParentFolder <> ResourceStrings.Ψ() Then
                sRelativeUrl = ParentFolder & sRelativeUrl
            End If
        End If
        sName = sRelativeUrl.Substring(sRelativeUrl.LastIndexOf(ResourceStrings.Ψ()) + 1)
        Return MakeItemReference(sName, sRelativeUrl, 0)
    End Function

    Public Function FindItem(ByVal xElement As XmlElement) As ItemNode
        Return New ItemNode(xElement, Nothing, Me)
    End Function

    Public Function GetItemById(ByVal iId As Integer) As ItemNode
        Return RequestManager.ModernCollector.GetItemById(Context, CStr(iId), Me)
    End Function

    ''' <summary>
    ''' Uses only the first item that ListFolderItems returns for the value. An empty result makes
    ''' lItems(0) throw, which is logged and gives Nothing. A reported error or an item without
    ''' ObjectName also gives Nothing.
    ''' </summary>
    Public Function FindItemByField(ByVal oField As FieldDefinition, ByVal sValue As String) As ItemNode
        Dim oResult As ItemNode
        Try
            Dim sError As String = String.Empty
            Dim oFirst As FieldDefinition.ListItemInfo
            Dim lItems As List(Of FieldDefinition.ListItemInfo) = oField.ListFolderItems(sValue, String.Empty, sError)
            oFirst = lItems(0)
            ' And evaluates both sides, so ObjectName is read even when sError is set.
            If String.IsNullOrEmpty(sError) And Not String.IsNullOrEmpty(oFirst.ObjectName) Then
                Dim sName As String = oFirst.ObjectName.Substring(oFirst.ObjectName.LastIndexOf(ResourceStrings.Ψ()) + 1)
                oResult = MakeItemReference(sName, oFirst.ObjectName, oFirst.Id)
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbg(), sError)
                oResult = Nothing
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.jww(), ex.Message)
            oResult = Nothing
        End Try
        Return oResult
    End Function

    ''' <summary>
    ''' An ItemCollector searches for the URL with SearchType.Any, and the detected type decides the
    ''' result. Web returns this list's Context; the other types return the collector's current
    ''' file, item, folder or container. If the search throws, the result is Nothing and eObjectType
    ''' keeps its last value.
    ''' </summary>
    Public Function ResolveObject(ByVal sUrl As String, ByRef eObjectType As RemoteObjectType) As Object
        Dim oResult As Object = Nothing
        eObjectType = RemoteObjectType.Unknown
        Dim oCollector As SharePointWeb.ItemCollector
        Try
            oCollector = New SharePointWeb.ItemCollector(Me, sUrl)
            oCollector.Search(SearchType.Any)
            eObjectType = oCollector.ItemType
            Select Case eObjectType
                Case RemoteObjectType.Unknown
                    oResult = Nothing
                Case RemoteObjectType.Web
                    oResult = Context
                Case RemoteObjectType.File
                    oResult = oCollector.CurrentFile
                Case RemoteObjectType.ListItem
                    oResult = oCollector.CurrentListItem
                Case RemoteObjectType.Folder
                    oResult = oCollector.CurrentFolder
                Case RemoteObjectType.List
                    oResult = oCollector.CurrentContainer
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ghb(), ResourceStrings.eim(), sUrl, ex.Message)
        Finally
            oCollector = Nothing
        End Try
        Return oResult
    End Function

    ''' <summary>
    ''' Each Make overload only constructs a reference owned by this list, with Nothing as its
    ''' parent. No request is made here beyond what the constructor itself does.
    ''' </summary>
    Public Function MakeFileReference(ByVal sName As String, ByVal sUrl As String, Optional ByVal bLoad As Boolean = True) As ResourceLinkRewriter
        Return New ResourceLinkRewriter(sName, sUrl, Nothing, Me, bLoad)
    End Function

    Public Function MakeFileReference(ByVal sName As String, ByVal sUrl As String, ByVal oValues As Dictionary(Of String, String), ByVal oObjects As Dictionary(Of String, Object)) As ResourceLinkRewriter
        Return New ResourceLinkRewriter(sName, sUrl, oValues, oObjects, Nothing, Me)
    End Function

    Public Function MakeFolderReference(ByVal sName As String, ByVal sUrl As String, Optional ByVal bLoad As Boolean = True) As RemoteListItem
        Return New RemoteListItem(sName, sUrl, Nothing, Me, bLoad)
    End Function

    Public Function MakeFolderReference(ByVal sName As String, ByVal sUrl As String, ByVal oValues As Dictionary(Of String, String), ByVal oObjects As Dictionary(Of String, Object)) As RemoteListItem
        Return New RemoteListItem(sName, sUrl, oValues, oObjects, Nothing, Me)
    End Function

    Public Function MakeItemReference(ByVal sName As String, ByVal sUrl As String, Optional ByVal iId As Integer = 0) As ItemNode
        Return New ItemNode(sName, sUrl, iId, Nothing, Me)
    End Function

    Public Function MakeItemReference(ByVal sName As String, ByVal sUrl As String, ByVal oValues As Dictionary(Of String, String), ByVal oObjects As Dictionary(Of String, Object), Optional ByVal iId As Integer = 0) As ItemNode
        Return New ItemNode(sName, sUrl, iId, oValues, oObjects, Nothing, Me)
    End Function

    ''' <summary>
    ''' With ChoiceValues loaded, values 0 to 4 return the label mapped to that number. If there is
    ''' none, they use the label for 2, or an empty string when that is missing too. For example,
    ''' with Low→1 and Normal→2, 1 gives Low, 3 gives Normal and 7 gives "7". Without ChoiceValues,
    ''' 0 to 4 map to fixed resource labels, and other numbers to their text.
    ''' </summary>
    Public Function GetChoiceLabel(ByVal iValue As Integer) As String
        If ChoiceValues IsNot Nothing Then
            Dim oEntry As KeyValuePair(Of String, Integer)
            Select Case iValue
                Case 0
                    Dim bHasValue As Boolean = ChoiceValues.ContainsValue(0)
                    ' FirstOrDefault on a missing value returns a default pair whose Key is
                    ' Nothing. IIf evaluates both branches, so this is computed in every case but
                    ' used only when the value exists.
                    Dim sKey As String = ChoiceValues.Where(Function(pair) pair.Value = 0).FirstOrDefault().Key
                    Dim bHasDefault As Boolean = ChoiceValues.ContainsValue(2)
                    oEntry = ChoiceValues.Where(Function(pair) pair.Value = 2).FirstOrDefault()
                    Return CStr(IIf(bHasValue, sKey, IIf(bHasDefault, oEntry.Key, String.Empty)))
                Case 1
                    Dim bHasValue As Boolean = ChoiceValues.ContainsValue(1)
                    oEntry = ChoiceValues.Where(Function(pair) pair.Value = 1).FirstOrDefault()
                    Return CStr(IIf(bHasValue, oEntry.Key, IIf(ChoiceValues.ContainsValue(2), ChoiceValues.Where(Function(pair) pair.Value = 2).FirstOrDefault().Key, String.Empty)))
                Case 2
                    Dim bHasValue As Boolean = ChoiceValues.ContainsValue(2)
                    oEntry = ChoiceValues.Where(Function(pair) pair.Value = 2).FirstOrDefault()
                    Return CStr(IIf(bHasValue, oEntry.Key, IIf(ChoiceValues.ContainsValue(2), ChoiceValues.Where(Function(pair) pair.Value = 2).FirstOrDefault().Key, String.Empty)))
                Case 3
                    Dim bHasValue As Boolean = ChoiceValues.ContainsValue(3)
                    oEntry = ChoiceValues.Where(Function(pair) pair.Value = 3).FirstOrDefault()
                    Return CStr(IIf(bHasValue, oEntry.Key, IIf(ChoiceValues.ContainsValue(2), ChoiceValues.Where(Function(pair) pair.Value = 2).FirstOrDefault().Key, String.Empty)))
                Case 4
                    Dim bHasValue As Boolean = ChoiceValues.ContainsValue(4)
                    oEntry = ChoiceValues.Where(Function(pair) pair.Value = 4).FirstOrDefault()
                    Return CStr(IIf(bHasValue, oEntry.Key, IIf(ChoiceValues.ContainsValue(2), ChoiceValues.Where(Function(pair) pair.Value = 2).FirstOrDefault().Key, String.Empty)))
                Case Else
                    Return CStr(iValue)
            End Select
        End If
        Select Case iValue
            Case 0
                Return ResourceStrings.eap()
            Case 1
                Return ResourceStrings.eaq()
            Case 2
                Return ResourceStrings.eas()
            Case 3
                Return ResourceStrings.eat()
            Case 4
                Return ResourceStrings.eau()
            Case Else
                Return CStr(iValue)
        End Select
    End Function

    ''' <summary>
    ''' Only 2010 and later ask the server. Older families and any failure give False.
    ''' </summary>
    Public Function HasPendingApproval() As Boolean
        Dim bResult As Boolean = False
        Try
            If Context.Version.Family >= SPVersionFamily.SharePoint2010 Then
                bResult = RequestManager.ModernCollector.HasPendingApproval(Context, ListId)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ghb(), ResourceStrings.dyc(), ex.Message)
            bResult = False
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Sends the schema through the legacy collector with SchemaVersion as text, applies the
    ''' returned properties to the cached fields, and then passes the same schema to
    ''' UpdateListDefinition. Failures are logged. The result is whatever was received, and Nothing
    ''' when the first call failed.
    ''' </summary>
    Public Function UpdateList(ByVal oSchema As ListUpdateSchema) As ListResultSchema
        Dim oDescriptor As ListUpdateDescriptor
        Dim oResult As ListResultSchema = Nothing
        oDescriptor = Nothing
        Try
            oDescriptor = New ListUpdateDescriptor()
            oDescriptor.ListProperties = oSchema
            oResult = RequestManager.LegacyCollector.UpdateList(Context.SiteUrl, ListId.ToString(), CStr(SchemaVersion), oDescriptor)
            ApplyListProperties(oResult.ListProperties)
            UpdateListDefinition(oSchema)
        Catch ex As SharePointException
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.elw(), ex.Message)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.elw(), ex.Message)
        End Try
        Return oResult
    End Function

    Public Sub ApplyStorageSettings(ByVal oHandler As IAssignmentHandler)
        RequestManager.ModernCollector.ApplyStorageSettings(oHandler, Context, ListId)
    End Sub

    ''' <summary>
    ''' Returns the internal Name of the first field whose DisplayName2 matches the trimmed display
    ''' name, ignoring case. Reading Fields triggers the schema load. No match, a failure, or a
    ''' Nothing argument, which fails on Trim, gives an empty string.
    ''' </summary>
    Public Function GetFieldValue(ByVal sDisplayName As String) As String
        Dim sResult As String = ""
        Try
            If _fields Is Nothing Then
                _fields = Fields
            End If
            If _fields IsNot Nothing Then
                For Each oField As FieldDefinition In _fields
                    If String.Compare(oField.DisplayName2, sDisplayName.Trim(), True) = 0 Then
                        Return oField.Name
                    End If
                Next
            End If
            sResult = ""
        Catch ex As Exception
            sResult = ""
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbf(), ex.Message)
        End Try
        Return sResult
    End Function

    ''' <summary>
    ''' Returns the sink's UpdateList result. Any exception is logged and gives False.
    ''' </summary>
    Private Function UpdateListDefinition(ByVal oSchema As ListUpdateSchema) As Boolean
        Dim sServiceUrl As String = String.Empty
        Dim oSink As b.ErrorLogSink
        Dim sServiceName As String = String.Empty
        Try
            sServiceUrl = RequestManager.UrlResolver.Invoke(SharePointConnection.RomServiceManagementType.Definition)
            sServiceName = RequestManager.NameResolver.Invoke(SharePointConnection.RomServiceManagementType.Definition)
            oSink = New b.ErrorLogSink(Context)
            Return oSink.UpdateList(ListId, oSchema)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.een(), ResourceStrings.hbe(), ex.Message)
        End Try
        Return False
    End Function

    Public Sub ApplyItemPolicy(ByVal oCallback As IUrlCollectCallback, ByVal bRecursive As Boolean, ByVal sFilter As String)
        ' CShort narrows BaseType to the Short that the collector takes.
        Context.RequestManager.ModernCollector.ApplyItemPolicy(oCallback, ListId, CShort(BaseType), Context.SiteUrl, bRecursive, sFilter)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not _disposed Then
        End If
        _disposed = True
    End Sub

    Public ReadOnly Property ContentTypesCopied As Integer
        Get
            Return _contentTypesCopied
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Only the title, description and template type go into the create schema. The other settings
    ''' are carried by GetUpdateSchema.
    ''' </summary>
    Public Function GetCreateSchema() As ListCreateSchema Implements ICopyable(Of ListDefinition, ListCreateSchema, ListUpdateSchema).GetCreateSchema
        Return New ListCreateSchema(ListTitle, Description, TemplateType)
    End Function

    ''' <summary>
    ''' ID is always this list's id. Equivalent copies the source's settings as they are.
    ''' DataLossSafe starts from this list's own settings and only turns attachments, versioning and
    ''' moderation on where the source has them on, never off. If this list has versioning on and
    ''' the source has it off, it stays on. Any other copy type yields a schema with only the ID.
    ''' </summary>
    Public Function GetUpdateSchema(ByVal source As ListDefinition, ByVal copy As RemoteObjectCopyType) As ListUpdateSchema Implements ICopyable(Of ListDefinition, ListCreateSchema, ListUpdateSchema).GetUpdateSchema
        Dim oSchema As ListUpdateSchema = New ListUpdateSchema()
        oSchema.ID = ListId.ToString()
        If copy = RemoteObjectCopyType.Equivalent Then
            oSchema.RequireCheckout = source.ForceCheckout
            oSchema.EnableAttachments = source.EnableAttachments
            oSchema.EnableVersioning = source.EnableVersioning
            oSchema.EnableMinorVersion = source.EnableMinorVersions
            oSchema.EnableModeration = source.EnableModeration
            oSchema.AllowMultiResponses = source.AllowMultiResponses
            oSchema.MajorVersionLimit = source.MajorVersionLimit
            oSchema.MajorWithMinorVersionsLimit = source.MajorWithMinorLimit
            oSchema.DraftVersionVisibility = source.DraftVisibility
            oSchema.OnQuickLaunch = source.OnQuickLaunch
            oSchema.AllowContentTypes = source.AllowContentTypes
        ElseIf copy = RemoteObjectCopyType.DataLossSafe Then
            ' The recursive call with Me uses the Equivalent branch, so the starting values are
            ' this list's settings rather than the source's.
            oSchema = GetUpdateSchema(Me, RemoteObjectCopyType.Equivalent)
            If source.EnableAttachments Then
                oSchema.EnableAttachments = True
            End If
            If source.EnableVersioning Then
                oSchema.EnableVersioning = True
            End If
            If source.EnableModeration Then
                oSchema.EnableModeration = True
            End If
        End If
        Return oSchema
    End Function

End Class

End Namespace
