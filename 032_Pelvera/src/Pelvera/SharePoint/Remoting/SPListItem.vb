' Represents one item of a remote SharePoint list and moves its data in both directions. Field
' values are read from SOAP XML rows on older server families, or from CSOM dictionaries on 2010
' and later. Values staged in _metadata are written back through SOAP UpdateListItems or the CSOM
' helper. Reads are lazy: getters such as TimeCreated or Author read ListItemProperties, which
' below 2010 sends a query through the nested ListItemPropertiesRequest, and its OnCollect feeds
' LoadItem. The _status field is shared state: loads and checks set it to Verified, and
' ResetStatus, Delete and DoUnsafeAssociateByItemUrl set it back to NotVerified so the next read
' goes to the server again. A write is staged with SetMetadataValue and sent by UpdateMetadata;
' BeginUpdateMetadata and EndUpdateMetadata bracket it to turn list versioning off and back on
' through CSOM when a request executor handle is available.
#Region " Imports "

Imports System.Text
Imports System.Xml
Imports System.Globalization
Imports System.Collections.Specialized

Imports Microsoft.SharePoint.Client

Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text

#End Region

Namespace Pelvera.SharePoint.Remoting

    ''' <summary>
    ''' Each instance is tied to one SPList held in _list. ParentWeb, RequestManager and every
    ''' version-family check go through _list, so it must be set before any property is read, and
    ''' Dispose clears it.
    ''' </summary>
    Public Class SPListItem
        Implements RequestManagement.IRemoteStatus
        Implements RequestManagement.IRemoteObject
        Implements IDisposable

#Region " Private Variables "

        Dim _list As SPList                                   ' containing the list item
        ''' <summary>
        ''' Supplied by the constructors or built lazily by ParentFolder from the item URL;
        ''' DoUnsafeAssociateByItemUrl and Dispose set it back to Nothing so it is rebuilt.
        ''' </summary>
        Dim _parentFolder As SPFolder

        Dim _clientContext As Microsoft.SharePoint.Client.ClientContext = Nothing

        ''' <summary>
        ''' Filled on the first read of Versions and kept until DoUnsafeAssociateByItemUrl or
        ''' Dispose disposes it.
        ''' </summary>
        Private _versions As SPListItemVersionCollection = Nothing
        ''' <summary>
        ''' The CSOM LoadItem overload writes the same keys into this table and _properties; the
        ''' SOAP path fills both through SPUtility.LoadProperties.
        ''' </summary>
        Private _listItemProperties As Hashtable = Nothing                ' contains field internal name-value pairs based on CSOM result
        Private _properties As Hashtable = Nothing                ' contains field internal name-value pairs based on SOAP/Standard Web Service result
        ''' <summary>
        ''' Holds the values staged for writing. The SPField overloads of SetMetadataValue store
        ''' each one as type letter, access letter, '|' and value, e.g. 'SW|Draft', and
        ''' UpdateMetadata, GetUpdateXml and GetCreateNewXml send every key found here.
        ''' </summary>
        Friend _metadata As NameValueCollection                    ' collection of metadata columns (key) and values (value)
        Private _attachments As SPAttachmentCollection = Nothing
        ''' <summary>
        ''' Filled by SetDateTimeList and passed to the CSOM update calls together with _metadata;
        ''' ClearMetadata empties both at once.
        ''' </summary>
        Friend _dateTimeKinds As New System.Collections.Generic.Dictionary(Of String, DateTimeKind) 'data kind information of datetime properties of the item. This information is required to properly update datetime fields.
        '1 - utc; 2 - local

        Private _itemNode As System.Xml.XmlElement

        ''' <summary>
        ''' DateTime.MinValue means not read yet. TimeCreated parses it on first access and caches
        ''' the result; a failed TryParse leaves MinValue, so the next access tries again.
        ''' </summary>
        Dim _timeCreated As DateTime = DateTime.MinValue

        ''' <summary>
        ''' Same caching scheme as _timeCreated, used by TimeModified.
        ''' </summary>
        Dim _timeModified As DateTime = DateTime.MinValue

        ''' <summary>
        ''' Server-relative path of the item, set by the constructors, LoadItem or
        ''' DoUnsafeAssociateByItemUrl; on 2003 LoadItem rebuilds it from the list URL and the ID.
        ''' </summary>
        Private _url As String = String.Empty

        ''' <summary>
        ''' File leaf name; LoadItem keeps only the text after the first '#', so '5;#a.txt' becomes
        ''' 'a.txt'.
        ''' </summary>
        Private _name As String = String.Empty

        ''' <summary>
        ''' Cache shared by Size and SizeFromProperties: whichever of them runs first fills it, and
        ''' the other then returns that value without counting again.
        ''' </summary>
        Private _size As String = String.Empty

        Private _title As String = String.Empty

        ''' <summary>
        ''' Taken from ows_File_x0020_Size, from the CSOM File_x0020_Size value or from vti_filesize
        ''' in VerifyStatus; VerifyStatusCSOM blanks it when the server reports an error.
        ''' </summary>
        Private _fileSize As String = String.Empty

        ''' <summary>
        ''' Copied under the DocIcon key into both property tables by the CSOM LoadItem overload
        ''' when CSOM did not supply that key.
        ''' </summary>
        Private _docIcon As String = String.Empty

        ''' <summary>
        ''' UI version text. Version strips any 'V' before converting it, VerifyStatus sets '-1'
        ''' when a size is known but no source control version is, and the CSOM update calls receive
        ''' it as an argument.
        ''' </summary>
        Private _versionString As String = String.Empty

        ''' <summary>
        ''' Resolved display name cached by Author. Empty means not resolved yet, so a lookup that
        ''' ends empty is repeated on every read.
        ''' </summary>
        Private _author As String = String.Empty

        Private _modifiedBy As String = String.Empty


        Private _itemIndex As Integer = -1

        Private _folderIndex As Integer = -1

        ''' <summary>
        ''' Stays '-1' until LoadItem takes the part of ows_Author before the first ';' (e.g.
        ''' '12;#Name' gives '12') or the CSOM loader takes FieldUserValue.LookupId.
        ''' </summary>
        Private _authorID As String = "-1"

        Private _editorID As String = "-1"

        ''' <summary>
        ''' Nothing means not read yet. The getter stores '' after an exception so a failure is not
        ''' retried, but a missing ContentType key leaves Nothing and is looked up again on the next
        ''' read.
        ''' </summary>
        Private _contentTypeName As String = Nothing

        Private _approvalStatus As String = Nothing

        Private _approverComments As String = Nothing

        ''' <summary>
        ''' UseDefault means unknown; HasAttachments resolves it to True or False from the
        ''' Attachments field and then keeps it.
        ''' </summary>
        Private _hasAttachments As TriState = TriState.UseDefault


        ''' <summary>
        ''' Stops ListItemProperties from fetching again. LoadItem and that getter set it;
        ''' ResetStatus and Delete clear it.
        ''' </summary>
        Private _listItemPropertiesLoaded As Boolean = False

        ''' <summary>
        ''' 0 means unknown. The constructors, LoadItem and FindListItemId fill it, and PrepareQuery
        ''' sets it back to 0 before each query.
        ''' </summary>
        Private _id As Integer = 0

        ''' <summary>
        ''' NotVerified makes Properties fetch again and VerifyStatusCSOM query the server; Verified
        ''' is set by loads and successful fetches; Error marks a failed fetch and makes
        ''' VerifyStatus report a missing item.
        ''' </summary>
        Dim _status As RemoteObjectStatus = RemoteObjectStatus.NotVerified

        ''' <summary>
        ''' Result of the last existence check or load; Delete and a CSOM ServerException set it to
        ''' False.
        ''' </summary>
        Private _exists As Boolean = False

        'Original Saved Created By and Modified By values

        Private _originalCreatedBy As String = String.Empty

        ''' <summary>
        ''' Raw Author and Editor values as loaded, before they are resolved to display names;
        ''' filled by the CSOM loader or passed to SPUtility.LoadProperties.
        ''' </summary>
        Private _originalModifiedBy As String = String.Empty

        Private _disposed As Boolean = False

        ''' <summary>
        ''' FetchProperties sets it again on each fetch; TimeVerified reports MinValue instead while
        ''' the status is NotVerified.
        ''' </summary>
        Private _timeVerified As DateTime = DateTime.Now


#End Region

#Region " New Member "

        ''' <summary>
        ''' Builds an item known only by name and URL. ParentWeb.FindListItemId receives _url and
        ''' _id to work out the ID. _metadata and _dateTimeKinds are created here because
        ''' SetMetadataValue, Size and ClearMetadata read them.
        ''' </summary>
        Friend Sub New(ByVal itemName As String, ByVal itemUrl As String, ByVal folder As SPFolder, ByVal list As SPList)
            _name = itemName
            _url = itemUrl
            _parentFolder = folder
            _list = list
            _metadata = New NameValueCollection()
            _dateTimeKinds = New Dictionary(Of String, DateTimeKind)
            _list.ParentWeb.FindListItemId(_url, _id)
        End Sub

        ''' <summary>
        ''' Builds an item from one SOAP result row. Name and URL are cleared first so LoadItem
        ''' fills them only from the ows_ attributes that are present. _list is assigned before
        ''' LoadItem runs because LoadItem reads ContainingList and ParentWeb.
        ''' </summary>
        Friend Sub New(ByVal reader As XmlElement, ByVal folder As SPFolder, ByVal list As SPList)
            ClearNameAndUrl()
            _parentFolder = folder
            _list = list

            _metadata = New NameValueCollection()
            _dateTimeKinds = New Dictionary(Of String, DateTimeKind)
            LoadItem(reader)
        End Sub

        ''' <summary>
        ''' For families above 2007 the server is queried at once through VerifyExistence, which
        ''' sets _exists; for 2007 and earlier the check is left for Exists to do later.
        ''' </summary>
        Friend Sub New(ByVal itemName As String, ByVal itemUrl As String, ByVal itemId As Integer, ByVal folder As SPFolder, ByVal list As SPList)
            _name = itemName
            _url = itemUrl
            _parentFolder = folder
            _list = list
            _id = itemId
            If list.ParentWeb.Version.Family > SPVersionFamily.SharePoint2007 Then
                VerifyExistence()
            End If
            _metadata = New NameValueCollection()
            _dateTimeKinds = New Dictionary(Of String, DateTimeKind)
            _list.ParentWeb.FindListItemId(_url, _id)
        End Sub

        ''' <summary>
        ''' When both dictionaries are given, the item is loaded from the CSOM values. Otherwise
        ''' existence is judged from the ID alone: 0 means not existing and any other ID means
        ''' existing.
        ''' </summary>
        Friend Sub New(ByVal itemName As String, ByVal itemUrl As String, ByVal itemId As Integer, ByVal dict As Dictionary(Of String, String), ByVal objectDict As Dictionary(Of String, Object), ByVal folder As SPFolder, ByVal list As SPList)
            _name = itemName
            _url = itemUrl
            _parentFolder = folder
            _list = list
            _id = itemId

            _metadata = New NameValueCollection()
            _dateTimeKinds = New Dictionary(Of String, DateTimeKind)
            If (objectDict IsNot Nothing AndAlso dict IsNot Nothing) Then
                LoadItem(dict, objectDict)
            Else
                _exists = _id <> 0
            End If

            _list.ParentWeb.FindListItemId(_url, _id)
        End Sub

#End Region

#Region " Properties "

        Public ReadOnly Property ClientContext() As Microsoft.SharePoint.Client.ClientContext
            Get
                Return Me._clientContext
            End Get
        End Property


        ''' <summary>
        ''' Reads _list, so it cannot be used after Dispose has set _list to Nothing.
        ''' </summary>
        Public ReadOnly Property ParentWeb() As SPWeb

            Get
                Return _list.ParentWeb
            End Get


        End Property

        Public ReadOnly Property RequestManager() As HttpRequestManager Implements RequestManagement.IRemoteObject.RequestManager

            Get
                Return Me.ParentWeb.RequestManager
            End Get

        End Property

        Public ReadOnly Property ContainingList() As SPList
            Get
                Return _list
            End Get
        End Property

        ''' <summary>The containing list under the name the migrator engine (part 018) reads it.</summary>
        Public ReadOnly Property ParentList() As SPList
            Get
                Return _list
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        ''' <summary>
        ''' Estimates size by joining every staged metadata value and counting its ASCII bytes, one
        ''' per character. Values 'SW|ab' and 'BW|1' join to 'SW|abBW|1', giving '9'. The result is
        ''' cached in _size, and an exception returns the earlier value.
        ''' </summary>
        Public ReadOnly Property Size() As String
            Get
                Try
                    If String.IsNullOrEmpty(_size) Then
                        Dim builder As New System.Text.StringBuilder
                        For Each key As String In _metadata.Keys
                            Dim keyValue As String = _metadata.Item(key)
                            builder.Append(keyValue)
                        Next

                        _size = System.Text.Encoding.ASCII.GetBytes(builder.ToString()).Length.ToString()
                    End If
                Catch ex As Exception

                End Try
                Return _size
            End Get
        End Property

        ''' <summary>
        ''' Same byte count, taken over the values in _properties instead of _metadata. Because both
        ''' properties share _size, a non-empty value from either one is returned without counting
        ''' again.
        ''' </summary>
        Public ReadOnly Property SizeFromProperties() As String
            Get
                Try
                    If String.IsNullOrEmpty(_size) Then
                        Dim builder As New System.Text.StringBuilder
                        For Each key As String In _properties.Keys
                            Dim keyValue As String = CStr(_properties.Item(key))

                            builder.Append(keyValue)
                        Next

                        _size = System.Text.Encoding.ASCII.GetBytes(builder.ToString()).Length.ToString()
                    End If
                Catch ex As Exception

                End Try
                Return _size
            End Get
        End Property

        ''' <summary>
        ''' With no folder supplied, or after DoUnsafeAssociateByItemUrl cleared it, a folder with
        ''' an empty name is built from the folder part of _url through
        ''' HttpRequestManager.GetRelativeTreeLocation and kept.
        ''' </summary>
        Public ReadOnly Property ParentFolder() As SPFolder
            Get
                If (_parentFolder Is Nothing) Then
                    Dim FolderUrl As String
                    FolderUrl = HttpRequestManager.GetRelativeTreeLocation(_url)
                    _parentFolder = New SPFolder(String.Empty, FolderUrl, Nothing, Me.ContainingList)
                End If

                Return _parentFolder
            End Get
        End Property

        ''' <summary>
        ''' Document libraries report the file name. Other lists report the _title that a load took
        ''' from Title, LinkTitle or LinkTitleNoMenu.
        ''' </summary>
        Public ReadOnly Property Title() As String
            Get
                If (ContainingList.BaseType = SPBaseType.DocumentLibrary) Then
                    Return _name
                End If

                'Title could exist for generic type of list item
                Return _title
            End Get
        End Property

        Public ReadOnly Property Url() As String
            Get
                Return _url
            End Get
        End Property

        ''' <summary>
        ''' Joins the web URL and the server-relative item URL. If the web URL already ends with the
        ''' list's server-relative URL, that tail is removed first so it is not repeated: web
        ''' 'H/docs', list '/docs' and item '/docs/a.txt' give 'H/docs/a.txt'.
        ''' </summary>
        Public ReadOnly Property AbsoluteUrl() As String
            Get
                Dim webUrl As String = Me.ParentWeb.Url
                Dim listUrl As String = Me.ContainingList.ServerRelativeUrl

                If webUrl.EndsWith(listUrl, True, System.Globalization.CultureInfo.InvariantCulture) Then
                    Return webUrl.Remove(webUrl.LastIndexOf(listUrl, StringComparison.InvariantCultureIgnoreCase)) + _url
                End If

                Return webUrl + _url
            End Get
        End Property

        ''' <summary>
        ''' Fetches again whenever the table is missing or the status is NotVerified, each time into
        ''' a new table. FetchProperties loads only on 2003 and 2007, so on later families this path
        ''' leaves the new table empty.
        ''' </summary>
        Public ReadOnly Property Properties() As Hashtable
            Get
                If _properties Is Nothing Or _status = RequestManagement.RemoteObjectStatus.NotVerified Then
                    _properties = New Hashtable
                    FetchProperties()
                End If

                Return _properties
            End Get
        End Property

        ''' <summary>
        ''' Fetches once per load cycle. The flag is set even when the fetch found nothing, so a
        ''' miss is not retried until ResetStatus. On 2010 and later FetchListItemProperties sends
        ''' no query, so the table holds whatever the CSOM load or LoadItem left.
        ''' </summary>
        Public ReadOnly Property ListItemProperties() As Hashtable
            Get
                If Not _listItemPropertiesLoaded Then
                    FetchListItemProperties()
                    _listItemPropertiesLoaded = True
                End If

                Return _listItemProperties
            End Get
        End Property

        ''' <summary>
        ''' Builds the collection once and asks the request manager to fill it only when the list
        ''' allows attachments and HasAttachments is true; otherwise an empty collection is kept.
        ''' ResetAttachmentStatus drops it so the next read builds it again.
        ''' </summary>
        Public ReadOnly Property Attachments() As SPAttachmentCollection
            Get
                Try
                    If _attachments Is Nothing Then
                        _attachments = New SPAttachmentCollection(Me)
                        'Preload attachments only when the attachments property value indicates its availability
                        If (Me._list.CanItemContainAttachments AndAlso Me.HasAttachments) Then
                            Me.RequestManager.SendRequest(RequestManagement.RequestType.CollectAttachments, Me._attachments, False, "")
                        End If
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "Attachments", ex.Message)
                End Try

                Return Me._attachments
            End Get
        End Property

        ''' <summary>
        ''' Default indexer: returns the value stored under an internal field name, or Nothing when
        ''' the key is absent. When the table does not exist yet, an empty one is created and
        ''' ListItemProperties is read, because IIf evaluates all its arguments; that read may fetch
        ''' and fill the table.
        ''' </summary>
        Default Public ReadOnly Property IncrValue(ByVal internalName As String) As Object
            Get
                If _listItemProperties Is Nothing Then
                    _listItemProperties = New Hashtable()
                    IIf(Nothing Is Me.ListItemProperties, True, False)
                End If
                Return _listItemProperties(internalName)
            End Get
        End Property

#Region " Versions "

        ''' <summary>
        ''' Fetched once: the request manager fills the collection, and field definitions and
        ''' per-version metadata are loaded only when at least one version came back. Failures are
        ''' logged and whatever collection exists is returned.
        ''' </summary>
        Public ReadOnly Property Versions() As SPListItemVersionCollection
            Get
                Try
                    If _versions Is Nothing Then
                        _versions = New SPListItemVersionCollection(Me)
                        ParentWeb.RequestManager.SendRequest(RequestManagement.RequestType.CollectListItemVersions, _versions, False, "")
                        If _versions.Count > 0 Then
                            _versions.LoadVersionFields()
                            _versions.LoadVersionMetadata()
                        End If
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "Versions", ex.Message)
                End Try

                Return _versions
            End Get
        End Property

#End Region

        ''' <summary>
        ''' On 2010 and later the type comes only from FSObjType in _properties: '0' is ListItem,
        ''' any other value is Folder, and a missing key leaves Unknown, so File is not returned on
        ''' this path. Older families decide from the raw ows_ attributes of the SOAP row.
        ''' </summary>
        Public ReadOnly Property ObjectType() As RequestManagement.RemoteObjectType
            Get
                Dim FSObjType As String = String.Empty
                Dim result As RequestManagement.RemoteObjectType = RequestManagement.RemoteObjectType.Unknown
                '_itemNode can be nothing when new list is created passed on the XmlElement but does not have 
                'necessary field information
                If Me.ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
                    ' Reads _properties directly rather than through Properties, so it depends on
                    ' an earlier load having created the table.
                    If Not (_properties("FSObjType") Is Nothing) Then
                        If _properties("FSObjType").ToString = "0" Then
                            result = RequestManagement.RemoteObjectType.ListItem
                        Else
                            result = RequestManagement.RemoteObjectType.Folder
                        End If
                    End If
                Else
                    ' Without an FSObjType attribute, a DocIcon attribute marks a document (';#0')
                    ' and its absence marks a folder (';#1'), except on 2003, where the fallback
                    ' is ';#0'.
                    If _itemNode.HasAttribute("ows_FSObjType") Then
                        FSObjType = _itemNode.Attributes("ows_FSObjType").Value
                    Else
                        If _itemNode.HasAttribute("ows_DocIcon") Then
                            FSObjType = ";#0"
                        Else
                            FSObjType = ";#1"
                            If (Me.ParentWeb.Version.Family = SPVersionFamily.SharePoint2003) Then
                                FSObjType = ";#0"
                            End If
                        End If
                    End If

                    ' Only the trailing '#1' matters: '12;#1' is a folder, while '12;#0' becomes
                    ' File in a document library and ListItem in any other list.
                    If FSObjType.EndsWith("#1") Then
                        result = RequestManagement.RemoteObjectType.Folder
                    Else
                        If ContainingList.BaseType = SPBaseType.DocumentLibrary Then
                            result = RequestManagement.RemoteObjectType.File
                        Else
                            result = RequestManagement.RemoteObjectType.ListItem
                        End If
                    End If
                End If

                Return result
            End Get
        End Property

        Public ReadOnly Property ID() As Integer
            Get
                Return _id
            End Get
        End Property

        ''' <summary>
        ''' 2003 rows carry Created_x0020_Date in invariant format, read as UTC. Other families, and
        ''' 2003 rows without that key, parse Created with the list locale as culture and no
        ''' adjustment. An exception stores the current UTC time so later reads do not retry; a
        ''' missing key leaves MinValue.
        ''' </summary>
        Public ReadOnly Property TimeCreated() As DateTime
            Get
                If _timeCreated = DateTime.MinValue Then
                    Dim itemProperties As Hashtable = Nothing
                    Try

                        itemProperties = Me.ListItemProperties()
                        If itemProperties IsNot Nothing Then
                            If (Me.ParentWeb.Version.Family = SPVersionFamily.SharePoint2003) AndAlso itemProperties.ContainsKey("Created_x0020_Date") Then
                                DateTime.TryParse(CStr(itemProperties.Item("Created_x0020_Date")), System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal Or System.Globalization.DateTimeStyles.AssumeUniversal, _timeCreated)
                            ElseIf itemProperties.ContainsKey("Created") Then
                                Dim culture As New System.Globalization.CultureInfo(Me.ContainingList.Locale, False)
                                DateTime.TryParse(CStr(itemProperties.Item("Created")), culture, System.Globalization.DateTimeStyles.None, _timeCreated)
                            End If
                        End If

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "TimeCreated", ex.Message)
                        _timeCreated = DateTime.UtcNow
                    Finally
                        itemProperties = Nothing
                    End Try

                End If
                Return _timeCreated
            End Get
        End Property

        ''' <summary>
        ''' Same scheme as TimeCreated, using Last_x0020_Modified for 2003 and Modified otherwise.
        ''' </summary>
        Public ReadOnly Property TimeModified() As DateTime
            Get
                If _timeModified = DateTime.MinValue Then

                    Dim itemProperties As Hashtable = Nothing
                    Try

                        itemProperties = Me.ListItemProperties()
                        If itemProperties IsNot Nothing Then
                            If (Me.ParentWeb.Version.Family = SPVersionFamily.SharePoint2003) AndAlso itemProperties.ContainsKey("Last_x0020_Modified") Then
                                DateTime.TryParse(CStr(itemProperties.Item("Last_x0020_Modified")), System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal Or System.Globalization.DateTimeStyles.AssumeUniversal, _timeModified)
                            ElseIf itemProperties.ContainsKey("Modified") Then
                                Dim culture As New System.Globalization.CultureInfo(Me.ContainingList.Locale, False)
                                DateTime.TryParse(CStr(itemProperties.Item("Modified")), culture, System.Globalization.DateTimeStyles.None, _timeModified)
                            End If
                        End If

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "TimeModified", ex.Message)
                        _timeModified = DateTime.UtcNow
                    Finally
                        itemProperties = Nothing
                    End Try
                End If

                Return _timeModified
            End Get
        End Property

        ''' <summary>
        ''' A value that already holds a backslash, as in account form, is kept; any other value is
        ''' passed to QueryUserName as a display name and the result is cached.
        ''' </summary>
        Public ReadOnly Property Author() As String
            Get
                If _author = String.Empty Then
                    Dim itemProperties As Hashtable = Nothing
                    Try
                        itemProperties = Me.ListItemProperties()
                        If itemProperties IsNot Nothing AndAlso itemProperties.ContainsKey("Author") Then
                            _author = itemProperties.Item("Author").ToString()
                            If Not _author.Contains("\") Then
                                _author = ParentWeb.QueryUserName(_author, UserNameQueryType.DisplayName)
                            End If
                        End If

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "Author", ex.Message)
                        _author = ""
                    Finally
                        itemProperties = Nothing
                    End Try
                End If
                Return _author
            End Get
        End Property

        ''' <summary>
        ''' Same resolution as Author, applied to the Editor field.
        ''' </summary>
        Public ReadOnly Property ModifiedBy() As String
            Get
                If _modifiedBy = String.Empty Then
                    Dim itemProperties As Hashtable = Nothing
                    Try
                        itemProperties = Me.ListItemProperties()
                        If itemProperties IsNot Nothing AndAlso itemProperties.ContainsKey("Editor") Then
                            _modifiedBy = itemProperties.Item("Editor").ToString()
                            If Not _modifiedBy.Contains("\") Then
                                _modifiedBy = ParentWeb.QueryUserName(_modifiedBy, UserNameQueryType.DisplayName)
                            End If
                        End If

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "ModifiedBy", ex.Message)
                        _modifiedBy = ""
                    Finally
                        itemProperties = Nothing
                    End Try
                End If
                Return _modifiedBy
            End Get
        End Property

#Region " User Id "

        Public ReadOnly Property AuthorID() As String
            Get
                Return _authorID
            End Get
        End Property

        Public ReadOnly Property EditorID() As String
            Get
                Return Me._editorID
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Returns Nothing while the loaded properties have no ContentType key; the CSOM loader
        ''' adds that key from ContentTypeId.
        ''' </summary>
        Public ReadOnly Property ContentTypeName() As String
            Get
                If _contentTypeName Is Nothing Then

                    Dim itemProperties As Hashtable = Nothing
                    Try

                        itemProperties = Me.ListItemProperties()
                        If itemProperties IsNot Nothing AndAlso itemProperties.ContainsKey("ContentType") Then
                            _contentTypeName = itemProperties.Item("ContentType").ToString
                        End If

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "ContentTypeName", ex.Message)
                        _contentTypeName = ""

                    Finally
                        itemProperties = Nothing
                    End Try

                End If
                Return Me._contentTypeName
            End Get
        End Property

        ''' <summary>
        ''' Returns the raw _ModerationStatus text as loaded, or Nothing when the key is absent; an
        ''' exception caches ''.
        ''' </summary>
        Public ReadOnly Property ApprovalStatus() As String
            Get
                If _approvalStatus Is Nothing Then

                    Dim itemProperties As Hashtable = Nothing
                    Try

                        itemProperties = Me.ListItemProperties()
                        If itemProperties IsNot Nothing AndAlso itemProperties.ContainsKey("_ModerationStatus") Then
                            Me._approvalStatus = itemProperties.Item("_ModerationStatus").ToString
                        End If

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "ApprovalStatus", ex.Message)
                        _approvalStatus = ""

                    Finally
                        itemProperties = Nothing
                    End Try

                End If
                Return Me._approvalStatus
            End Get
        End Property

        ''' <summary>
        ''' A present key holding Nothing becomes String.Empty, which stops further lookups; a
        ''' missing key leaves Nothing, so the lookup runs again on the next read.
        ''' </summary>
        Public ReadOnly Property ApproverComments() As String
            Get
                If Me._approverComments Is Nothing Then

                    Dim itemProperties As Hashtable = Nothing
                    Try

                        itemProperties = Me.ListItemProperties()
                        If itemProperties IsNot Nothing AndAlso itemProperties.ContainsKey("_ModerationComments") Then
                            If Not itemProperties.Item("_ModerationComments") Is Nothing Then
                                Me._approverComments = itemProperties.Item("_ModerationComments").ToString
                            Else
                                Me._approverComments = String.Empty
                            End If
                        End If

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "ApprovalStatus", ex.Message)
                        _approverComments = ""

                    Finally
                        itemProperties = Nothing
                    End Try

                End If
                Return Me._approverComments
            End Get
        End Property

        ''' <summary>
        ''' Every read checks again: below 2010 through VerifyStatus, which may fetch properties,
        ''' and otherwise through VerifyStatusCSOM, which queries only while the status is not
        ''' Verified.
        ''' </summary>
        Public ReadOnly Property Exists() As Boolean

            Get
                If Me.ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
                    Me.VerifyStatus()
                Else
                    Me.VerifyStatusCSOM()
                End If

                Return Me._exists
            End Get

        End Property

        ''' <summary>
        ''' Verifies the item as Exists does so that _versionString is current, then removes any
        ''' 'V', e.g. 'V3.0' becomes '3.0', before conversion.
        ''' </summary>
        Public ReadOnly Property Version() As System.Version
            Get
                If Me.ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
                    Me.VerifyStatus()
                Else
                    Me.VerifyStatusCSOM()
                End If

                Return SPUtility.ConvertToVersion(Me._versionString.Replace("V", ""))
            End Get
        End Property

        ''' <summary>
        ''' On 2010 and later the stored value is converted to Boolean and then to Integer; VB turns
        ''' True into -1, which is TriState.True, and False into 0, TriState.False. Older families
        ''' store a count, so '2' gives True and '0' or unparsable text gives False. A missing key
        ''' leaves UseDefault, which returns False and is looked up again next time.
        ''' </summary>
        Public ReadOnly Property HasAttachments() As Boolean
            Get
                If Me._hasAttachments = TriState.UseDefault Then

                    Dim itemProperties As Hashtable = Nothing
                    Dim attachmentCount As Integer

                    Try
                        itemProperties = Me.ListItemProperties()

                        If itemProperties IsNot Nothing AndAlso itemProperties.ContainsKey("Attachments") Then
                            attachmentCount = 0

                            If (Me.ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010) Then
                                Me._hasAttachments = CType(CInt(CBool(itemProperties.Item("Attachments"))), TriState)
                            Else
                                If (Integer.TryParse(itemProperties.Item("Attachments").ToString(), attachmentCount) AndAlso attachmentCount <> 0) Then
                                    Me._hasAttachments = TriState.True
                                Else
                                    Me._hasAttachments = TriState.False
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "HasAttachments", ex.Message)
                        Me._hasAttachments = TriState.False
                    Finally
                        itemProperties = Nothing
                    End Try
                End If

                Return Me._hasAttachments = TriState.True
            End Get
        End Property

        ''' <summary>
        ''' Raw creator value as loaded, before resolution to a display name.
        ''' </summary>
        Public ReadOnly Property OrginialCreatedBy() As String
            Get
                Return _originalCreatedBy
            End Get
        End Property

        Public ReadOnly Property OrginialModifiedBy() As String
            Get
                Return Me._originalModifiedBy
            End Get
        End Property

        ''' <summary>
        ''' The SOAP row last passed to LoadItem; Nothing for items loaded through CSOM and after
        ''' DoUnsafeAssociateByItemUrl.
        ''' </summary>
        Public ReadOnly Property ItemXMLNode() As System.Xml.XmlElement
            Get
                Return Me._itemNode
            End Get

        End Property

        Public ReadOnly Property DateTimeMetadataList() As System.Collections.Generic.Dictionary(Of String, System.DateTimeKind)
            Get
                Return _dateTimeKinds
            End Get
        End Property

#End Region

#Region " Member Functions "

#Region " CRUD OPERATION - Delete "

        ''' <summary>
        ''' 2007 and earlier send a SOAP UpdateListItems batch with Cmd 'Delete' that names the item
        ''' only by its ID field; later families call CSOM.RemoveItem with the list GUID taken from
        ''' the parent folder. Success resets the status and sets _exists to False. Failure returns
        ''' False, and the SOAP path also logs the server's ErrorText.
        ''' </summary>
        Public Function Delete() As Boolean

            If Me.RequestManager.VersionFamily <= SPVersionFamily.SharePoint2007 Then
                Dim method As New Remoting.Schema.XMethodListItem
                method.Cmd = "Delete"
                method.ID = "1"
                ' The method ID '1' identifies this single command inside the batch; the item
                ' itself is chosen by the ID field value.
                method.Field.Add(New Remoting.Schema.XFieldListItem("ID", CStr(Me.ID)))

                ' The folder and list-version arguments are empty; the list is addressed by its
                ' GUID.
                Dim response As XmlElement = Me.ParentWeb.RequestManager.Soap.UpdateListItems(Me.ParentWeb.Url, String.Empty, Me.ContainingList.ID.ToString, String.Empty, method)

                ' no error - success
                If response.FirstChild("ErrorText") Is Nothing Then
                    ' reset status to force the get property methods pull the update values from the source site.
                    Me._status = RequestManagement.RemoteObjectStatus.NotVerified
                    Me._listItemPropertiesLoaded = False
                    Me._exists = False
                    Return True
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "Delete-Soap", response.FirstChild("ErrorText").InnerText)
                End If
            Else
                If Me.ParentWeb.RequestManager.CSOM.RemoveItem(Me.ParentWeb, Me.ID, Me.ParentFolder.ListGuid) Then
                    Me._status = RequestManagement.RemoteObjectStatus.NotVerified
                    Me._exists = False
                    Return True
                End If
            End If

            Return False

        End Function

#End Region

#Region " CRUD OPERATION - Update "

#Region " Direct Update "

        ''' <summary>
        ''' Records whether a date column's staged value is UTC or local; a repeated column
        ''' overwrites its earlier kind.
        ''' </summary>
        Public Function SetDateTimeList(ByVal column As String, ByVal value As DateTimeKind) As Object
            If _dateTimeKinds Is Nothing Then
                _dateTimeKinds = New Dictionary(Of String, DateTimeKind)
            End If
            If (Not (_dateTimeKinds.ContainsKey(column))) Then
                _dateTimeKinds.Add(column, value)
            Else
                _dateTimeKinds.Item(column) = value
            End If
        End Function

        ''' <summary>
        ''' Stores the raw value with no type prefix, replacing any earlier value for that key
        ''' through NameValueCollection.Set; the three-argument overload is the one that adds the
        ''' type and access prefix.
        ''' </summary>
        Public Function SetMetadataValue(ByVal columnInternalName As String, ByVal columnValue As String) As String
            If Me._metadata Is Nothing Then
                Me._metadata = New System.Collections.Specialized.NameValueCollection
            End If

            Me._metadata.[Set](columnInternalName, columnValue)
        End Function

        ''' <summary>
        ''' Uses the field's internal name unchanged, with no vti_ mapping or RPC encoding.
        ''' </summary>
        Public Function SetMetadataValue(ByVal field As SPField, ByVal columnValue As String) As String
            Dim targetColumnInternalName As String = field.InternalName
            Me.SetMetadataValue(targetColumnInternalName, columnValue)
        End Function

        ''' <summary>
        ''' Turns user text into the encoded form that the write paths send, stages it in _metadata
        ''' and returns an error text, '' when nothing went wrong. compiledValue receives the
        ''' normalized value and starts as '' so it is never Nothing. Title, Description,
        ''' ImageCreateDate and Expiration_x0020_Date are mapped to their vti_ keys, every key is
        ''' encoded by RpcText.GetRpcInternalName, and each type branch sets the one-letter type
        ''' code that prefixes the stored value.
        ''' </summary>
        Public Function SetMetadataValue(ByVal field As SPField, ByVal value As [String], ByRef compiledValue As String) As String
            Dim sfType As Char
            Dim accessType As Char
            Dim targetColumnInternalName As String = field.InternalName
            Dim errMessage As String = String.Empty
            Dim userName As String
            Dim number As Double
            Dim internalValue As String = value
            'prevent returning the null value
            compiledValue = String.Empty
            Dim matchedChoice As String = [String].Empty
            Dim value1 As String
            Dim originalValue As String = [String].Empty
            Dim invalidChoices As String = [String].Empty
            Dim lookupId As String
            Dim userId As [String] = [String].Empty
            Dim retValFromUser As [String] = [String].Empty
            userName = String.Empty

            ' The comparisons ignore case, so 'title' also maps to vti_title.
            If String.Compare("Title", targetColumnInternalName, True, CultureInfo.InvariantCulture) = 0 Then
                'Title header/field in SharePoint corresponds to vti_title
                targetColumnInternalName = "vti_title"
            ElseIf String.Compare("Description", targetColumnInternalName, True, CultureInfo.InvariantCulture) = 0 Then
                'Description header/field in SharePoint corresponds to vti_description
                targetColumnInternalName = "vti_description"
            Else
                If String.Compare("ImageCreateDate", targetColumnInternalName, True, CultureInfo.InvariantCulture) = 0 Then
                    'ImageCreateDate header/field in SharePoint corresponds to vti_imgdate
                    targetColumnInternalName = "vti_imgdate"
                Else
                    If String.Compare("Expiration_x0020_Date", targetColumnInternalName, True, CultureInfo.InvariantCulture) = 0 Then
                        'Expiration Date header/field in SharePoint corresponds to vti_expiredate
                        targetColumnInternalName = "vti_expiredate"
                    End If
                End If
            End If

            'Encode the internal name of the column irrespective of its type
            targetColumnInternalName = RpcText.GetRpcInternalName(targetColumnInternalName)

            ' R or W becomes the second letter of the stored prefix.
            If field.ReadOnlyField Then
                accessType = "R"c
            Else
                accessType = "W"c
            End If
            Dim fieldType As String = field.Type
            ' Recognized words become '1' or '0'; any other text is kept as it is, e.g. 'Y' stays
            ' 'Y'. compiledValue stays '' in this branch.
            If fieldType = "Boolean" Then
                sfType = "B"c
                Select Case value.ToLower().Trim()
                    Case "yes", "true", "1"
                        value = "1"
                    Case "no", "false", "0"
                        value = "0"
                End Select

            ElseIf fieldType = "Integer" Then
                sfType = "I"c
                ' Parsed as Double under the current culture and written back with ToString, so
                ' '7.0' becomes '7'. Unparsable text is stored as '0' with an error message.
                If Double.TryParse(value, number) Then
                    value = number.ToString()
                    compiledValue = value

                Else
                    value = "0"
                    compiledValue = ""
                    errMessage = "Invalid Number - [" + field.DisplayName + "]"
                End If

            ElseIf fieldType = "DateTime" Or fieldType = "PublishingScheduleStartDateFieldType" Or fieldType = "PublishingScheduleEndDateFieldType" Then
                ' Date text is passed through unchanged; an empty value becomes '' and falls back
                ' to the field default in the common tail.
                sfType = "T"c
                If Nothing <> value AndAlso value <> String.Empty Then
                    Try
                    Catch ex As Exception
                        value = [String].Empty
                        errMessage = "Invalid Date [" + ex.Message + " [" + field.DisplayName + "]]"
                    End Try
                Else
                    value = [String].Empty
                End If

                compiledValue = value

            ElseIf fieldType = "Choice" Then
                ' A single choice may arrive in stored form ';#Red;#' or as plain 'Red'. Stored
                ' form with more than one part, or plain text with a ';' after its first
                ' character, gives an error and leaves the value empty, so the field default is
                ' used below. A surviving value is matched against field.Choices ignoring case and
                ' takes the defined spelling, e.g. 'red' becomes 'Red'; unmatched text is kept
                ' only for fill-in fields.
                sfType = "S"c

                'Assign the first choice value, if it is a new item/blank value, as the default value is not populated by SharePoint
                If (Not String.IsNullOrEmpty(value)) Then
                    value1 = value
                    value = [String].Empty
                    Try
                        'check for special reserved character for a string in SharePoint saved in DB format
                        If (value1.StartsWith(";#") AndAlso value1.EndsWith(";#")) Then
                            Dim finalValue As String() = RpcText.SplitRpcMultiValueString(value1)
                            If (Not finalValue Is Nothing AndAlso finalValue.Length > 0) Then
                                If (finalValue.Length = 1) Then
                                    value = finalValue(0).Trim()
                                Else
                                    errMessage = "The field value contains multiple values for a single choice data type - [" + field.DisplayName + "]."
                                End If
                            End If
                        Else
                            If (value1.IndexOf(";"c) > 0) Then
                                errMessage = "The field value contains ' ; ' for a single choice data type - [" + field.DisplayName + "]."
                            Else
                                value = value1.Trim()
                            End If
                        End If

                    Catch ex As Exception
                        ' On a parsing exception the raw input is used unchanged.
                        value = value1
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "SetMetadataValue", "Single choice parsing", ex.Message)
                    End Try

                    If value.Trim() <> [String].Empty Then
                        matchedChoice = [String].Empty

                        If value.IndexOf(";#", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                            ' The warning is only logged; the value is still matched against the
                            ' choices.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "SetMetadataValue", "The choice field reserved character ';#' found in the value string. In general, it is not advisable to have this character in the value string", field.DisplayName, value)
                        End If

                        If SPField.ContainsCaseInSensitive(field.Choices, value, matchedChoice) Then
                            value = matchedChoice
                            compiledValue = matchedChoice
                        Else
                            If (field.FillInChoice) Then
                                compiledValue = value
                            Else
                                errMessage = "The '" + value + "' could not be assigned for the choice field [" + field.DisplayName + "] since there is no matching value defined in the choice field definition."
                                value = ""
                            End If
                        End If
                    End If
                End If

            ElseIf fieldType = "MultiChoice" Then

                ' Splits either the ';#' stored form or plain ';'-separated text. Matched choices
                ' are kept in their defined spelling, unmatched ones only for fill-in fields, and
                ' all rejected terms go into one error. The result is wrapped to begin and end
                ' with ';#': 'a;b' with both defined builds 'a;#b;#' and then ';#a;#b;#'.
                sfType = "S"c

                If Not value Is Nothing AndAlso (Not String.IsNullOrEmpty(value)) Then

                    Dim rpcSplit As [String]() = Nothing

                    'check for special reserved character for a string in SharePoint saved in DB format
                    If (value.StartsWith(";#") AndAlso value.EndsWith(";#")) Then
                        rpcSplit = RpcText.SplitRpcMultiValueString(value)
                    Else
                        rpcSplit = value.Split(";"c)
                    End If

                    originalValue = value
                    value = ""

                    If Not rpcSplit Is Nothing Then

                        For Each term As [String] In rpcSplit

                            Dim internalTermValue As String = [String].Empty

                            If term.IndexOf(";#", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "SetMetadataValue", "The multi-choice field reserved character ';#' found in the value string. In general, it is not advisable to have this character in the value string", field.DisplayName, term)
                            End If

                            If SPField.ContainsCaseInSensitive(field.Choices, term, internalTermValue) Then
                                value = value + internalTermValue.Trim() + ";#"
                            Else
                                If (field.FillInChoice) Then
                                    value = value + term.Trim() + ";#"
                                Else
                                    ' Empty pieces are not reported as invalid choices.
                                    If Not (String.IsNullOrEmpty(term)) Then
                                        invalidChoices = invalidChoices + term + "," + ControlChars.Lf
                                    End If
                                End If
                            End If

                        Next
                    End If

                    If (Not String.IsNullOrEmpty(invalidChoices)) Then
                        errMessage = "The following values could not be assigned for the choice field [" + field.DisplayName + "] since there are no matching values defined in the choice field definition:" + ControlChars.Lf + invalidChoices
                    End If

                    If Nothing <> value AndAlso value <> String.Empty Then
                        If Not value.StartsWith(";#") Then
                            value = ";#" & value
                        End If
                        If Not value.EndsWith(";#") Then
                            value = value & ";#"
                        End If
                    End If

                    compiledValue = value
                End If


            ElseIf fieldType = "Lookup" Then
                'set the lookup id as found in the lookup definition
                If True Then
                    ' A single lookup goes through the same stored-form and ';' checks as Choice,
                    ' then field.GetIDForColumnValue turns the text into an ID. '-1' means not
                    ' found and adds a 'Lookup ID not found' line. compiledValue is set only when
                    ' the result differs from the input, so input '5' that resolves to '5' leaves
                    ' it ''.
                    sfType = "I"c
                    ' A field whose display name is 'path', in any case, is skipped entirely:
                    ' nothing is staged and '' is returned.
                    If String.Compare("path", field.DisplayName, True) = 0 Then
                        Return String.Empty
                    End If

                    value1 = value

                    value = [String].Empty
                    Try
                        'check for special reserved character for a string in SharePoint saved in DB format
                        If (value1.StartsWith(";#") AndAlso value1.EndsWith(";#")) Then
                            Dim finalValue As String() = RpcText.SplitRpcMultiValueString(value1)
                            If (Not finalValue Is Nothing AndAlso finalValue.Length > 0) Then
                                If (finalValue.Length = 1) Then
                                    value = finalValue(0)
                                Else
                                    errMessage = "The field value contains multiple values for a single value Lookup data type - [" + field.DisplayName + "]."
                                End If
                            End If
                        Else
                            If (value1.IndexOf(";"c) > 0) Then
                                errMessage = "The field value contains ' ; ' for a single value Lookup data type - [" + field.DisplayName + "]."
                            Else
                                value = value1
                            End If
                        End If
                    Catch ex As Exception
                        value = value1
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "SetMetadataValue", "Single lookup parsing", ex.Message)
                    End Try

                    If value.Trim() <> [String].Empty Then
                        lookupId = "-1"

                        ' The message returned by the lookup replaces errMessage at this point
                        ' instead of being appended to it.
                        errMessage = field.GetIDForColumnValue(value, lookupId)
                        If lookupId <> "-1" Then
                            value = lookupId
                        Else
                            If errMessage <> [String].Empty AndAlso Not errMessage.EndsWith(ControlChars.Lf) Then
                                errMessage += ControlChars.Lf
                            End If
                            errMessage += "Lookup ID not found for " + StringFormat.Quotes(value) + " - [" + field.DisplayName + "]." + ControlChars.Lf
                        End If
                    End If

                    If internalValue <> value Then
                        compiledValue = value
                    End If
                End If

            ElseIf fieldType = "LookupMulti" Then
                'set the lookup ids as found in the lookup definition
                If True Then
                    ' Every non-empty piece is resolved on its own and each resolved ID is wrapped
                    ' separately, so IDs 3 and 8 give ';#3;#;#8;#'. Messages from all pieces are
                    ' appended, each ending in a line feed; if none resolve, the value is empty
                    ' and the default applies.
                    sfType = "S"c
                    retValFromUser = [String].Empty

                    Dim rpcSplit As [String]() = Nothing

                    'check for special reserved character for a string in SharePoint saved in DB format
                    If (value.StartsWith(";#") AndAlso value.EndsWith(";#")) Then
                        rpcSplit = RpcText.SplitRpcMultiValueString(value)
                    Else
                        rpcSplit = value.Split(";"c)
                    End If

                    If Not rpcSplit Is Nothing Then

                        For Each code As [String] In rpcSplit
                            lookupId = "-1"

                            If code.Trim() <> [String].Empty Then
                                errMessage += field.GetIDForColumnValue(code.Trim(), lookupId)

                                'insert column error message if this is the first error message
                                If errMessage <> [String].Empty AndAlso Not errMessage.EndsWith(ControlChars.Lf) Then
                                    errMessage += ControlChars.Lf
                                End If

                                If lookupId <> "-1" Then
                                    retValFromUser = retValFromUser + ";#" + lookupId + ";#"
                                Else
                                    errMessage += "Lookup ID not found for " + StringFormat.Quotes(code) + " - [" + field.DisplayName + "]." + ControlChars.Lf
                                End If
                            End If
                        Next
                    End If

                    value = retValFromUser

                    If internalValue <> value Then
                        compiledValue = value
                    End If
                End If

            ElseIf fieldType = "User" Then
                'set the user id as found in the user profile data store
                If True Then
                    ' Uses the same single-value checks as Lookup. field.ResolveUserMetadata
                    ' returns an ID and a name, stored as 'id;#name', e.g. '7;#Name'. An
                    ' unresolved user keeps the parsed text as the value, together with the
                    ' resolver's message.
                    sfType = "I"c

                    value1 = value

                    value = [String].Empty
                    Try
                        'check for special reserved character for a string in SharePoint saved in DB format
                        If (value1.StartsWith(";#") AndAlso value1.EndsWith(";#")) Then
                            Dim finalValue As String() = RpcText.SplitRpcMultiValueString(value1)
                            If (Not finalValue Is Nothing AndAlso finalValue.Length > 0) Then
                                If (finalValue.Length = 1) Then
                                    value = finalValue(0)
                                Else
                                    errMessage = "The field value contains multiple values for a single value User data type - [" + field.DisplayName + "]."
                                End If
                            End If
                        Else
                            If (value1.IndexOf(";"c) > 0) Then
                                errMessage = "The field value contains ' ; ' for a single value User data type - [" + field.DisplayName + "]."
                            Else
                                value = value1
                            End If
                        End If
                    Catch ex As Exception
                        value = value1
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "SetMetadataValue", "Single user parsing", ex.Message)
                    End Try

                    If value.Trim() <> [String].Empty Then
                        userId = "-1"
                        userName = ""
                        errMessage = field.ResolveUserMetadata(value.Trim(), userId, userName)
                        If userId <> "-1" Then
                            value = userId + ";#" + userName
                        Else
                            If errMessage <> [String].Empty AndAlso Not errMessage.EndsWith(ControlChars.Lf) Then
                                errMessage += ControlChars.Lf
                            End If
                        End If
                    End If

                    If internalValue <> value Then
                        compiledValue = value
                    End If
                End If

            ElseIf fieldType = "UserMulti" Then
                'set the user ids as found in the user profile data store
                If True Then
                    retValFromUser = [String].Empty
                    sfType = "S"c
                    Dim rpcSplit As [String]() = Nothing

                    'check for special reserved character for a string in SharePoint saved in DB format
                    If (value.StartsWith(";#") AndAlso value.EndsWith(";#")) Then
                        rpcSplit = RpcText.SplitRpcMultiValueString(value)
                    Else
                        rpcSplit = value.Split(";"c)
                    End If

                    If Not rpcSplit Is Nothing Then

                        ' The result joins "id;#name" pairs with ";#" and has no leading or
                        ' trailing ";#", e.g. "4;#A;#9;#B". This differs from the LookupMulti
                        ' format. Unresolved users are left out, and only the text returned by
                        ' field.ResolveUserMetadata is reported for them.
                        For Each term As [String] In rpcSplit
                            userId = "-1"
                            userName = ""

                            If term.Trim() <> [String].Empty Then
                                errMessage += field.ResolveUserMetadata(term.Trim(), userId, userName)
                                If errMessage <> [String].Empty AndAlso Not errMessage.EndsWith(ControlChars.Lf) Then
                                    errMessage += ControlChars.Lf
                                End If
                                If userId <> "-1" Then
                                    If (retValFromUser = "") Then
                                        retValFromUser = userId + ";#" + userName
                                    Else
                                        retValFromUser = retValFromUser + ";#" + userId + ";#" + userName
                                    End If
                                End If
                            End If

                        Next
                    End If

                    value = retValFromUser

                    If internalValue <> value Then
                        compiledValue = value
                    End If
                End If

            ElseIf fieldType = "TargetTo" Then

                ' Jumps straight to the common staging step below with no type conversion.
                GoTo check_loop

            ElseIf fieldType = "Note" Then

                sfType = "S"c

                ' Turns the two-character text backslash-n into a real line feed, so 'a\nb' is
                ' stored on two lines.
                value = value.Replace("\n", ControlChars.Lf)

                compiledValue = value

            ElseIf fieldType = "Link" Then

                sfType = "S"c

                value = SPField.GetLinkFieldContent(value)

                compiledValue = value

            ElseIf fieldType = "Image" Then

                sfType = "S"c
                value = SPField.GetImageFieldContent(value)

                compiledValue = value

            ElseIf fieldType = "URL" Then

                ' Only absolute http or https addresses, prefix checked ignoring case, are kept;
                ' other text is cleared with an error, and whitespace-only input is cleared
                ' without one.
                sfType = "S"c
                If (String.IsNullOrEmpty(value.Trim())) Then
                    compiledValue = String.Empty
                    value = String.Empty
                    errMessage = String.Empty
                Else
                    If (value.StartsWith("http://", StringComparison.InvariantCultureIgnoreCase) OrElse value.StartsWith("https://", StringComparison.InvariantCultureIgnoreCase)) Then
                        compiledValue = value
                    Else
                        compiledValue = String.Empty
                        value = String.Empty
                        errMessage = "URL must begin with 'http:' or 'https:'" + ControlChars.Lf
                    End If
                End If

            ElseIf fieldType = "AverageRating" Then

                ' AverageRating values pass through unchanged with type code D.
                sfType = "D"c
                compiledValue = value

            Else

                ' Every other field type is stored as unchanged text.
                sfType = "S"c
                compiledValue = value
            End If

' Common tail: an empty value is replaced by the field's default. BusinessData and TaxKeyword
' fields then get Nothing, so nothing is staged for them, and DateTime defaults switch to type S
' so the default is sent as text.
check_loop:

            ' In VB, '' = Nothing is also true for strings, so this only turns Nothing into ''.
            If compiledValue = Nothing Then
                compiledValue = ""
            End If

            If value Is Nothing OrElse value = [String].Empty Then

                'Set a field in list item if and only if the default value of the field is null or empty
                value = field.DefaultValue

                If field.Type = "DateTime" Then
                    sfType = "S"c
                End If
                If field.Type = "BusinessData" Then
                    value = Nothing
                End If
                'Exclusively for core product term set column
                If field.InternalName = "TaxKeyword" Then
                    'disabling the assignment to metadata column till the value is set explicitly
                    value = Nothing
                End If

            End If

            'empty field values are not stored
            If Nothing <> value Then

                ' Reached only with a non-empty value, because VB's Nothing <> value treats ''
                ' like Nothing. A writable Boolean given 'yes' is stored as 'BW|1'.
                value = String.Format("{0}{1}|{2}", sfType, accessType, value)

                ' Replaces an existing entry, because NameValueCollection.Add on an existing key
                ' would keep both values, joined with a comma.
                If Array.IndexOf(Me._metadata.AllKeys, targetColumnInternalName) >= 0 Then
                    Me._metadata.[Set](targetColumnInternalName, value)
                Else
                    Me._metadata.Add(targetColumnInternalName, value)
                End If
            End If

            Return errMessage
        End Function

#End Region

#End Region

        ''' <summary>
        ''' The key must be the encoded internal name used when the value was staged; the column's
        ''' entry in _dateTimeKinds stays.
        ''' </summary>
        Public Function RemoveMetadataValue(ByVal columnInternalName As String) As Object
            If Me._metadata IsNot Nothing Then
                Me._metadata.Remove(columnInternalName)
            End If
        End Function

#Region " CanInvokeUpdate "

        ''' <summary>
        ''' True when at least one value is staged; UpdateMetadata and the XML builders send exactly
        ''' these keys.
        ''' </summary>
        Public ReadOnly Property CanInvokeUpdateMetadata() As Object
            Get
                Return Me._metadata IsNot Nothing AndAlso Me._metadata.Keys.Count > 0
            End Get
        End Property

        ''' <summary>
        ''' Calls CSOM.TurnOffVersioning only when turnOffListVersioning is set and the web has a request
        ''' executor handle. Otherwise it reports success without a server call.
        ''' </summary>
        Public Function BeginAttachmentPreperation(ByVal turnOffListVersioning As Boolean) As Boolean
            Dim result As Boolean = False

            If (turnOffListVersioning AndAlso Me.ContainingList.ParentWeb.IsRequestExecutorHandleAvailable) Then
                result = Me.ParentWeb.RequestManager.CSOM.TurnOffVersioning(Me.ParentWeb, Me.ContainingList)
            Else
                result = True
            End If

            Return result
        End Function

        ''' <summary>
        ''' Calls CSOM.TurnOnVersioning whenever the handle is available, whether or not
        ''' BeginAttachmentPreperation made a call. Without the handle it returns True.
        ''' </summary>
        Public Function EndAttachmentPreperation() As Boolean
            Dim result As Boolean = True

            If (Me.ContainingList.ParentWeb.IsRequestExecutorHandleAvailable) Then
                Return Me.ParentWeb.RequestManager.CSOM.TurnOnVersioning(Me.ParentWeb, Me.ContainingList)
            Else
                Return result
            End If

        End Function

        ''' <summary>
        ''' Same contract as BeginAttachmentPreperation, but it checks the handle on ParentWeb
        ''' directly; without the flag or the handle nothing is called and True is returned.
        ''' </summary>
        Public Function BeginUpdateMetadata(ByVal turnOffListVersioning As Boolean) As Boolean


            If (turnOffListVersioning AndAlso Me.ParentWeb.IsRequestExecutorHandleAvailable) Then
                Return Me.ParentWeb.RequestManager.CSOM.TurnOffVersioning(Me.ParentWeb, Me.ContainingList)
            Else
                '"UpdateMetaDataProperty not implemented for older version of SharePoint."
                Return True
            End If

        End Function

        ''' <summary>
        ''' Two paths. With a request executor handle, an existing item (Exists and ID &gt; 0) is
        ''' updated through CSOM.UpdateItemValues, and a new one is created with CSOM.EditItemFile,
        ''' after which this object is rebound to the new item's URL. Without the handle, a SOAP
        ''' batch with Cmd Update or New is built from every staged key and the returned row is
        ''' loaded back. Failures on the SOAP path are thrown as RemotingException.
        ''' </summary>
        Public Function UpdateMetadata() As Boolean
            Dim method As Pelvera.SharePoint.Remoting.Schema.XMethodListItem = New Remoting.Schema.XMethodListItem
            Dim result As Boolean = True
            Dim errorMessage As String = String.Empty
            Dim culture As System.Globalization.CultureInfo
            If ContainingList.ParentWeb.IsRequestExecutorHandleAvailable Then
                culture = New System.Globalization.CultureInfo(Me.ContainingList.Locale, False)
                If Me.Exists AndAlso Me.ID > 0 Then
                    Return Me.ParentWeb.RequestManager.CSOM.UpdateItemValues(Me.ParentWeb, Me.ContainingList, Me.ID, _metadata, _dateTimeKinds, _versionString)
                Else
                    Dim parentUrl As String = String.Empty
                    ' A new item goes under the list root when the parent folder is the list's
                    ' original root URL and under the folder otherwise; the trailing '/' is
                    ' removed in both cases.
                    If String.Equals(Me.ContainingList.OriginalServerRelativeUrl, Me.ParentFolder.RelativeUrl, StringComparison.InvariantCulture) Then
                        parentUrl = Me.ContainingList.AbsoluteUrl.Trim().TrimEnd("/"c)
                    Else
                        parentUrl = Me.ParentFolder.AbsoluteUrl.Trim().TrimEnd("/"c)
                    End If

                    Dim newItemUrl As String = String.Empty
                    ' The staged 'Title' value is passed as the name argument of the new item.
                    result = Me.ParentWeb.RequestManager.CSOM.EditItemFile(Me.ParentWeb, Me.ContainingList, Me._metadata.Item("Title"), parentUrl, Me._metadata, _dateTimeKinds, Me._id, newItemUrl, Me._title, Me._versionString)
                    ' Rebinding clears the cached properties and fetches them again; it returns
                    ' False and logs when newItemUrl is empty or not server-relative.
                    DoUnsafeAssociateByItemUrl(newItemUrl)
                    ' _exists is set only when an ID greater than 0 is known after the call.
                    If _id > 0 Then
                        _exists = True
                    End If
                    Return result
                End If
            Else

                Try
                    If Not Me._metadata Is Nothing Then
                        method.ID = "1"

                        ' Exists triggers a status check here. The ID sent for an update comes
                        ' from the loaded properties, not from _id.
                        If Me.Exists() Then
                            method.Cmd = "Update"
                            method.Field.Add(New Remoting.Schema.XFieldListItem("ID", CStr(Me.ListItemProperties.Item("ID"))))
                        Else
                            method.Cmd = "New"
                            method.Field.Add(New Remoting.Schema.XFieldListItem("ID", "New"))
                        End If

                        ' A field that fails to be added is logged and left out; the rest are
                        ' still sent.
                        For Each fieldName As String In Me._metadata.Keys
                            Try
                                method.Field.Add(New Remoting.Schema.XFieldListItem(fieldName, Me._metadata.Item(fieldName)))
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "UpdateMetadata", "Preparation", fieldName, ex.Message)
                            End Try
                        Next
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "UpdateMetadata", ex.Message)
                End Try

                ' The count is at least 1 whenever _metadata exists, because the ID field is
                ' always added first; with no _metadata the request is skipped and the result is
                ' still True.
                If method.Field.Count >= 1 Then
                    Try
                        Dim folderUrl As String = Me.ParentFolder.FolderUrl

                        ' When the parent folder is the list root, the list's original
                        ' server-relative URL is sent as the folder.
                        If String.Equals(Me.ParentFolder.RelativeUrl.Trim(), Me.ContainingList.ServerRelativeUrl.Trim(), StringComparison.InvariantCultureIgnoreCase) Then
                            folderUrl = Me.ContainingList.OriginalServerRelativeUrl
                        End If

                        Dim response As XmlElement = Me.RequestManager.Soap.UpdateListItems(Me.ParentWeb.Url, folderUrl, Me.ContainingList.ID.ToString, CStr(Me.ContainingList.Version), method)

                        ' Process Updated Item properties...
                        If Not response Is Nothing Then

                            Dim resultNode As XmlElement = Nothing
                            Dim errorCodeNode As XmlElement = Nothing
                            Dim errorTextNode As XmlElement = Nothing
                            Dim lastNode As XmlElement = Nothing

                            Try
                                ' The response is read as a Result element whose first child is
                                ' the error code and whose last child is the returned row.
                                resultNode = CType(response.FirstChild(), XmlElement)

                                If Not resultNode Is Nothing Then
                                    errorCodeNode = CType(resultNode.FirstChild, XmlElement)
                                    lastNode = CType(resultNode.LastChild, XmlElement)

                                    If errorCodeNode IsNot Nothing AndAlso lastNode IsNot Nothing Then

                                        ' '0x00000000' is treated as success and the returned row
                                        ' is loaded back, which refreshes ID, URL, name and
                                        ' properties from the server.
                                        If errorCodeNode.InnerText = "0x00000000" Then
                                            Me.LoadItem(lastNode)
                                        Else

                                            result = False
                                            errorTextNode = CType(errorCodeNode.NextSibling(), XmlElement)
                                            ' The detailed exception is thrown only when the error
                                            ' text directly follows the code as the last child;
                                            ' any other shape sets result to False and ends in the
                                            ' exception at the end of the method with an empty
                                            ' message.
                                            If errorTextNode IsNot Nothing AndAlso errorTextNode Is lastNode Then

                                                Dim errorCode As String = errorCodeNode.InnerText
                                                Dim errorText As String = errorTextNode.InnerText

                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "UpdateMetadata", "Result is not obtained from the server", errorCodeNode.OuterXml)
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "UpdateMetadata", "Result is not obtained from the server", errorTextNode.OuterXml)
                                                ' Thrown inside the inner Try, so the Catch below
                                                ' logs it and keeps its message for the
                                                ' RemotingException thrown at the end.
                                                Throw New RemotingException(String.Format("{0}-({1})", errorText, errorCode))
                                            End If
                                        End If
                                    End If

                                Else

                                    result = False
                                    errorMessage = "Server returns no response to the client request"
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "UpdateMetadata", "Result is not obtained from the server", response.OuterXml)

                                End If
                            Catch ex As Exception
                                result = False
                                errorMessage = ex.Message
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "UpdateMetadata", "Loading new item", response.OuterXml, ex.Message)
                            End Try
                        End If

                    Catch remEx As RemotingException
                        ' A RemotingException passes out unchanged; other errors become a generic
                        ' message thrown at the end.
                        Throw remEx

                    Catch ex As Exception
                        result = False
                        errorMessage = "Unable to complete the client request"
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "UpdateMetadata", "Loading new item", ex.Message)
                    End Try

                Else
                    ' Having nothing to send counts as success; the message is only logged.
                    result = True
                    errorMessage = "Unable to perform the client request as there is no metadata values specified in the request."
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "UpdateMetadata", "Loading new item", errorMessage)
                End If

                If Not result Then
                    Throw New RemotingException(errorMessage)
                End If

                Return result
            End If
        End Function

        ''' <summary>
        ''' Calls CSOM.TurnOnVersioning whenever the web has a request executor handle, whatever
        ''' BeginUpdateMetadata did.
        ''' </summary>
        Public Function EndUpdateMetadata() As Object

            If (Me.ContainingList.ParentWeb.IsRequestExecutorHandleAvailable) Then
                Me.ParentWeb.RequestManager.CSOM.TurnOnVersioning(Me.ParentWeb, Me.ContainingList)
            End If
        End Function


        ''' <summary>
        ''' Builds, without sending, an Update batch from every staged value, serializes it with
        ''' XmlSerializationManager and selects the node by xpath. Exists is evaluated first and may
        ''' query the server. Returns Nothing when the item does not exist, nothing is staged or
        ''' serialization fails; no ID field is added here.
        ''' </summary>
        Public Function GetUpdateXml(ByVal xpath As String) As System.Xml.XmlElement
            Dim method As Pelvera.SharePoint.Remoting.Schema.XMethodListItem = New Remoting.Schema.XMethodListItem
            Dim batch As Pelvera.SharePoint.Remoting.Schema.XBatchListItem = Nothing
            Dim node As System.Xml.XmlElement
            node = Nothing
            Try

                If Me.Exists() = True And Not Me._metadata Is Nothing Then
                    method.ID = "1"

                    method.Cmd = "Update"

                    For Each fieldName As String In Me._metadata.Keys
                        Try
                            method.Field.Add(New Remoting.Schema.XFieldListItem(fieldName, Me._metadata.Item(fieldName)))
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "UpdateMetadata", "Preparation", fieldName, ex.Message)
                        End Try
                    Next

                    batch = New Pelvera.SharePoint.Remoting.Schema.XBatchListItem()
                    batch.ListVersion = Me.ContainingList.Version
                    batch.Method = method

                    node = Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.XBatchListItem).GetXmlNode(batch, xpath)

                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "UpdateMetadata", ex.Message)
            End Try

            Return node
        End Function

        ''' <summary>
        ''' Builds a New batch with ID 'New' plus every staged value. Exists is not checked, and
        ''' with no staged values the batch still holds the ID field.
        ''' </summary>
        Public Function GetCreateNewXml(ByVal xpath As String) As System.Xml.XmlElement
            Dim method As Pelvera.SharePoint.Remoting.Schema.XMethodListItem = New Remoting.Schema.XMethodListItem
            Dim batch As Pelvera.SharePoint.Remoting.Schema.XBatchListItem = Nothing
            Dim node As System.Xml.XmlElement

            node = Nothing
            Try
                method.ID = "1"

                method.Cmd = "New"
                method.Field.Add(New Remoting.Schema.XFieldListItem("ID", "New"))

                If Not Me._metadata Is Nothing Then
                    For Each fieldName As String In Me._metadata.Keys

                        Try
                            method.Field.Add(New Remoting.Schema.XFieldListItem(fieldName, Me._metadata.Item(fieldName)))
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "UpdateMetadata", "Preparation", fieldName, ex.Message)
                        End Try

                    Next
                End If

                batch = New Pelvera.SharePoint.Remoting.Schema.XBatchListItem()
                batch.ListVersion = Me.ContainingList.Version
                batch.Method = method
                node = Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.XBatchListItem).GetXmlNode(batch, xpath)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "GetCreateNewXml", ex.Message)
            End Try

            Return node
        End Function

#End Region

#Region "List Item Permissions"
        ''' <summary>
        ''' On an exception the empty list created above is returned and the error is logged.
        ''' </summary>
        Public Function GetAssociatedPermissionForItem(ByRef hasUniqueRoleAssignment As Boolean) As List(Of Microsoft.SharePoint.Client.RoleAssignment)
            Dim associatedPermissions As System.Collections.Generic.List(Of Microsoft.SharePoint.Client.RoleAssignment) = New System.Collections.Generic.List(Of Microsoft.SharePoint.Client.RoleAssignment)()

            Try
                associatedPermissions = Me.ParentWeb.RequestManager.CSOM.GetItemPermissions(Me.ParentWeb, Me.ContainingList.ID, CStr(Me.ID), hasUniqueRoleAssignment)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "GetAssociatedPermissionForItem", "Preparation", ex.Message)
            End Try

            Return associatedPermissions
        End Function

#End Region

#Region " Load "

        ''' <summary>
        ''' Refreshes _properties through SOAP while the item is not verified. 2003 loads by list
        ''' GUID and item ID and fills both property tables and the original creator and editor
        ''' values; 2007 loads by the list-relative path into _properties only; other families do
        ''' nothing here. The status becomes Verified or Error, and an exception also sets Error.
        ''' </summary>
        Friend Sub FetchProperties()
            Dim relativePath As String
            Dim itemNode As XmlNode = Nothing

            Try
                _timeVerified = DateTime.Now
                ' Get url from the web style url
                relativePath = GetListRelativePath(Me.Url)

                If Me.ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then

                    If _status <> RequestManagement.RemoteObjectStatus.Verified Then
                        If Me.ParentWeb.RequestManager.Soap.LoadItemProperites(Me.ParentWeb.Url, Me.ContainingList.ID.ToString(), Me.ID.ToString(), True, itemNode) Then
                            SPUtility.LoadProperties(CType(itemNode, XmlElement), Me.ContainingList, _listItemProperties, _properties, _originalCreatedBy, _originalModifiedBy)
                            Me._status = RequestManagement.RemoteObjectStatus.Verified
                        Else
                            Me._status = RequestManagement.RemoteObjectStatus.[Error]
                        End If
                    End If

                ElseIf Me.ParentWeb.Version.Family = SPVersionFamily.SharePoint2007 Then
                    If Me._status <> RequestManagement.RemoteObjectStatus.Verified Then

                        If Me.ParentWeb.RequestManager.Soap.LoadItemProperites(Me.ParentWeb.Url, relativePath, Me._properties) Then
                            _status = RequestManagement.RemoteObjectStatus.Verified
                        Else
                            _status = RequestManagement.RemoteObjectStatus.[Error]

                        End If
                    End If

                End If


            Catch ex As Exception
                _status = RequestManagement.RemoteObjectStatus.[Error]
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "FetchProperties", ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Below 2010, constructing ListItemPropertiesRequest is all that is needed: its
        ''' constructor builds and sends the query, and OnCollect loads the result into this item.
        ''' On 2010 and later nothing is fetched.
        ''' </summary>
        Friend Sub FetchListItemProperties()
            Dim request As ListItemPropertiesRequest

            Try
                If Me.ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
                Else
                    request = New ListItemPropertiesRequest(Me)
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "FetchListItemProperties", ex.Message)
            Finally
                request = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Handed to the request manager as the collect request. It supplies the web URL, the list
        ''' GUID, the folder path and a CAML query that selects this one item, and receives the raw
        ''' XML row back through OnCollect.
        ''' </summary>
        Friend Class ListItemPropertiesRequest
            Implements RequestManagement.IListItemCollectRequest

#Region " Private Variables "

            Private _item As SPListItem
            Private _viewQuery As SPQuery

#End Region

#Region " New Member "

            Friend Sub New(ByVal item As SPListItem)
                Me._item = item
                PrepareQuery()

            End Sub

#End Region

#Region " Properties "

            ''' <summary>
            ''' Folder part of the item URL, relative to the list: '/s/Lists/A/Sub/x.txt' with list
            ''' URL '/s/Lists/A' gives 'Sub'. A URL without '/' gives ''.
            ''' </summary>
            Public ReadOnly Property RelativeUrl() As String Implements RequestManagement.IListItemCollectRequest.RelativeUrl
                Get
                    If Me._item.Url.LastIndexOf("/") > -1 Then
                        Dim parentUrl As String = Me._item.Url.Substring(0, Me._item.Url.LastIndexOf("/"))
                        Dim relativePath As String = Me._item.GetListRelativePath(parentUrl)
                        Return relativePath
                    End If

                    Return String.Empty
                End Get
            End Property

            ''' <summary>
            ''' The empty getter returns Guid.Empty, so no particular view is named.
            ''' </summary>
            Public ReadOnly Property ViewGuid() As System.Guid Implements RequestManagement.IListItemCollectRequest.ViewGuid
                Get
                End Get
            End Property

            Public ReadOnly Property ViewQuery() As SPQuery Implements RequestManagement.IListItemCollectRequest.ViewQuery
                Get
                    Return Me._viewQuery
                End Get
            End Property

#End Region

#Region " Methods "

            Public ReadOnly Property ListGuid() As System.Guid Implements RequestManagement.IViewCollectRequest.ListGuid
                Get
                    Return Me._item.ContainingList.ID
                End Get
            End Property

            Public ReadOnly Property Url() As String Implements RequestManagement.IWebCollectRequest.Url
                Get
                    Return Me._item.ContainingList.ParentWeb.Url
                End Get
            End Property

            Public ReadOnly Property CollectFolderOnly() As Boolean Implements RequestManagement.IListItemCollectRequest.CollectFolderOnly
                Get
                    Return False
                End Get
            End Property

            ''' <summary>
            ''' OnCollect casts the result to ListItemRequestResultEx, which matches this raw XML
            ''' result type.
            ''' </summary>
            Public ReadOnly Property CollectResultType() As RequestManagement.RequestResultType Implements RequestManagement.IListItemCollectRequest.CollectResultType
                Get
                    Return RequestManagement.RequestResultType.RawXml
                End Get
            End Property

            ''' <summary>
            ''' Asks for every field of the list as ViewFields, adds a Where clause that selects
            ''' this item, and sends the request at the end of construction. Errors are logged and
            ''' leave the item unloaded.
            ''' </summary>
            Private Sub PrepareQuery()
                Try
                    _viewQuery = New SPQuery()
                    Dim fieldRefs As New StringBuilder()
                    For Each field As SPField In _item.ContainingList.Fields
                        fieldRefs.Append("<FieldRef Name=" + StringFormat.Quotes(field.InternalName) + "/>")
                    Next
                    ViewQuery.ViewFields = fieldRefs.ToString()

                    If _item.ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                        ' 2003 matches by ID. Later families match by file name, escaped for XML
                        ' by SecurityElement.Escape, so "a&b.docx" is sent as "a&amp;b.docx".
                        ViewQuery.Query = "<Where><Eq><FieldRef Name='ID'/><Value Type='Text'>" + CStr(_item.ID) + "</Value></Eq></Where>"
                    Else
                        If _item.ParentWeb.Version.Family = SPVersionFamily.SharePoint2007 Then
                            ViewQuery.Query = "<Where><Eq><FieldRef Name='FileLeafRef'/><Value Type='Text'>" + System.Security.SecurityElement.Escape(_item.Name) + "</Value></Eq></Where>"
                        Else
                            ' Families after 2007 also add an OrderBy on FileLeafRef with Override
                            ' set.
                            ViewQuery.Query = "<OrderBy Override='TRUE' ><FieldRef Name='FileLeafRef' /></OrderBy><Where><Eq><FieldRef Name='FileLeafRef'/><Value Type='Text'>" + System.Security.SecurityElement.Escape(_item.Name) + "</Value></Eq></Where>"
                        End If
                    End If

                    ' _id is cleared before sending, so if no row comes back the item keeps ID 0.
                    _item._id = 0
                    _item.ContainingList.ParentWeb.RequestManager.SendRequest(RequestManagement.RequestType.CollectListItemWithXmlResult, Me, False, "")


                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "FetchListItemProperties", ex.Message)
                End Try

            End Sub

            Public Sub OnPrepareCollect() Implements RequestManagement.IListItemCollectRequest.OnPrepareCollect
            End Sub

            ''' <summary>
            ''' Loads the returned row into the item, which refreshes its name, URL, ID and
            ''' properties and marks it Verified and existing.
            ''' </summary>
            Public Sub OnCollect(ByVal result As Pelvera.SharePoint.Remoting.RequestManagement.RequestResult) Implements RequestManagement.IWebCollectRequest.OnCollect

                Dim itemCollectionResult As XmlElement
                Dim listResult As Pelvera.SharePoint.Remoting.RequestManagement.ListItemRequestResultEx

                listResult = CType(result, Pelvera.SharePoint.Remoting.RequestManagement.ListItemRequestResultEx)
                itemCollectionResult = listResult.ListItemNode
                _item.LoadItem(itemCollectionResult)

            End Sub

            ''' <summary>
            ''' Ignore, end and notify events need no handling when a single item is fetched.
            ''' </summary>
            Public Sub OnIgnore(ByVal result As RequestManagement.RequestResult) Implements RequestManagement.IListItemCollectRequest.OnIgnore
            End Sub

            Public Sub OnEndCollect(ByVal state As RequestManagement.ListItemCollectState) Implements RequestManagement.IListItemCollectRequest.OnEndCollect
            End Sub

            Public Sub OnNotify(ByVal notificationEventType As RequestManagement.NotificationEventType) Implements RequestManagement.IListItemCollectRequest.OnNotify
            End Sub

#End Region

        End Class

        Private Sub ClearNameAndUrl()
            Me._name = String.Empty
            Me._url = String.Empty
        End Sub

        ''' <summary>
        ''' Copies one SOAP row into this object. Values in 'id;#text' form are cut after the first
        ''' '#'. Name, title and URL fall back through other attributes when the first one is
        ''' missing. The property tables are then rebuilt, filled by SPUtility.LoadProperties, and
        ''' the item is marked Verified, existing and loaded.
        ''' </summary>
        Friend Sub LoadItem(ByVal reader As XmlElement)
            Me._itemNode = reader

            If reader.HasAttribute("ows_FileRef") Then
                Me._url = reader.Attributes("ows_FileRef").Value
                ' Made server-relative by adding '/': ows_FileRef '5;#s/Lists/A/x.txt' gives
                ' '/s/Lists/A/x.txt'.
                Me._url = "/" + Me._url.Substring(Me._url.IndexOf("#"c) + 1)
            Else
                If reader.HasAttribute("ows_LinkTitle") Then
                    Me._url = reader.Attributes("ows_LinkTitle").Value
                End If
            End If

            If reader.HasAttribute("ows_FileLeafRef") Then
                Me._name = reader.Attributes("ows_FileLeafRef").Value
                Me._name = Me._name.Substring(Me._name.IndexOf("#"c) + 1)
            Else
                If reader.HasAttribute("ows_Link_fileName") Then
                    Me._name = reader.Attributes("ows_Link_fileName").Value
                Else
                    If reader.HasAttribute("ows_NameOrTitle") Then
                        Me._name = reader.Attributes("ows_NameOrTitle").Value
                    End If
                End If
            End If

            If reader.HasAttribute("ows_Title") Then
                Me._title = reader.Attributes("ows_Title").Value
            Else
                If reader.HasAttribute("ows_LinkTitle") Then
                    Me._title = reader.Attributes("ows_LinkTitle").Value
                Else
                    If reader.HasAttribute("ows_LinkTitleNoMenu") Then
                        Me._title = reader.Attributes("ows_LinkTitleNoMenu").Value
                    End If
                End If
            End If

            If reader.HasAttribute("ows_File_x0020_Size") Then
                Me._fileSize = reader.Attributes("ows_File_x0020_Size").Value
                ' Keeps only the text after the '#', so '5;#1024' gives '1024'.
                Me._fileSize = Me._fileSize.Substring(Me._fileSize.IndexOf("#") + 1)
            End If

            If reader.HasAttribute("ows__UIVersionString") Then
                Me._versionString = reader.Attributes("ows__UIVersionString").Value
            End If

            If reader.HasAttribute("ows_ID") Then
                Me._id = CInt(reader.Attributes("ows_ID").Value)
            End If

            ' User IDs are read only when the list has ShowUser set; the ID is the part before the
            ' first ';', so '12;#Name' gives '12'.
            If Me.ContainingList.ShowUser Then
                If reader.HasAttribute("ows_Author") Then
                    Me._authorID = reader.Attributes("ows_Author").Value
                    Me._authorID = Me._authorID.Substring(0, Me._authorID.IndexOf(";")).Trim()
                End If

                If reader.HasAttribute("ows_Editor") Then
                    Me._editorID = reader.Attributes("ows_Editor").Value
                    Me._editorID = Me._editorID.Substring(0, Me._editorID.IndexOf(";")).Trim()
                End If
            End If

            ' The existing table is cleared in place rather than replaced, so a reference returned
            ' earlier by ListItemProperties sees the new values; _properties gets a new table
            ' instead.
            If Me._listItemProperties Is Nothing Then
                Me._listItemProperties = New Hashtable()
            Else
                Me._listItemProperties.Clear()
            End If

            Me._properties = New Hashtable()
            Me._status = RequestManagement.RemoteObjectStatus.Verified

            ' 2003 items get a URL built from the list URL and the ID, which overrides any
            ' ows_FileRef value.
            If Me.ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                Me._url = Me.ContainingList.OriginalServerRelativeUrl + "/" + CStr(Me._id) + "_.000" '/Lists/Announcements/2_.000
            End If

            SPUtility.LoadProperties(reader, Me.ContainingList, Me._listItemProperties, Me._properties, Me._originalCreatedBy, Me._originalModifiedBy)

            Me._exists = True
            Me._listItemPropertiesLoaded = True

        End Sub

        ''' <summary>
        ''' Runs the CSOM check and then removes vti_sourcecontrolversion from the loaded
        ''' properties; any exception, including one from the check, is swallowed so construction
        ''' goes on.
        ''' </summary>
        Friend Sub VerifyExistence()

            Try
                Me.VerifyStatusCSOM()
                Me._listItemProperties.Remove("vti_sourcecontrolversion")

            Catch ex As Exception

            End Try
        End Sub

#End Region

#Region "native CSOM support"
        ''' <summary>
        ''' Copies CSOM results into both property tables. dict holds each field's text and
        ''' objectDict the typed values; user, multi-value, date and several numeric-like types take
        ''' their value from objectDict. User IDs are resolved to names with QueryUserName, and
        ''' Author and Editor also fill the ID, raw and resolved members. Name, size, title and
        ''' version are then set from objectDict and missing standard keys are added. A failure in
        ''' one field is logged and that field is skipped.
        ''' </summary>
        Friend Sub LoadItem(ByVal dict As Dictionary(Of String, String), ByVal objectDict As Dictionary(Of String, Object))

            Try
                Me._status = RequestManagement.RemoteObjectStatus.Verified

                If (Me._properties Is Nothing) Then
                    Me._properties = New System.Collections.Hashtable()
                End If

                If (Me._listItemProperties Is Nothing) Then
                    Me._listItemProperties = (New System.Collections.Hashtable)
                End If

                For Each entry As KeyValuePair(Of String, String) In dict
                    Try
                        ' A Nothing value is stored as '' in both tables.
                        If Not (entry.Value Is Nothing) Then
                            Dim field As SPField = Me.ContainingList.Fields.Item(entry.Key)
                            Dim value As String = String.Empty
                            value = entry.Value

                            Select Case field.Type
                                Case "User"
                                    Dim internalValue As FieldUserValue = CType(objectDict.Item(field.InternalName), FieldUserValue)
                                    value = String.Empty

                                    If (String.Equals(field.InternalName, "Author", StringComparison.InvariantCultureIgnoreCase)) Then
                                        Me._authorID = CStr(internalValue.LookupId)
                                        Me._originalCreatedBy = entry.Value
                                        Me._author = Me.ParentWeb.QueryUserName(CStr(internalValue.LookupId))
                                        value = Me._author

                                    ElseIf (String.Equals(field.InternalName, "Editor", StringComparison.InvariantCultureIgnoreCase)) Then
                                        Me._editorID = CStr(internalValue.LookupId)
                                        Me._originalModifiedBy = entry.Value
                                        Me._modifiedBy = Me.ParentWeb.QueryUserName(CStr(internalValue.LookupId))
                                        value = Me._modifiedBy
                                    Else
                                        If Not (internalValue Is Nothing) Then
                                            value = Me.ParentWeb.QueryUserName(CStr(internalValue.LookupId))
                                        End If
                                    End If

                                Case "UserMulti"
                                    Dim internalValue1 As Object = objectDict.Item(field.InternalName)
                                    value = String.Empty
                                    If Not (internalValue1 Is Nothing) Then
                                        Dim internalValue As FieldUserValue() = CType(internalValue1, FieldUserValue())
                                        For Each fieldUser As FieldUserValue In internalValue
                                            Dim userName As String = ParentWeb.QueryUserName(CStr(fieldUser.LookupId))
                                            ' Names are joined with a trailing ';', so two users
                                            ' give 'A;B;'.
                                            If (value = String.Empty) Then
                                                value = userName + ";"
                                            Else
                                                value = value + userName + ";"
                                            End If
                                        Next
                                    End If

                                Case "MultiChoice"
                                    Dim internalValue1 As Object = objectDict.Item(field.InternalName)
                                    value = String.Empty
                                    If Not (internalValue1 Is Nothing) Then
                                        Dim internalValue As String() = CType(internalValue1, String())
                                        For Each term As String In internalValue
                                            ' Terms are joined the same way: 'x' and 'y' give
                                            ' 'x;y;'.
                                            If (value = String.Empty) Then
                                                value = term + ";"
                                            Else
                                                value = value + term + ";"
                                            End If
                                        Next
                                    End If

                                Case "DateTime"
                                    ' The typed value replaces the text; a missing key yields
                                    ' Nothing and so ''. The value is parsed with the current
                                    ' culture and written back in the list locale's date format; a
                                    ' parse failure is logged and leaves the unparsed value.
                                    objectDict.TryGetValue(field.InternalName, value)
                                    Try
                                        If Not (value Is Nothing) Then
                                            Dim culture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(Me.ContainingList.Locale)
                                            Dim context As DateTime = System.DateTime.Parse(value)
                                            value = context.ToString(culture.DateTimeFormat)
                                        Else
                                            value = String.Empty
                                        End If
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "Load CSOM-Date", entry.Key, value)
                                    End Try

                                ' For these types the typed value's text replaces dict's text, and
                                ' a missing key makes it Nothing.
                                Case "Integer", "Number", "Currency", "Note", "Recurrence", "AllDayEvent", "CrossProjectLink", "WorkflowStatus"

                                    objectDict.TryGetValue(field.InternalName, value)

                            End Select
                            'capture content type name
                            If String.Equals(field.InternalName, "ContentTypeId", StringComparison.InvariantCultureIgnoreCase) Then
                                Dim contentType As SPContentType = Me.ContainingList.ContentTypes.GetContentTypeByID(entry.Value)
                                If Not (contentType Is Nothing) Then
                                    Me._properties.Add("ContentType", contentType.Name)
                                    Me._listItemProperties.Add("ContentType", contentType.Name)
                                    Me._properties.Add(entry.Key, value)
                                    Me._listItemProperties.Add(entry.Key, value)
                                End If

                            Else
                                ' Hashtable.Add throws on a duplicate key, so if dict also holds a
                                ' key named ContentType, the later Add for it fails and is logged.
                                Me._properties.Add(entry.Key, value)
                                Me._listItemProperties.Add(entry.Key, value)
                            End If
                        Else
                            _properties.Add(entry.Key, String.Empty)
                            Me._listItemProperties.Add(entry.Key, String.Empty)
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "Load CSOM", entry.Key, ex.Message)
                    End Try
                Next

                'size info
                objectDict.TryGetValue("File_x0020_Size", _fileSize)

                ' TryGetValue sets _fileSize to Nothing when the key is missing, so it is reset to
                ' ''.
                If (_fileSize Is Nothing) Then
                    _fileSize = ""
                End If

                ' The name falls back from FileLeafRef to Link_fileName to NameOrTitle, each tried
                ' only when the previous one gave Nothing.
                objectDict.TryGetValue("FileLeafRef", _name)

                If (_name Is Nothing) Then
                    objectDict.TryGetValue("Link_fileName", _name)
                End If
                If (_name Is Nothing) Then
                    objectDict.TryGetValue("NameOrTitle", _name)
                End If
                ' Dictionary.Item throws on a missing key, so without _UIVersionString, ID or
                ' FileLeafRef the rest of the load stops in the outer handler.
                Me._versionString = CStr(objectDict.Item("_UIVersionString"))
                Me._exists = True
                Me._id = CInt(objectDict.Item("ID"))

                ' Standard keys are added only when CSOM did not supply them; LinkTitle comes from
                ' Title, or '' when Title is missing.
                If Not (Me._listItemProperties.ContainsKey("LinkTitle")) Then
                    Dim linkTitle As String = ""
                    objectDict.TryGetValue("Title", linkTitle)
                    If linkTitle Is Nothing Then
                        linkTitle = ""
                    End If
                    Me._listItemProperties.Add("LinkTitle", linkTitle)
                End If

                If Not (_listItemProperties.ContainsKey("LinkFilename")) Then
                    Me._listItemProperties.Add("LinkFilename", objectDict.Item("FileLeafRef").ToString)
                End If
                If Not (Me._listItemProperties.ContainsKey("DocIcon")) Then
                    Me._listItemProperties.Add("DocIcon", _docIcon)
                End If
                If Not (Me._listItemProperties.ContainsKey("FileSizeDisplay")) Then
                    Me._listItemProperties.Add("FileSizeDisplay", _fileSize)
                End If


                If Not (_properties.ContainsKey("LinkFilename")) Then
                    _properties.Add("LinkFilename", objectDict.Item("FileLeafRef").ToString)

                End If
                If Not (Me._properties.ContainsKey("DocIcon")) Then
                    Me._properties.Add("DocIcon", _docIcon)
                End If

                ' Title preference: Title, then LinkTitle, then LinkTitleNoMenu, and the first
                ' non-empty one wins; otherwise _title keeps its earlier value.
                If (Me._properties.ContainsKey("Title") AndAlso Not String.IsNullOrEmpty(CStr(Me._properties.Item("Title")))) Then
                    Me._title = CStr(Me._properties.Item("Title"))
                ElseIf (Me._properties.ContainsKey("LinkTitle") AndAlso Not String.IsNullOrEmpty(CStr(Me._properties.Item("LinkTitle")))) Then
                    Me._title = CStr(Me._properties.Item("LinkTitle"))
                ElseIf (Me._properties.ContainsKey("LinkTitleNoMenu") AndAlso Not String.IsNullOrEmpty(CStr(Me._properties.Item("LinkTitleNoMenu")))) Then
                    Me._title = CStr(Me._properties.Item("LinkTitleNoMenu"))
                End If

                'Url may contain the display text
                If (Me.ContainingList.ServerTemplate = 103) Then
                    Dim urlValue As New FieldUrlValue
                    objectDict.TryGetValue("URL", urlValue)
                    If Not (urlValue Is Nothing) Then
                        If (String.IsNullOrEmpty(urlValue.Description)) Then
                            Me._title = urlValue.Url
                        Else
                            Me._title = urlValue.Description
                        End If
                    End If
                End If
                ' vti_filesize is added only for a non-empty size, and VerifyStatus copies it
                ' back; vti_sourcecontrolversion carries the UI version.
                If Not (Me._properties.ContainsKey("vti_filesize")) AndAlso _fileSize <> String.Empty Then
                    Me._properties.Add("vti_filesize", Me._fileSize)
                End If

                If Not (Me._properties.ContainsKey("vti_sourcecontrolversion")) Then
                    Me._properties.Add("vti_sourcecontrolversion", Me._versionString)
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "Load - Outer", ex.Message)
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Rebinds this object to another server-relative URL. The name becomes the last path
        ''' segment ('/s/Lists/A/n.txt' gives 'n.txt'), every cache is dropped, the status is reset
        ''' and the properties are fetched again for the new URL. A value that is empty or lacks a
        ''' leading '/' is refused with False.
        ''' </summary>
        Public Function DoUnsafeAssociateByItemUrl(newItemUrl As String) As Boolean
            Dim returnValue As Boolean = True

            Try
                If Not String.IsNullOrEmpty(newItemUrl) AndAlso newItemUrl.StartsWith("/") Then
                    Me._url = newItemUrl
                    Me._name = newItemUrl.Substring(newItemUrl.LastIndexOf("/") + 1)

                    If Me._listItemProperties IsNot Nothing Then
                        Me._listItemProperties.Clear()
                        Me._listItemProperties = Nothing
                    End If

                    If Me._properties IsNot Nothing Then
                        Me._properties.Clear()
                        Me._properties = Nothing
                    End If

                    If Me._versions IsNot Nothing Then
                        Me._versions.Dispose()
                        Me._versions = Nothing
                    End If

                    ' ResetStatus runs before ResetAttachmentStatus so that the latter's read of
                    ' ListItemProperties fetches for the new URL instead of returning the cleared
                    ' table.
                    Me.ResetStatus()
                    Me.ResetAttachmentStatus()
                    Me._parentFolder = Nothing

                    Me._itemNode = Nothing

                    Me.FetchListItemProperties()
                Else
                    returnValue = False
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "DoUnsafeAssociateByItemUrl", "The item has already been associated with an URL")
                End If
            Catch ex As Exception
                returnValue = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "DoUnsafeAssociateByItemUrl", ex.Message)
            End Try

            Return returnValue
        End Function
#Region " Dispose "


        ''' <summary>
        ''' Clears the caches and drops the references to list, folder and XML row, so members that
        ''' reach ParentWeb cannot be used afterwards. Later calls do nothing more. _metadata is
        ''' left as it is.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not (Me._disposed) Then
                If (disposing) Then
                    If Not (Me._listItemProperties Is Nothing) Then
                        Me._listItemProperties.Clear()
                        Me._listItemProperties = Nothing
                    End If
                    If Not (Me._properties Is Nothing) Then
                        Me._properties.Clear()
                        Me._properties = Nothing
                    End If
                    If Not (Me._versions Is Nothing) Then
                        Me._versions.Dispose()
                        Me._versions = Nothing
                    End If
                    Me._list = Nothing
                    Me._parentFolder = Nothing
                    Me._itemNode = Nothing
                End If
            End If

            Me._disposed = True
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

#Region " IRemoteStatus "

        ''' <summary>
        ''' Makes the next Properties and ListItemProperties reads fetch again, makes
        ''' VerifyStatusCSOM query again and makes TimeVerified report MinValue. Cached values such
        ''' as Author or TimeCreated are kept.
        ''' </summary>
        Public Sub ResetStatus() Implements RequestManagement.IRemoteStatus.ResetStatus

            Me._status = RequestManagement.RemoteObjectStatus.NotVerified
            Me._listItemPropertiesLoaded = False

        End Sub

        Public ReadOnly Property TimeVerified() As DateTime Implements RequestManagement.IRemoteStatus.TimeVerified
            Get
                If _status = RequestManagement.RemoteObjectStatus.NotVerified Then
                    Return DateTime.MinValue
                End If

                Return Me._timeVerified
            End Get
        End Property

        ''' <summary>
        ''' On 2003, existence follows from loaded properties and a non-zero ID; otherwise _exists
        ''' is left as it was. On other families, reading Properties may fetch; unless that fetch
        ''' set Error, the item exists, and size and version come from vti_filesize and
        ''' vti_sourcecontrolversion, with version '-1' when the size is present but the version is
        ''' not.
        ''' </summary>
        Public Sub VerifyStatus() Implements RequestManagement.IRemoteStatus.VerifyStatus

            If Me.ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then

                ' Remote Site...2003 Site - Verify the source only when asked. 
                ' Otherwise, assume SharePoint 2003 object is always available. 
                If Not Me.ListItemProperties Is Nothing AndAlso Me.ID <> 0 Then
                    Me._exists = True
                End If

            Else

                ' Remote Site...2007 Site - Verify the source only when asked. 
                ' Otherwise, assume SharePoint 2007 object is always available. 
                If Not Me.Properties Is Nothing AndAlso _status <> RequestManagement.RemoteObjectStatus.[Error] Then

                    Me._exists = True
                    If Me._properties.ContainsKey("vti_filesize") Then
                        Me._fileSize = CStr(Me._properties("vti_filesize"))

                        If Me._properties.ContainsKey("vti_sourcecontrolversion") Then
                            Me._versionString = CStr(Me._properties("vti_sourcecontrolversion"))
                        Else
                            Me._versionString = "-1"
                        End If
                    End If
                Else
                    Me._exists = False
                End If

            End If

        End Sub

        ''' <summary>
        ''' The status is marked Verified before the query, so a completed check is not repeated until
        ''' ResetStatus. A server error counts as a missing item and clears the file size. Any other
        ''' exception leaves the status unverified and is passed on to the caller.
        ''' </summary>
        Public Sub VerifyStatusCSOM()
            ' Remote Site...2010 Site.

            If Me._status <> RequestManagement.RemoteObjectStatus.Verified Then
                Me._status = RequestManagement.RemoteObjectStatus.Verified
                ' A new client context is created for each check and disposed in the Finally; the
                ' web and list are loaded in one round trip and the item by ID in a second.
                Dim context As Microsoft.SharePoint.Client.ClientContext = Me.ParentWeb.RequestManager.CreateClientContext(Me.ParentWeb.Url)

                Try
                    Dim web As Microsoft.SharePoint.Client.Web = context.Web
                    Dim list As Microsoft.SharePoint.Client.List = web.Lists.GetById(Me.ContainingList.ID)
                    Dim item As Microsoft.SharePoint.Client.ListItem

                    context.Load(web)
                    context.Load(list)
                    context.ExecuteQuery()

                    item = list.GetItemById(Me.ID)
                    context.Load(item)
                    context.ExecuteQuery()
                    Me._exists = True

                Catch ex As Microsoft.SharePoint.Client.ServerException
                    Me._exists = False
                    Me._fileSize = ""

                Catch ex As Exception
                    Me._status = RequestManagement.RemoteObjectStatus.NotVerified
                    Throw

                Finally
                    If Not context Is Nothing Then
                        DirectCast(context, IDisposable).Dispose()
                    End If
                End Try

            End If

        End Sub

#End Region

        ''' <summary>
        ''' Empties the staged values and the date kinds together so a stale kind is not applied to
        ''' a later value for the same column.
        ''' </summary>
        Public Sub ClearMetadata()

            If Me._metadata IsNot Nothing Then
                Me._metadata.Clear()
                Me._dateTimeKinds.Clear()
            Else
                Me._metadata = New NameValueCollection
                Me._dateTimeKinds = New Dictionary(Of String, DateTimeKind)
            End If
        End Sub

        ''' <summary>
        ''' Reads the ID again from the loaded properties when the item exists, then drops the
        ''' attachment collection so Attachments builds it again. VB's And evaluates both sides, so
        ''' Exists is checked even when no properties are loaded.
        ''' </summary>
        Public Sub ResetAttachmentStatus()
            If (Not (Me.ListItemProperties() Is Nothing) And Me.Exists) Then
                Me._id = CInt(Me.ListItemProperties().Item("ID").ToString())
            End If

            Me._attachments = Nothing

        End Sub

        ''' <summary>
        ''' Removes the list's server-relative URL, ignoring case, and one leading '/':
        ''' '/s/Lists/A/x.txt' with list '/s/Lists/A' gives 'x.txt'. A path outside the list only
        ''' loses its leading '/'.
        ''' </summary>
        Private Function GetListRelativePath(ByVal fileRef As String) As String

            Dim filePath As String = fileRef
            If (fileRef.StartsWith(Me.ContainingList.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase)) Then
                filePath = fileRef.Substring(_list.ServerRelativeUrl.Length)
            End If

            ' Strip off leading "/"
            If filePath.StartsWith("/") Then
                filePath = filePath.Substring(1)
            End If

            Return filePath

        End Function

        ''' <summary>
        ''' Maps approval text to a numeric code: Approved 0, Rejected and Denied 1, Pending 2,
        ''' Draft 3 and Scheduled 4. Any other text falls back to 2, the same as Pending.
        ''' </summary>
        Private Function GetApprovalStatusCode(ByVal status As String) As Integer
            Select Case (status)
                Case "Approved"
                    Return 0
                Case "Rejected"
                    Return 1
                Case "Denied"
                    Return 1
                Case "Pending"
                    Return 2
                Case "Draft"
                    Return 3
                Case "Scheduled"
                    Return 4
                Case Else
                    Return 2
            End Select
        End Function

#End Region

    End Class

End Namespace
