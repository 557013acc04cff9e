' Models one folder of a SharePoint list as a remote object that loads its metadata lazily, lists
' its child folders and files, and creates, updates, renames or deletes itself on the server. Most
' remote operations branch on the web's version family: older servers go through the SOAP list
' services and XML rows, while SharePoint2010 and later go through the client object model (CSOM)
' and column dictionaries. Metadata enters through Load (an XML row), LoadCSOM (column
' dictionaries), LoadProperties or LoadPropertiesCSOM, which feed the shared _ItemProperties and
' _Properties tables and the status fields that the lazy getters test. Values to write are staged
' in propertiesDict by the SetMetadata methods and sent by UpdateMetadata, CreateFolder or
' CreateDocumentSet. Child collection passes this object, or the nested
' ListItemPropertiesCollector, to the request manager, which reports each returned row back
' through OnCollect.
Imports System.Collections.Specialized
Imports System.Text
Imports System.Web
Imports System.Web.Services.Protocols
Imports System.Xml
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting
    ''' <summary>
    ''' Represents a folder in a SharePoint list.
    ''' </summary>
    Public Class SPFolder
        Implements IListItemCollectRequest, IRemoteStatus, IRemoteObject, IDisposable

        Private _List As SPList
        ''' <summary>
        ''' Supplied by a constructor or built lazily by the ParentFolder getter; Dispose drops it.
        ''' </summary>
        Private _ParentFolder As SPFolder
        Private _View As SPView
        ''' <summary>
        ''' Zero until a load sets it; LoadCSOM and LoadPropertiesCSOM derive _exists from _ID &gt;
        ''' 0, and UpdateMetadata, Delete, Rename and GetAssociatedPermission send it as the item
        ''' ID.
        ''' </summary>
        Private _ID As Integer = 0
        ''' <summary>
        ''' Nothing means not yet collected. SubFolders and Files create both collections together
        ''' before sending the collect request, and OnCollect appends to them.
        ''' </summary>
        Private _SubFolders As SPFolderCollection = Nothing
        Private _Files As SPFileCollection = Nothing
        ''' <summary>
        ''' Built once, on the first AssociatedItem read, for any folder other than the list root.
        ''' </summary>
        Private _associatedItem As SPListItem = Nothing
        ''' <summary>
        ''' Set after the one-time fetch in ListItemProperties, or by Load; ResetStatus and Dispose
        ''' clear it so the next read fetches again.
        ''' </summary>
        Private _isItemPropertiesLoaded As Boolean = False

        ''' <summary>
        ''' List item properties of the folder
        ''' </summary>
        Private _ItemProperties As Hashtable = Nothing

        ''' <summary>
        ''' Contains the internal names and values of the site columns.
        ''' </summary>
        Private _Properties As Hashtable = Nothing

        ''' <summary>
        ''' Staged metadata values keyed by internal column name (or, before SharePoint2010, by the
        ''' RPC name). The SetMetadata methods and PromoteFolderAsDocumentSet fill it, ClearMetadata
        ''' empties it, and UpdateMetadata, CreateFolder and CreateDocumentSet send it. It stays
        ''' Nothing until a constructor, ClearMetadata or SetMetadataValue creates it.
        ''' </summary>
        Private propertiesDict As NameValueCollection

        ''' <summary>
        ''' MinValue marks a date that has not been parsed yet; the date getters try again on each
        ''' read while the value stays MinValue.
        ''' </summary>
        Private _CreatedDate As DateTime = DateTime.MinValue
        Private _ModifiedDate As DateTime = DateTime.MinValue
        Private _Author As String = String.Empty
        Private _ModifiedBy As String = String.Empty
        ''' <summary>
        ''' Author and editor lookup IDs kept as text; "-1" until Load or LoadCSOM extracts them.
        ''' </summary>
        Private _authorID As String = "-1"
        Private _ModifiedByID As String = "-1"
        Private _ContentTypeName As String = Nothing
        Private _ContentType As SPContentType = Nothing
        ''' <summary>
        ''' Only CreateFolder(String) and CreateDocumentSet assign it; ContentType reads it on
        ''' SharePoint2010 and later.
        ''' </summary>
        Private _contentTypeID As String = String.Empty
        Private _ApprovalStatus As String = Nothing
        Private _ApproverComments As String = Nothing
        Private _discussionLastUpdated As DateTime = DateTime.MinValue
        Private _DateParsingMask As String = ""
        ''' <summary>
        ''' NotVerified until a load succeeds. While it is NotVerified, Properties reloads on each
        ''' read and TimeVerified reports MinValue. Load failures set Error, which makes
        ''' VerifyStatus report the folder as missing.
        ''' </summary>
        Private _statusValue As RemoteObjectStatus = RemoteObjectStatus.NotVerified
        ''' <summary>
        ''' Set by the loaders, CreateFolder and Delete; on older servers the Exists getter
        ''' recomputes it through VerifyStatus before returning it.
        ''' </summary>
        Private _exists As Boolean = False

        ''' <summary>
        ''' Per-column DateTimeKind recorded by SetDateTimeList and handed to the CSOM CreateFolder
        ''' and CreateDocumentSet calls.
        ''' </summary>
        Friend createColumnItems As New Dictionary(Of String, DateTimeKind)
        ''' <summary>
        ''' Reference values set through SetReferenceValue, kept apart from the staged metadata in
        ''' propertiesDict.
        ''' </summary>
        Friend referenceProperty As NameValueCollection
        ''' <summary>
        ''' Raw column dictionaries from the third constructor, kept so AssociatedItem can build an
        ''' SPListItem from the same data on SharePoint2010 and later.
        ''' </summary>
        Private _columnTextValues As Dictionary(Of String, String)
        Private _columnValues As Dictionary(Of String, Object)

        ''' <summary>
        ''' Author and editor text as received. LoadCSOM records them before it swaps in resolved
        ''' user names; the XML paths hand them to SPUtility.LoadProperties.
        ''' </summary>
        Private _originalOwner As String = String.Empty
        Private _originalEditor As String = String.Empty

        ''' <summary>
        ''' May hold a server-relative URL or one relative to the list; FolderUrl adds the list URL
        ''' prefix when it is missing.
        ''' </summary>
        Private _FolderUrl As String

        ''' <summary>
        ''' Represents the folder name
        ''' </summary>
        Private _Name As String

        ''' <summary>
        ''' The XML row last passed to Load; exposed as FolderXMLNode and used by AssociatedItem on
        ''' older servers.
        ''' </summary>
        Private resultNode As XmlElement
        ''' <summary>
        ''' Reported to the request manager through CollectResultType; both collection getters set
        ''' it to RawXml before sending.
        ''' </summary>
        Private _requestResultType As RequestResultType = RequestResultType.RawXml
        Private isDisposed As Boolean = False
        ''' <summary>
        ''' Returns the time that this object was verified by the framework
        ''' </summary>
        Private _verifiedTime As Date = DateTime.Now

        ''' <summary>
        ''' Builds a folder from an XML row returned by the SOAP services. Init blanks the URL and
        ''' name first, so Load's attribute fallbacks start from empty strings. propertiesDict is
        ''' created before Load, so a later SetMetadataValue call finds it set and does not run
        ''' LoadProperties.
        ''' </summary>
        Friend Sub New(ByVal resultNode As XmlElement, ByVal parentFolder As SPFolder, ByVal theList As SPList)
            Init()
            _ParentFolder = parentFolder
            _List = theList
            propertiesDict = New NameValueCollection
            Load(resultNode)
        End Sub

        ''' <summary>
        ''' Builds a folder from a name and a URL, then loads its metadata from the server right
        ''' away. A missing leading slash is added, so "Docs/A/B" becomes "/Docs/A/B", and when a
        ''' parent is given the name becomes "B". Without a parent, the name is strName, or the list
        ''' title when strName is empty.
        ''' </summary>
        Friend Sub New(ByVal strName As String, ByVal folderUrl As String, ByVal parentFolder As SPFolder, ByVal theList As SPList)
            If Not folderUrl.StartsWith("/") Then
                folderUrl = "/" & folderUrl
            End If
            _FolderUrl = folderUrl

            _ParentFolder = parentFolder
            _List = theList
            _ItemProperties = New Hashtable
            _Properties = New Hashtable

            If parentFolder Is Nothing Then
                If String.IsNullOrEmpty(strName) Then
                    _Name = theList.Title
                Else
                    _Name = strName
                End If
            Else
                _Name = folderUrl.Substring(folderUrl.LastIndexOf("/") + 1)
            End If

            propertiesDict = New NameValueCollection
            ' Older servers load through the SOAP GetListItem call and SharePoint2010 and later
            ' through CSOM. Both paths need _List to be set first, because ParentWeb reads it.
            If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
                LoadProperties()
            Else
                LoadPropertiesCSOM()
            End If
        End Sub

        ''' <summary>
        ''' Builds a folder from the column dictionaries of a CSOM collect result. Without a parent,
        ''' the folder is taken as the list root: its name is the list title and it is marked as
        ''' existing before LoadCSOM runs.
        ''' </summary>
        Friend Sub New(ByVal strName As String, ByVal folderUrl As String, ByVal itemProps As Dictionary(Of String, String), _
                       ByVal createColumnValues As Dictionary(Of String, Object), ByVal parentFolder As SPFolder, ByVal theList As SPList)
            If Not folderUrl.StartsWith("/") Then
                folderUrl = "/" & folderUrl
            End If
            _FolderUrl = folderUrl

            _ParentFolder = parentFolder
            _List = theList
            If parentFolder Is Nothing Then
                _Name = theList.Title
                _exists = True
            Else
                _Name = folderUrl.Substring(folderUrl.LastIndexOf("/") + 1)
                ' Only non-root folders get a staging collection here; for the root it stays
                ' Nothing until SetMetadataValue, SetMetadataValueIfUnavail or ClearMetadata
                ' creates it.
                propertiesDict = New NameValueCollection
            End If

            ' LoadCSOM may overwrite _Name with the FileLeafRef, LinkFilename or NameOrTitle
            ' value, and it sets _ID and _exists from the columns. The dictionaries are kept
            ' afterwards for AssociatedItem.
            LoadCSOM(itemProps, createColumnValues)
            _columnTextValues = itemProps
            _columnValues = createColumnValues
        End Sub

        ''' <summary>
        ''' Returns the name of the folder
        ''' </summary>
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property

        ''' <summary>
        ''' Returns the identifier of the folder in the containing list
        ''' </summary>
        Public ReadOnly Property ID() As Integer
            Get
                Return _ID
            End Get
        End Property

        ''' <summary>
        ''' Returns the parent folder of the current instance
        ''' </summary>
        Public ReadOnly Property ParentFolder() As SPFolder
            Get
                ' A folder made without a parent gets one lazily. The URL from
                ' HttpRequestManager.GetRelativeTreeLocation is passed with no parent and an empty
                ' name, so the second constructor names the parent after the list title and loads
                ' its metadata from the server during this first read.
                If _ParentFolder Is Nothing Then
                    Dim tmpUrl As String = HttpRequestManager.GetRelativeTreeLocation(FolderUrl)
                    _ParentFolder = New SPFolder(String.Empty, tmpUrl, Nothing, ContainingList)
                End If
                Return _ParentFolder
            End Get
        End Property

        ''' <summary>
        ''' Returns the displayed folder name
        ''' </summary>
        Public ReadOnly Property Title() As String
            Get
                Return _Name
            End Get
        End Property

        ''' <summary>
        ''' Returns the server relative URL of the current instance.
        ''' </summary>
        Public ReadOnly Property FolderUrl() As String
            Get
                ' The prefix test ignores case. With list URL "/sites/a/Docs", a stored "/A" gives
                ' "/sites/a/Docs/A", while a stored "/sites/a/Docs/A" is returned unchanged.
                If _FolderUrl.StartsWith(ContainingList.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                    Return _FolderUrl
                Else
                    Return ContainingList.ServerRelativeUrl & _FolderUrl
                End If
            End Get
        End Property

        ''' <summary>
        ''' Determines the existence of the folder
        ''' </summary>
        Public ReadOnly Property Exists() As Boolean
            Get
                ' On older servers each read recomputes existence through VerifyStatus, which may
                ' load properties. On SharePoint2010 and later, the value last set by the loaders
                ' or the create and delete methods is returned as is.
                If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
                    Me.VerifyStatus()
                End If
                Return _exists
            End Get
        End Property

        ''' <summary>
        ''' Represents the underlying list item of the folder
        ''' </summary>
        Public ReadOnly Property AssociatedItem() As SPListItem
            Get
                ' The list root has no underlying item, so Nothing is returned when the folder's
                ' absolute URL equals the list's, ignoring case.
                If Not String.Equals(AbsoluteUrl, ContainingList.AbsoluteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                    ' And evaluates both sides. ListItemProperties is therefore read even when the
                    ' item is already cached, and on older servers that read may trigger the
                    ' one-time fetch.
                    If _associatedItem Is Nothing And ListItemProperties IsNot Nothing Then
                        If ContainingList.ParentWeb.Version.Family < SPVersionFamily.SharePoint2010 Then
                            _associatedItem = New SPListItem(resultNode, Nothing, ContainingList)
                        Else
                            ' On newer servers the item is built from the column dictionaries kept
                            ' by the third constructor; for folders built by other constructors
                            ' these are Nothing.
                            _associatedItem = New SPListItem(Me.Name, FolderUrl, _ID, _columnTextValues, _columnValues, ParentFolder, ContainingList)
                        End If
                    End If
                End If
                Return _associatedItem
            End Get
        End Property

        ''' <summary>
        ''' Represents the SPFolderCollection of the folder
        ''' </summary>
        Public ReadOnly Property SubFolders() As SPFolderCollection
            Get
                Try
                    ' Both collections are created together, so whichever of SubFolders or Files
                    ' runs first sends the only request. A later read of the other getter finds
                    ' its collection already set and sends nothing.
                    If _SubFolders Is Nothing Then
                        _SubFolders = New SPFolderCollection(Me)
                        _Files = New SPFileCollection(Me)

                        ' Set the request type
                        _requestResultType = RequestResultType.RawXml

                        ' SharePoint2010 and later request only folders through CSOM. Older
                        ' servers request every item as XML, and OnCollect sorts the rows into
                        ' folders and files.
                        If ParentWeb.Version.Family > SPVersionFamily.SharePoint2007 Then
                            ParentWeb.RequestManager.SendRequest(RequestType.CollectFolderCSOM, Me, False, "")
                        Else
                            ParentWeb.RequestManager.SendRequest(RequestType.CollectListItemWithXmlResult, Me, False, "")
                        End If
                    End If
                Catch ex As Exception
                    ' Errors are only logged; whatever _SubFolders holds is returned, which is
                    ' Nothing if creating the collection failed.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "SubFolders", ex.Message)
                End Try
                Return _SubFolders
            End Get
        End Property

        ''' <summary>
        ''' Represents the SPFileCollection of the instance
        ''' </summary>
        Public ReadOnly Property Files() As SPFileCollection
            Get
                ' Works like SubFolders, but without a Try block, so request errors reach the
                ' caller. On SharePoint2010 and later only files are requested.
                If _Files Is Nothing Then
                    _SubFolders = New SPFolderCollection(Me)
                    _Files = New SPFileCollection(Me)

                    ' Set the request type
                    _requestResultType = RequestResultType.RawXml

                    If ParentWeb.Version.Family > SPVersionFamily.SharePoint2007 Then
                        ParentWeb.RequestManager.SendRequest(RequestType.CollectFileCSOM, Me, False, "")
                    Else
                        ParentWeb.RequestManager.SendRequest(RequestType.CollectListItemWithXmlResult, Me, False, "")
                    End If
                End If
                Return _Files
            End Get
        End Property

        ''' <summary>
        ''' Returns the absolute URL of the folder
        ''' </summary>
        Public ReadOnly Property AbsoluteUrl() As String
            Get
                ' Normalizes the stored URL in place so it can be appended directly to the web
                ' URL.
                If Not _FolderUrl.StartsWith("/") Then
                    _FolderUrl = "/" & _FolderUrl
                End If

                Dim strWebUrl As String = ParentWeb.Url
                Dim strListUrl As String = Me.ContainingList.ServerRelativeUrl

                ' When the web URL already ends with the list URL, that tail is cut before the
                ' folder URL is appended, so the list segment is not doubled. For example, web URL
                ' "W/Docs", list URL "/Docs" and folder "/Docs/A" give "W/Docs/A". Otherwise the
                ' result is the web URL followed by the folder URL.
                If strWebUrl.EndsWith(strListUrl, True, System.Globalization.CultureInfo.InvariantCulture) Then
                    Return strWebUrl.Remove(strWebUrl.LastIndexOf(strListUrl, StringComparison.InvariantCultureIgnoreCase)) & _FolderUrl
                Else
                    Return strWebUrl & _FolderUrl
                End If
            End Get
        End Property

        ''' <summary>
        ''' Contains the properties mapped to system columns
        ''' </summary>
        Public ReadOnly Property Properties() As Hashtable
            Get
                ' A new table is made and filled whenever the status is NotVerified, so after
                ' ResetStatus or Delete the next read goes to the server again. LoadPropertiesCSOM
                ' leaves the status untouched on success, so on newer servers the status stays
                ' NotVerified unless another load has set it.
                If _Properties Is Nothing Or _statusValue = RemoteObjectStatus.NotVerified Then
                    _Properties = New Hashtable
                    If ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
                        LoadPropertiesCSOM()
                    Else
                        LoadProperties()
                    End If
                End If
                Return _Properties
            End Get
        End Property

        ''' <summary>
        ''' Returns the item properties specific to the underlying list item containing information related to the values stored in the column
        ''' </summary>
        Public ReadOnly Property ListItemProperties() As Hashtable
            Get
                ' Although this would internally invoke a network call, this is being done
                ' since majority of API Users are not aware that Folder metadata is available
                ' under ListItemProperties and not Properties
                If ParentWeb.Version.Family < SPVersionFamily.SharePoint2010 Then
                    ' Older servers fetch the folder's row once through
                    ' ListItemPropertiesCollector. The list root is skipped, but the flag is still
                    ' set so the check is not repeated. Newer servers return whatever LoadCSOM or
                    ' LoadPropertiesCSOM stored, with no fetch.
                    If Not _isItemPropertiesLoaded Then
                        If Not String.Equals(RelativeUrl, _List.OriginalServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                            FetchListItemProperties()
                        End If
                        _isItemPropertiesLoaded = True
                    End If
                End If
                Return _ItemProperties
            End Get
        End Property

        ''' <summary>
        ''' Returns the date and time when the current instance was created
        ''' </summary>
        Public ReadOnly Property TimeCreated() As DateTime
            Get
                If _CreatedDate = DateTime.MinValue Then
                    Dim hashP As Hashtable = Nothing
                    Try
                        hashP = ListItemProperties
                        If Not hashP Is Nothing Then
                            ' SharePoint2003 rows carry an invariant-format date that is read as
                            ' UTC; other versions parse "Created" with the list's locale. A failed
                            ' TryParse leaves MinValue, so the next read tries again.
                            If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 AndAlso hashP.ContainsKey("Created_x0020_Date") Then
                                DateTime.TryParse(CStr(hashP("Created_x0020_Date")), System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AssumeUniversal Or System.Globalization.DateTimeStyles.AdjustToUniversal, _CreatedDate)

                            ElseIf hashP.ContainsKey("Created") Then
                                Dim cultureInfo As New System.Globalization.CultureInfo(Me.ContainingList.Locale, False)
                                DateTime.TryParse(CStr(hashP.Item("Created")), cultureInfo, System.Globalization.DateTimeStyles.None, _CreatedDate)
                            End If
                        End If
                    Catch ex As Exception
                        ' Any exception caches the current UTC time, which stops further retries
                        ' for this instance.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "TimeCreated", ex.Message)
                        _CreatedDate = DateTime.UtcNow
                    Finally
                        hashP = Nothing
                    End Try
                End If

                Return _CreatedDate
            End Get
        End Property

        ''' <summary>
        ''' Returns the date and time when the current instance was modified
        ''' </summary>
        Public ReadOnly Property TimeModified() As DateTime
            Get
                If _ModifiedDate = DateTime.MinValue Then
                    Dim hashP As Hashtable = Nothing
                    Try
                        hashP = ListItemProperties
                        If Not hashP Is Nothing Then
                            ' Same scheme as TimeCreated, reading Last_x0020_Modified on
                            ' SharePoint2003 and Modified otherwise; an exception caches the
                            ' current UTC time.
                            If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 AndAlso hashP.ContainsKey("Last_x0020_Modified") Then
                                DateTime.TryParse(CStr(hashP("Last_x0020_Modified")), System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AssumeUniversal Or System.Globalization.DateTimeStyles.AdjustToUniversal, _ModifiedDate)

                            ElseIf hashP.ContainsKey("Modified") Then
                                Dim cultureInfo As New System.Globalization.CultureInfo(Me.ContainingList.Locale, False)
                                DateTime.TryParse(CStr(hashP.Item("Modified")), cultureInfo, System.Globalization.DateTimeStyles.None, _ModifiedDate)
                            End If
                        End If

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "TimeModified", ex.Message)
                        _ModifiedDate = DateTime.UtcNow
                    Finally
                        hashP = Nothing
                    End Try
                End If
                Return _ModifiedDate
            End Get
        End Property

        ''' <summary>
        ''' Returns the author associated with the current instance
        ''' </summary>
        Public ReadOnly Property Author() As String
            Get
                Dim hashP As Hashtable = Nothing
                If _Author = String.Empty Then
                    Try
                        hashP = ListItemProperties
                        If hashP IsNot Nothing AndAlso hashP.ContainsKey("Author") Then
                            _Author = hashP("Author").ToString
                            ' A value without a backslash is resolved through QueryUserName with
                            ' DisplayName. The cache test is for an empty string, so an empty
                            ' result is looked up again on every read.
                            If Not _Author.Contains("\") Then
                                _Author = ParentWeb.QueryUserName(_Author, UserNameQueryType.DisplayName)
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "Author", ex.Message)
                        _Author = ""
                    Finally
                        hashP = Nothing
                    End Try
                End If
                Return _Author
            End Get
        End Property

        ''' <summary>
        ''' Returns the last modified by user for this folder
        ''' </summary>
        Public ReadOnly Property ModifiedBy() As String
            Get
                Dim hashP As Hashtable = Nothing
                If _ModifiedBy = String.Empty Then
                    Try
                        hashP = ListItemProperties
                        ' Same steps as Author, reading the Editor column and resolving it the
                        ' same way.
                        If hashP IsNot Nothing AndAlso hashP.ContainsKey("Editor") Then
                            _ModifiedBy = hashP("Editor").ToString
                            If Not _ModifiedBy.Contains("\") Then
                                _ModifiedBy = ParentWeb.QueryUserName(_ModifiedBy, UserNameQueryType.DisplayName)
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "ModifiedBy", ex.Message)
                        _ModifiedBy = ""
                    Finally
                        hashP = Nothing
                    End Try
                End If
                Return _ModifiedBy
            End Get
        End Property

        ''' <summary>
        ''' Returns the user ID of the author of the current instance.
        ''' </summary>
        Public ReadOnly Property AuthorID() As String
            Get
                Return _authorID
            End Get
        End Property

        ''' <summary>
        ''' Returns the modified by user ID of current instance
        ''' </summary>
        Public ReadOnly Property EditorID() As String
            Get
                Return _ModifiedByID
            End Get
        End Property

        ''' <summary>
        ''' Returns the content type name of the item
        ''' </summary>
        Public ReadOnly Property ContentTypeName() As String
            Get
                Dim hashP As Hashtable = Nothing
                If _ContentTypeName Is Nothing Then
                    Try
                        hashP = ListItemProperties
                        ' Stays Nothing when the column is missing, so the lookup repeats on the
                        ' next read; an exception caches an empty string instead.
                        If hashP IsNot Nothing AndAlso hashP.ContainsKey("ContentType") Then
                            _ContentTypeName = hashP("ContentType").ToString
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "ContentTypeName", ex.Message)
                        _ContentTypeName = ""
                    Finally
                        hashP = Nothing
                    End Try
                End If
                Return _ContentTypeName
            End Get
        End Property

        ''' <summary>
        ''' Provides access to the SharePoint content type object of the underlying list item
        ''' </summary>
        Public ReadOnly Property ContentType() As SPContentType
            Get
                Dim hashP As Hashtable = Nothing
                If _ContentType Is Nothing Then
                    Try
                        ' On SharePoint2010 and later the ID comes from _contentTypeID, which only
                        ' CreateFolder(String) and CreateDocumentSet assign. Older servers read
                        ' ContentTypeId from the item properties.
                        If ParentWeb.RequestManager.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                            _ContentType = _List.ContentTypes.GetContentTypeByID(_contentTypeID)
                        Else
                            hashP = ListItemProperties
                            If hashP IsNot Nothing AndAlso hashP.ContainsKey("ContentTypeId") Then
                                Dim contentTypeId As String = hashP("ContentTypeId").ToString
                                _ContentType = _List.ContentTypes.GetContentTypeByID(contentTypeId)
                            End If
                        End If
                    Catch ex As Exception
                        _ContentType = Nothing
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "ContentType", ex.Message)
                    Finally
                        hashP = Nothing
                    End Try
                End If
                Return _ContentType
            End Get
        End Property

        ''' <summary>
        ''' Returns the current approval status of the item
        ''' </summary>
        Public ReadOnly Property ApprovalStatus() As String
            Get
                Dim hashP As Hashtable = Nothing
                If _ApprovalStatus Is Nothing Then
                    Try
                        hashP = ListItemProperties
                        ' The _ModerationStatus value is cached as text; a missing column leaves
                        ' Nothing, and the next read looks again.
                        If hashP IsNot Nothing AndAlso hashP.ContainsKey("_ModerationStatus") Then
                            _ApprovalStatus = hashP.Item("_ModerationStatus").ToString
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "ApprovalStatus", ex.Message)
                        _ApprovalStatus = ""
                    Finally
                        hashP = Nothing
                    End Try
                End If
                Return _ApprovalStatus
            End Get
        End Property

        ''' <summary>
        ''' Returns the approver comments for the current item
        ''' </summary>
        Public ReadOnly Property ApproverComments() As String
            Get
                Dim hashP As Hashtable = Nothing
                If _ApproverComments Is Nothing Then
                    Try
                        hashP = ListItemProperties
                        If hashP IsNot Nothing AndAlso hashP.ContainsKey("_ModerationComments") Then
                            ' A key that is present but holds Nothing caches an empty string. A
                            ' missing key leaves Nothing, so the next read tries again.
                            If hashP.Item("_ModerationComments") IsNot Nothing Then
                                _ApproverComments = hashP.Item("_ModerationComments").ToString
                            Else
                                _ApproverComments = String.Empty
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "Approvalcomments", ex.Message)
                        _ApproverComments = ""
                    Finally
                        hashP = Nothing
                    End Try
                End If
                Return _ApproverComments
            End Get
        End Property

        ''' <summary>
        ''' Returns the last updated date and time of the underlying list item
        ''' </summary>
        Public ReadOnly Property DiscussionLastUpdated() As DateTime
            Get
                If _discussionLastUpdated = DateTime.MinValue Then
                    Dim hashP As Hashtable = Nothing
                    Try
                        hashP = ListItemProperties
                        If hashP IsNot Nothing Then
                            ' SharePoint2003 is never read here. After 2007 the value is parsed
                            ' with the current culture; on 2007 it is parsed as invariant text and
                            ' taken as UTC.
                            If ParentWeb.Version.Family >= SPVersionFamily.SharePoint2007 AndAlso hashP.ContainsKey("DiscussionLastUpdated") Then
                                If ParentWeb.Version.Family > SPVersionFamily.SharePoint2007 Then
                                    DateTime.TryParse(CStr(hashP("DiscussionLastUpdated")), _discussionLastUpdated)
                                Else
                                    DateTime.TryParse(CStr(hashP("DiscussionLastUpdated")), System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AssumeUniversal Or System.Globalization.DateTimeStyles.AdjustToUniversal, _discussionLastUpdated)
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "DiscussionLastUpdated", ex.Message)
                        _discussionLastUpdated = DateTime.UtcNow
                    Finally
                        hashP = Nothing
                    End Try
                End If

                Return _discussionLastUpdated
            End Get
        End Property

        ''' <summary>
        ''' Represents the format of date columns
        ''' </summary>
        Public Property DateParsingMask() As String
            Get
                Return _DateParsingMask
            End Get
            Set(ByVal Value As String)
                _DateParsingMask = Value
            End Set
        End Property

        ''' <summary>
        ''' Represents the original Created By of the folder.
        ''' </summary>
        Public ReadOnly Property OrginialCreatedBy() As String
            Get
                Return _originalOwner
            End Get
        End Property

        ''' <summary>
        ''' Represents the original last updated modified By of the folder.
        ''' </summary>
        Public ReadOnly Property OrginialModifiedBy() As String
            Get
                Return _originalEditor
            End Get
        End Property

        ''' <summary>
        ''' Represents the underlying XML result node from SharePoint
        ''' </summary>
        Public ReadOnly Property FolderXMLNode() As XmlElement
            Get
                Return resultNode
            End Get
        End Property

        ''' <summary>
        ''' Returns the web containing the folder
        ''' </summary>
        Public ReadOnly Property ParentWeb() As SPWeb
            Get
                ' Every server call goes through the list's web, so _List must be set before any
                ' member that uses ParentWeb runs.
                Return _List.ParentWeb
            End Get
        End Property

        ''' <summary>
        ''' Provides access to the request manager used with the current instance
        ''' </summary>
        Public ReadOnly Property RequestManager() As HttpRequestManager Implements IRemoteObject.RequestManager
            Get
                Return ParentWeb.RequestManager
            End Get
        End Property

        ''' <summary>
        ''' Represents the SPList containing the current Folder.
        ''' </summary>
        Public ReadOnly Property ContainingList() As SPList
            Get
                Return _List
            End Get
        End Property

        ''' <summary>The containing list and the parent folder under the names the migrator engine (part 018) reads them.</summary>
        Public ReadOnly Property ListObject() As SPList
            Get
                Return _List
            End Get
        End Property

        ''' <summary>
        ''' Returns ParentFolder, so reading it may create and load the parent, as that getter does.
        ''' </summary>
        Public ReadOnly Property ParentPath() As SPFolder
            Get
                Return ParentFolder
            End Get
        End Property

#Region " Methods for loading metadata from the server "

        ''' <summary>
        ''' Fetches the folder's row through SOAP GetListItem and hands it to
        ''' SPUtility.LoadProperties together with both tables and the original author and editor
        ''' fields. The list prefix and a leading slash are stripped first, so FolderUrl
        ''' "/sites/a/Docs/A/B" under list "/sites/a/Docs" is sent as "A/B".
        ''' </summary>
        Friend Sub LoadProperties()
            Dim itemUrl As String

            Try
                _verifiedTime = Date.Now

                Dim results As XmlNode = Nothing
                itemUrl = FolderUrl
                If FolderUrl.StartsWith(ContainingList.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                    itemUrl = FolderUrl.Substring(ContainingList.ServerRelativeUrl.Length)
                End If

                If itemUrl.StartsWith("/") Then itemUrl = itemUrl.Substring(1)

                ' A folder that is already verified is not queried again; ResetStatus forces a new
                ' call.
                If _statusValue <> RemoteObjectStatus.Verified Then
                    If ParentWeb.RequestManager.Soap.GetListItem(ParentWeb.Url, ContainingList.ID.ToString, itemUrl, False, results) Then
                        SPUtility.LoadProperties(CType(results, XmlElement), ContainingList, _ItemProperties, _Properties, _originalOwner, _originalEditor)
                        _statusValue = RemoteObjectStatus.Verified
                    Else
                        _statusValue = RemoteObjectStatus.Error
                    End If
                End If
                ' Drops vti_sourcecontrolversion from the staged values on each load, so
                ' UpdateMetadata does not send a value staged before this point.
                propertiesDict.Remove("vti_sourcecontrolversion")

            Catch ex As Exception
                _statusValue = RemoteObjectStatus.Error
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "LoadMetadata", ex.Message)
            End Try
        End Sub

#End Region

#Region "CSOM Additions"

        ''' <summary>
        ''' Loads existence and the ID through the client object model, addressing the folder as a
        ''' file by its server-relative URL. For the list root, only the context query runs and the
        ''' folder is marked as existing. Other folders load ListItemAllFields and its text values
        ''' in one ExecuteQuery.
        ''' </summary>
        Friend Sub LoadPropertiesCSOM()

            Try
                _verifiedTime = Date.Now

                Dim clientContext As Microsoft.SharePoint.Client.ClientContext = ParentWeb.RequestManager.CreateClientContext(ParentWeb.Url)

                Try
                    Dim serverRelativeUrl As String = CStr(IIf(FolderUrl.StartsWith("/"), FolderUrl, "/" & FolderUrl))
                    Dim clientFile As Microsoft.SharePoint.Client.File = clientContext.Web.GetFileByServerRelativeUrl(serverRelativeUrl)

                    If String.Equals(ContainingList.OriginalServerRelativeUrl, serverRelativeUrl.Trim.TrimEnd("/"c), StringComparison.InvariantCultureIgnoreCase) Then
                        clientContext.ExecuteQuery()
                        _exists = True
                    Else
                        Dim listItem As Microsoft.SharePoint.Client.ListItem = clientFile.ListItemAllFields

                        clientContext.Load(listItem)
                        clientContext.Load(listItem.FieldValuesAsText)

                        clientContext.ExecuteQuery()
                        _ID = listItem.Id
                        ' Both tables are replaced with fresh ones that hold only ID; no other
                        ' column values are copied here.
                        _ItemProperties = New Hashtable
                        _Properties = New Hashtable
                        _ItemProperties.Add("ID", _ID)
                        _Properties.Add("ID", _ID)
                        ' An ID of zero or less means no list item was found, and the folder
                        ' counts as missing.
                        _exists = _ID > 0
                    End If
                Finally
                    If clientContext IsNot Nothing Then
                        ' The context is disposed whether or not the query succeeded; errors then
                        ' reach the outer handler, which sets the status to Error.
                        clientContext.Dispose()
                    End If
                End Try

            Catch ex As Exception
                _statusValue = RemoteObjectStatus.Error
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "LoadMetadata", ex.Message, FolderUrl)
            End Try
        End Sub

        ''' <summary>
        ''' Add properties of the folder from hash tables got from CSOM
        ''' </summary>
        ''' <param name="columns"></param>
        ''' <param name="columnValues"></param>
        Friend Sub LoadCSOM(ByVal columns As Dictionary(Of String, String), ByVal columnValues As Dictionary(Of String, Object))

            ' Tables are created only when absent, so values already present are kept. A repeated
            ' key makes Add throw; that is caught per column below, and the column is skipped.
            Try
                If _Properties Is Nothing Then _Properties = New Hashtable
                If _ItemProperties Is Nothing Then _ItemProperties = New Hashtable

                ' Each column's text value is rewritten by field type, using the raw object from
                ' columnValues when the text is not enough. The field is looked up in the list's
                ' Fields by the key, and a failure on one column is logged without stopping the
                ' rest.
                For Each pair As KeyValuePair(Of String, String) In columns

                    Try
                        If Not pair.Value Is Nothing Then

                            Dim field As SPField = Me.ContainingList.Fields(pair.Key)
                            Dim strValue As String = String.Empty

                            strValue = pair.Value

                            Select Case field.Type
                                ' User columns are stored as user names resolved from the lookup
                                ' ID. Author and Editor also record the ID and the original text.
                                ' A Nothing value in those two throws on LookupId, and the column
                                ' is skipped.
                                Case "User"
                                    Dim userField As Microsoft.SharePoint.Client.FieldUserValue = CType(columnValues(field.InternalName), Microsoft.SharePoint.Client.FieldUserValue)
                                    strValue = String.Empty

                                    If String.Equals(field.InternalName, "Author", StringComparison.InvariantCultureIgnoreCase) Then
                                        Me._authorID = userField.LookupId.ToString()
                                        strValue = ParentWeb.QueryUserName(CStr(userField.LookupId))
                                        _originalOwner = pair.Value
                                    ElseIf String.Equals(field.InternalName, "Editor", StringComparison.InvariantCultureIgnoreCase) Then
                                        Me._ModifiedByID = userField.LookupId.ToString()
                                        strValue = ParentWeb.QueryUserName(CStr(userField.LookupId))
                                        _originalEditor = pair.Value
                                    ElseIf userField IsNot Nothing Then
                                        strValue = ParentWeb.QueryUserName(CStr(userField.LookupId))
                                    End If

                                ' Each resolved user name gets a trailing semicolon, so users
                                ' resolving to "A" and "B" give "A;B;". A Nothing value yields an
                                ' empty string.
                                Case "UserMulti"
                                    'The Users collection is associated with the field
                                    Dim userMulti As Object = columnValues(field.InternalName)
                                    strValue = String.Empty
                                    If userMulti IsNot Nothing Then
                                        Dim userMultiFieldValueCollection As Microsoft.SharePoint.Client.FieldUserValue() = CType(userMulti, Microsoft.SharePoint.Client.FieldUserValue())

                                        Dim userValue As String = String.Empty
                                        For Each userFieldValue As Microsoft.SharePoint.Client.FieldUserValue In userMultiFieldValueCollection
                                            userValue = ParentWeb.QueryUserName(CStr(userFieldValue.LookupId))
                                            If strValue = String.Empty Then
                                                strValue = userValue & ";"
                                            Else
                                                strValue = strValue + userValue + ";"
                                            End If
                                        Next
                                    End If

                                ' Choices are joined the same way, so "X" and "Y" give "X;Y;".
                                Case "MultiChoice"
                                    Dim multiChoice As Object = columnValues(field.InternalName)

                                    strValue = String.Empty
                                    If multiChoice IsNot Nothing Then
                                        Dim multiChoices As String() = CType(multiChoice, String())

                                        Dim choiceValue As String = String.Empty
                                        For Each sTemp As String In multiChoices
                                            choiceValue = sTemp
                                            If strValue = String.Empty Then
                                                strValue = choiceValue & ";"
                                            Else
                                                strValue = strValue + choiceValue + ";"
                                            End If
                                        Next
                                    End If

                                ' The raw value, taken as text, replaces the display text. It is
                                ' parsed with the current culture and re-formatted with the date
                                ' format of the list's locale. If parsing fails, the raw text is
                                ' kept and the failure is logged.
                                Case "DateTime"
                                    columnValues.TryGetValue(field.InternalName, strValue)

                                    Try

                                        If Not strValue Is Nothing Then
                                            Dim mfi As New System.Globalization.CultureInfo(Me.ContainingList.Locale)
                                            Dim df As Date = DateTime.Parse(strValue)
                                            strValue = df.ToString(mfi.DateTimeFormat)
                                        Else
                                            strValue = String.Empty
                                        End If

                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "Load-CSOM Date", pair.Key, strValue)
                                    End Try

                                ' For these types the raw value, as text, replaces the display
                                ' text; a missing entry leaves strValue as Nothing.
                                Case "Integer", "Number", "Currency", "Note", "WorkflowStatus"
                                    columnValues.TryGetValue(field.InternalName, strValue)
                            End Select

                            ' For ContentTypeId, the name of the matching list content type is
                            ' also stored under "ContentType". When no content type matches,
                            ' neither entry is added.
                            If String.Equals(field.InternalName, "ContentTypeId", StringComparison.InvariantCultureIgnoreCase) Then
                                Dim ct As SPContentType = Me.ContainingList.ContentTypes.GetContentTypeByID(pair.Value)
                                If Not ct Is Nothing Then
                                    _ItemProperties.Add("ContentType", ct.Name)
                                    _ItemProperties.Add(pair.Key, strValue)
                                End If
                            Else
                                _ItemProperties.Add(pair.Key, strValue)
                            End If
                        Else
                            ' Columns with no text value are stored as empty strings, so the key
                            ' is still present.
                            _ItemProperties.Add(pair.Key, String.Empty)
                        End If

                    Catch ex2 As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "Load-CSOM", pair.Key, ex2.Message)
                    End Try

                Next

                ' The name is taken from FileLeafRef first, then LinkFilename, then NameOrTitle,
                ' skipping empty values. If none of them has text, the name set by the constructor
                ' stays.
                If _ItemProperties IsNot Nothing Then
                    If _ItemProperties.ContainsKey("FileLeafRef") AndAlso Not String.IsNullOrEmpty(CStr(_ItemProperties("FileLeafRef"))) Then
                        _Name = CStr(_ItemProperties("FileLeafRef"))
                    ElseIf _ItemProperties.ContainsKey("LinkFilename") AndAlso Not String.IsNullOrEmpty(CStr(_ItemProperties("LinkFilename"))) Then
                        _Name = CStr(_ItemProperties("LinkFilename"))
                    ElseIf _ItemProperties.ContainsKey("NameOrTitle") AndAlso Not String.IsNullOrEmpty(CStr(_ItemProperties("NameOrTitle"))) Then
                        _Name = CStr(_ItemProperties("NameOrTitle"))
                    End If
                End If

                ' The ID comes from the text dictionary. A missing "ID" key throws, and the outer
                ' handler logs it, leaving the status unchanged.
                Integer.TryParse(columns.Item("ID"), _ID)
                ' Makes sure LinkFilename is present, taking FileLeafRef from the raw values. That
                ' key must exist in columnValues, or the outer handler catches the failure.
                If Not _ItemProperties.ContainsKey("LinkFilename") Then
                    _ItemProperties.Add("LinkFilename", columnValues.Item("FileLeafRef").ToString)
                End If
                _exists = _ID > 0
                If _ItemProperties IsNot Nothing Then
                    ' _Properties becomes a shallow copy: adding or removing keys in one table
                    ' does not affect the other, but both tables hold the same value objects.
                    _Properties = CType(_ItemProperties.Clone(), Hashtable)
                End If

                ' The status becomes Verified only after every step above has finished; any outer
                ' failure leaves it as it was.
                _statusValue = RemoteObjectStatus.Verified

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "Load - Outer", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Fetch the internal names and values of the list columns
        ''' </summary>
        Friend Sub FetchListItemProperties()
            Dim propertiesCollector As ListItemPropertiesCollector

            Try
                ' The collector's constructor builds the query and sends the request itself, and
                ' its OnCollect loads the matching row back into this folder. The reference is
                ' dropped right after.
                propertiesCollector = New ListItemPropertiesCollector(Me)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "FetchListItemProperties", ex.Message)
            Finally
                propertiesCollector = Nothing
            End Try

        End Sub

        Public Function GetAssociatedPermission(ByRef hasUniqueRole As Boolean) As List(Of Microsoft.SharePoint.Client.RoleAssignment)
            ' Reads role assignments through CSOM by list ID and item ID, with hasUniqueRole
            ' filled by the callee. ID is zero until metadata has been loaded.
            Return Me.RequestManager.CSOM.GetPermissions(ParentWeb, Me.ContainingList.ID, Me.ID.ToString, hasUniqueRole)
        End Function

#End Region

        ''' <summary>
        ''' Returns the relative URL based on the relative list URL
        ''' </summary>
        ''' <param name="url">The item URL, server-relative is also accepted.</param>
        ''' <returns>The relative item URL, based on the relative list URL.</returns>
        Private Function ToListRelativeUrl(ByVal url As String) As String
            Dim relativePath As String = url
            ' For example, "/sites/a/Docs/A" under list "/sites/a/Docs" gives "A"; a URL outside
            ' the list only loses its leading slash.
            If url.StartsWith(ContainingList.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                relativePath = url.Substring(_List.ServerRelativeUrl.Length)
            End If

            If relativePath.StartsWith("/") Then relativePath = relativePath.Substring(1)

            Return relativePath
        End Function

        ''' <summary>
        ''' Must be implemented by the respective module(s) that collects list items. This interface provides the module with a way to notify.
        ''' </summary>
        Public Sub OnPrepareCollect() Implements IListItemCollectRequest.OnPrepareCollect

        End Sub

        ''' <summary>
        ''' Triggers when the result is being returned from the server
        ''' </summary>
        ''' <param name="result"></param>
        Public Sub OnCollect(ByVal result As RequestResult) Implements IListItemCollectRequest.OnCollect
            ' Results come in two forms. CSOM results carry a ready IsFolder flag plus text and
            ' raw column dictionaries; XML results carry a row that must be classified here. Both
            ' forms append to the collections that SubFolders or Files created before sending the
            ' request.
            If TypeOf result Is ListItemRequestResult Then
                Dim itemResult As ListItemRequestResult = CType(result, ListItemRequestResult)
                If itemResult.IsFolder Then
                    _SubFolders.Add(New SPFolder(itemResult.ItemName, itemResult.ItemUrl, itemResult.ListItemAllFieldsText, _
                                                 itemResult.ListItemAllFields, Me, _List))
                Else
                    _Files.Add(New SPFile(itemResult.ItemName, itemResult.ItemUrl, itemResult.ListItemAllFieldsText, itemResult.ListItemAllFields, Me, _List))
                End If
            ElseIf TypeOf result Is ListItemRequestResultEx Then
                Dim itemResult As ListItemRequestResultEx = CType(result, ListItemRequestResultEx)

                Dim itemNode As XmlElement = itemResult.ListItemNode
                Dim isFolder As Boolean = False

                ' An FSObjType value ending in ";#1" marks a folder. When FSObjType is absent,
                ' both remaining branches leave isFolder False, so such rows become files.
                If itemNode.HasAttribute("ows_FSObjType") Then
                    Dim fsObjType As String = itemNode.Attributes("ows_FSObjType").Value
                    isFolder = fsObjType.EndsWith(";#1")
                ElseIf itemNode.HasAttribute("ows_DocIcon") Then
                    isFolder = Not itemNode.HasAttribute("ows_DocIcon")
                Else
                    isFolder = False
                End If

                If isFolder Then
                    _SubFolders.Add(New SPFolder(itemNode, Me, _List))
                Else
                    _Files.Add(New SPFile(itemNode, Me, _List))
                End If
            End If

        End Sub

        ''' <summary>
        ''' This method gets invoked in the event of a failure in receiving the response from the server.
        ''' </summary>
        Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements IListItemCollectRequest.OnEndCollect

        End Sub

        ''' <summary>
        ''' Triggers when the server encouters an exception or unable to collect the list items
        ''' </summary>
        Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements IListItemCollectRequest.OnNotify

        End Sub

#Region "IListItemCollectRequest Members"

        ''' <summary>
        ''' Returns the relative URL of the folder.
        ''' </summary>
        Public ReadOnly Property RelativeUrl() As String Implements IListItemCollectRequest.RelativeUrl
            Get
                ' Returns the stored URL as given, not the prefixed form from FolderUrl.
                ' ListItemProperties compares this form, and the CSOM create calls use it as their
                ' folder key.
                Return _FolderUrl
            End Get
        End Property

        ''' <summary>
        ''' Returns the URL of the web containing the list.
        ''' </summary>
        Public ReadOnly Property Url() As String Implements IListItemCollectRequest.Url
            Get
                Return _List.ParentWeb.Url
            End Get
        End Property

        ''' <summary>
        ''' Returns the GUID of the root list
        ''' </summary>
        Public ReadOnly Property ListGuid() As Guid Implements IListItemCollectRequest.ListGuid
            Get
                Return _List.ID
            End Get
        End Property

        Public ReadOnly Property ViewGuid() As Guid Implements IListItemCollectRequest.ViewGuid
            Get
                Return Guid.Empty
            End Get
        End Property

        Public ReadOnly Property ViewQuery() As SPQuery Implements IListItemCollectRequest.ViewQuery
            Get
                ' Asks for every list field by internal name, with no Where clause; each read
                ' builds a new query object.
                Dim query As New SPQuery
                Dim strFieldRef As New StringBuilder

                For Each field As SPField In _List.Fields
                    strFieldRef.Append("<FieldRef Name=" & Pelvera.Windows.Application.Text.StringFormat.Quotes(field.InternalName) & "/>")
                Next

                query.ViewFields = strFieldRef.ToString

                Return query
            End Get
        End Property

        ''' <summary>
        ''' Indicates whether to collect folders specifically
        ''' </summary>
        ''' <remarks>Returns false</remarks>
        Public ReadOnly Property CollectFolderOnly() As Boolean Implements IListItemCollectRequest.CollectFolderOnly
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property CollectResultType() As RequestResultType Implements IListItemCollectRequest.CollectResultType
            Get
                Return _requestResultType
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Initializes the object.
        ''' </summary>
        Private Sub Init()
            ' Empty strings let Load leave the URL or the name blank when the row has none of the
            ' attributes it checks.
            _FolderUrl = String.Empty
            _Name = String.Empty
        End Sub

        ''' <summary>
        ''' Loads the XML Node/Element object into the SPFolder object.
        ''' </summary>
        ''' <param name="itemNode">The resultant XML Element object returned by the server.</param>
        Private Sub Load(ByVal itemNode As XmlElement)
            resultNode = itemNode

            ' FileRef holds an ID, a "#" and the path. The part after the first "#" gets a leading
            ' slash, so "12;#Docs/A" becomes "/Docs/A". Without FileRef, the LinkTitle value is
            ' used unchanged.
            If itemNode.HasAttribute("ows_FileRef") Then
                _FolderUrl = itemNode.Attributes("ows_FileRef").Value
                _FolderUrl = "/" & _FolderUrl.Substring(_FolderUrl.IndexOf("#"c) + 1)

            ElseIf itemNode.HasAttribute("ows_LinkTitle") Then
                ' This condition could happen for Issues list
                _FolderUrl = itemNode.Attributes("ows_LinkTitle").Value
            End If

            If itemNode.HasAttribute("ows_FileLeafRef") Then
                _Name = itemNode.Attributes("ows_FileLeafRef").Value
                ' The name gets the same "#" trimming, so "12;#A" gives "A"; LinkFilename and
                ' NameOrTitle values are used as they are.
                _Name = _Name.Substring(_Name.IndexOf("#"c) + 1)

            ElseIf itemNode.HasAttribute("ows_LinkFilename") Then
                ' This condition could happen for Issues list
                _Name = itemNode.Attributes("ows_LinkFilename").Value

            ElseIf itemNode.HasAttribute("ows_NameOrTitle") Then
                ' This would apply to Task List
                _Name = itemNode.Attributes("ows_NameOrTitle").Value
            End If

            If itemNode.HasAttribute("ows_Author") Then
                _authorID = itemNode.Attributes("ows_Author").Value
                ' Keeps the lookup ID before the first ";", so "5;#Some User" gives "5". When ";"
                ' is absent, IndexOf returns -1 and Substring throws, ending Load.
                _authorID = _authorID.Substring(0, _authorID.IndexOf(";")).Trim
            End If

            If itemNode.HasAttribute("ows_Editor") Then
                _ModifiedByID = itemNode.Attributes("ows_Editor").Value
                _ModifiedByID = _ModifiedByID.Substring(0, _ModifiedByID.IndexOf(";")).Trim
            End If

            ' The item table is emptied rather than replaced, so a caller still holding it from
            ' ListItemProperties sees the new row's values.
            If _ItemProperties Is Nothing Then
                _ItemProperties = New Hashtable
            Else
                _ItemProperties.Clear()
            End If

            ' Once SPUtility.LoadProperties has run, the folder counts as existing, verified and
            ' with item properties loaded, so ListItemProperties won't fetch again.
            SPUtility.LoadProperties(itemNode, ContainingList, _ItemProperties, _Properties, _originalOwner, _originalEditor)
            _exists = True
            _statusValue = RemoteObjectStatus.Verified
            _isItemPropertiesLoaded = True
        End Sub

        ''' <summary>
        ''' Records or replaces the DateTimeKind for a column; the map goes to the CSOM CreateFolder
        ''' and CreateDocumentSet calls.
        ''' </summary>
        Public Function SetDateTimeList(ByVal column As String, ByVal value As DateTimeKind) As Object
            If createColumnItems Is Nothing Then createColumnItems = New Dictionary(Of String, DateTimeKind)
            If Not createColumnItems.ContainsKey(column) Then
                createColumnItems.Add(column, value)
            Else
                createColumnItems(column) = value
            End If
        End Function

        ''' <summary>
        ''' Stages a column value for the next UpdateMetadata or create call. If no staging
        ''' collection exists yet, one is created and LoadProperties runs first, through SOAP on
        ''' every version.
        ''' </summary>
        Public Function SetMetadataValue(ByVal columnInternalName As String, ByVal columnValueRpcText As String) As String
            Try
                If propertiesDict Is Nothing Then
                    propertiesDict = New NameValueCollection
                    LoadProperties()
                End If

                ' Before SharePoint2010, Title, Description, ImageCreateDate and
                ' Expiration_x0020_Date map to vti_ property names, and any other name goes
                ' through RpcText.GetRpcInternalName. Newer servers keep the internal name as
                ' given.
                If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
                    If String.Compare("Title", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                        columnInternalName = "vti_title"
                    ElseIf String.Compare("Description", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                        columnInternalName = "vti_description"
                    ElseIf String.Compare("ImageCreateDate", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                        columnInternalName = "vti_imgdate"
                    ElseIf String.Compare("Expiration_x0020_Date", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                        columnInternalName = "vti_expiredate"
                    ElseIf ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
                        columnInternalName = Pelvera.Windows.Application.Text.RpcText.GetRpcInternalName(columnInternalName)
                    End If
                End If

                ' Set overwrites any earlier value, so the last call for a key wins.
                propertiesDict.Set(columnInternalName, columnValueRpcText)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "SetMetadataValue", ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Works like SetMetadataValue but keeps an earlier staged value: the new value is added
        ''' only if its final key is not already present.
        ''' </summary>
        Public Function SetMetadataValueIfUnavail(ByVal columnInternalName As String, ByVal columnValueRpcText As String) As String
            Try
                If propertiesDict Is Nothing Then
                    propertiesDict = New NameValueCollection
                    LoadProperties()
                End If

                If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
                    If String.Compare("Title", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                        columnInternalName = "vti_title"
                    ElseIf String.Compare("Description", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                        columnInternalName = "vti_description"
                    ElseIf String.Compare("ImageCreateDate", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                        columnInternalName = "vti_imgdate"
                    ElseIf String.Compare("Expiration_x0020_Date", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                        columnInternalName = "vti_expiredate"
                    End If
                End If

                ' Unlike SetMetadataValue, the name also goes through GetRpcInternalName after the
                ' vti_ mapping above.
                If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
                    columnInternalName = Pelvera.Windows.Application.Text.RpcText.GetRpcInternalName(columnInternalName)
                End If

                ' Array.IndexOf compares keys case-sensitively, while Set on a default
                ' NameValueCollection matches keys ignoring case. A key differing only in case
                ' therefore passes this test and then overwrites the earlier value.
                If Array.IndexOf(propertiesDict.AllKeys, columnInternalName) = -1 Then
                    propertiesDict.Set(columnInternalName, columnValueRpcText)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "SetMetadataValueIfUnavail", ex.Message)
            End Try
        End Function

        Public Sub SetReferenceValue(ByVal columnInternalName As String, ByVal columnValue As String)
            ' Creates the collection on first use; Set replaces any earlier value for the same
            ' column.
            If referenceProperty Is Nothing Then referenceProperty = New NameValueCollection
            referenceProperty.Set(columnInternalName, columnValue)
        End Sub

        ''' <summary>
        ''' Sends the staged values to the server and reports whether that succeeded, with
        ''' errorMessage holding the reason on failure. SharePoint2007 and older use a SOAP
        ''' UpdateListItems batch with one method; newer servers pass propertiesDict to CSOM
        ''' UpdateFolderMetadata.
        ''' </summary>
        Public Function UpdateMetadata(ByRef errorMessage As String) As Boolean
            Dim methodItem As New XMethodListItem
            Dim isSuccess As Boolean = True
            errorMessage = String.Empty

            If ParentWeb.RequestManager.VersionFamily <= SPVersionFamily.SharePoint2007 Then
                Try
                    If propertiesDict IsNot Nothing Then
                        methodItem.ID = CInt("1")
                        ' Exists decides between Update and New, and on these versions reading it
                        ' runs VerifyStatus, which may load properties. Update identifies the row
                        ' by ID and absolute FileRef; New sends the ID "New".
                        If Exists Then
                            methodItem.Cmd = "Update"
                            methodItem.Field.Add(New XFieldListItem("ID", ID.ToString))
                            methodItem.Field.Add(New XFieldListItem("FileRef", AbsoluteUrl))
                        Else
                            methodItem.Cmd = "New"
                            methodItem.Field.Add(New XFieldListItem("ID", "New"))
                        End If

                        ' A key that fails to add is logged and skipped, and the remaining keys
                        ' are still sent.
                        For Each key As String In propertiesDict.Keys
                            Try
                                methodItem.Field.Add(New XFieldListItem(key, propertiesDict(key)))
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "UpdateMetadata", "Preparation", key, ex.Message)
                            End Try
                        Next
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "UpdateMetadata", ex.Message)
                End Try

                ' When the staging collection existed, the ID field was added, so the count here
                ' is at least one. The Else branch therefore covers a Nothing collection and still
                ' returns True with a message.
                If methodItem.Field.Count >= 1 Then
                    Try
                        Dim parentFolderUrl As String = ParentFolder.FolderUrl
                        ' When the parent is the list root, the list's original server-relative
                        ' URL is sent as the folder.
                        If String.Equals(ParentFolder.RelativeUrl.Trim, ContainingList.ServerRelativeUrl.Trim, StringComparison.InvariantCultureIgnoreCase) Then
                            parentFolderUrl = ContainingList.OriginalServerRelativeUrl
                        End If

                        Dim response As XmlElement = RequestManager.Soap.UpdateListItems(ParentWeb.Url, parentFolderUrl, ContainingList.ID.ToString, CStr(ContainingList.Version), methodItem)
                        If response IsNot Nothing Then
                            Dim resultElement As XmlElement = Nothing
                            Dim errorCodeNode As XmlElement = Nothing
                            Dim errorTextNode As XmlElement = Nothing
                            Dim rowNode As XmlElement = Nothing
                            Try
                                ' The response's first child is the result; its first child is the
                                ' error code and its last child the returned row.
                                resultElement = CType(response.FirstChild, XmlElement)
                                If resultElement IsNot Nothing Then
                                    errorCodeNode = CType(resultElement.FirstChild, XmlElement)
                                    rowNode = CType(resultElement.LastChild, XmlElement)
                                    If errorCodeNode IsNot Nothing AndAlso rowNode IsNot Nothing Then
                                        ' A code of "0x00000000" counts as success, and the
                                        ' returned row reloads this folder through Load, updating
                                        ' its ID, URL, name and tables.
                                        If errorCodeNode.InnerText = "0x00000000" Then
                                            Load(rowNode)
                                        Else
                                            isSuccess = False
                                            errorTextNode = CType(errorCodeNode.NextSibling, XmlElement)
                                            ' When the element after the code is also the last
                                            ' one, it holds the error text. The RemotingException
                                            ' thrown here is caught by the handler just below,
                                            ' which returns False with errorMessage in the form
                                            ' "text-(code)", such as "Denied-(X)".
                                            If errorTextNode IsNot Nothing AndAlso errorTextNode Is rowNode Then
                                                Dim errorCode As String = errorCodeNode.InnerText
                                                Dim errorText As String = errorTextNode.InnerText
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "UpdateMetadata", "Result is not obtained from the server", errorCodeNode.OuterXml)
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "UpdateMetadata", "Result is not obtained from the server", errorTextNode.OuterXml)
                                                Throw New RemotingException(String.Format("{0}-({1})", errorText, errorCode))
                                            End If
                                        End If
                                    End If
                                Else
                                    isSuccess = False
                                    errorMessage = "Server returns no response to the client request"
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "UpdateMetadata", "Result is not obtained from the server", response.OuterXml)
                                End If
                            Catch ex As Exception
                                isSuccess = False
                                errorMessage = ex.Message
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "UpdateMetadata", "Loading new item", response.OuterXml, ex.Message)
                            End Try
                        End If
                    Catch ex As RemotingException
                        ' A RemotingException that reaches this level is passed on to the caller;
                        ' any other exception becomes a False result with a generic message.
                        Throw
                    Catch ex As Exception
                        isSuccess = False
                        errorMessage = "Unable to complete the client request"
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "UpdateMetadata", "Loading new item", ex.Message)
                    End Try
                Else
                    isSuccess = True
                    errorMessage = "Unable to perform the client request as there is no metadata values specified in the request."
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "UpdateMetadata", "Loading new item", errorMessage)
                End If
                UpdateMetadata = isSuccess
            Else
                ' On SharePoint2010 and later the CSOM helper does the work and fills
                ' errorMessage, with RelativeUrl identifying the folder.
                UpdateMetadata = ParentWeb.RequestManager.CSOM.UpdateFolderMetadata(ParentWeb, RelativeUrl, propertiesDict, errorMessage)
            End If
        End Function

        ''' <summary>
        ''' Creates the folder through a new SPListItem rather than through this object. FSObjType
        ''' "1" marks the item as a folder, and it carries the name as both BaseName and Title. Of
        ''' the values staged in propertiesDict, only Body is copied to the item.
        ''' </summary>
        Public Function CreateFolder() As Boolean
            Dim folderItem As New SPListItem(Name, FolderUrl, ParentFolder, ContainingList)
            folderItem.SetMetadataValue("BaseName", Name)
            folderItem.SetMetadataValue("FSObjType", "1")
            folderItem.SetMetadataValue("Title", Name)

            ' Lists whose ServerTemplate is 108 get no ContentType or ContentTypeId values.
            If Not (ContainingList.ServerTemplate = 108) Then
                folderItem.SetMetadataValue("ContentType", "Folder")
                folderItem.SetMetadataValue("ContentTypeId", "0x0120")
            End If

            If propertiesDict IsNot Nothing AndAlso propertiesDict.Count > 0 Then
                ' Only the first pending key equal to "Body", ignoring case, is used. Its value is
                ' HTML-encoded and prefixed with the unencoded name, e.g. name "Q" and body "<b>"
                ' give "Q&lt;b&gt;".
                For Each key As String In propertiesDict
                    If String.Equals("Body", key, StringComparison.InvariantCultureIgnoreCase) Then
                        folderItem.SetMetadataValue("Body", Name & HttpUtility.HtmlEncode(propertiesDict(key)))
                        Exit For
                    End If
                Next
            End If

            Return folderItem.UpdateMetadata()
        End Function

        ''' <summary>
        ''' Creates the folder with a given content type and then applies the staged metadata. A
        ''' failure is logged, the folder is marked missing, and the error is rethrown as a plain
        ''' Exception that carries only the message.
        ''' </summary>
        Public Function CreateFolder(ByVal contentTypeID As String) As Boolean
            Dim isCreated As Boolean = False
            Dim errorMessage As String
            errorMessage = String.Empty
            _contentTypeID = contentTypeID

            If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
                Try
                    Dim contentTypeName As String = "Folder"
                    ' The SOAP call takes a content type name, so the ID is looked up in the list;
                    ' "Folder" is used when it is not found.
                    Dim folderContentType As SPContentType = ContainingList.ContentTypes.GetContentTypeByID(contentTypeID)
                    If folderContentType IsNot Nothing Then contentTypeName = folderContentType.Name

                    Dim response As XmlNode = ParentWeb.RequestManager.Soap.CreateFolder(ParentWeb.Url, AbsoluteUrl, ContainingList.ID.ToString, Name, contentTypeName)
                    ' Success is the absence of an ErrorText element under the response's first
                    ' child. A returned z:row reloads this folder, so the UpdateMetadata call that
                    ' follows can use its ID.
                    If response.FirstChild("ErrorText") Is Nothing Then
                        isCreated = True
                        If response.FirstChild("z:row") IsNot Nothing Then Load(response.FirstChild("z:row"))
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "CreateFolder-Soap", response.FirstChild("ErrorText").InnerText)
                    End If

                    ' Staged values are sent after creation; the result and message of that update
                    ' do not change the returned value.
                    If isCreated Then UpdateMetadata(errorMessage)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "CreateFolder-2007", ex.Message)
                    isCreated = False
                    _exists = False
                    Throw New Exception(ex.Message)
                End Try
                CreateFolder = isCreated
            Else
                Try
                    Dim folderID As Integer = -1
                    ' The CSOM helper receives the staged values and the DateTimeKind map and
                    ' returns the new ID through folderID.
                    isCreated = ParentWeb.RequestManager.CSOM.CreateFolder(ParentWeb, ContainingList, Name, contentTypeID, RelativeUrl, propertiesDict, createColumnItems, folderID)
                    ' The list caches created folder IDs keyed by RelativeUrl; an entry that
                    ' already exists is left as it is.
                    If isCreated AndAlso Not ContainingList.FolderIDCollection.ContainsKey(RelativeUrl) Then
                        ContainingList.FolderIDCollection.Add(RelativeUrl, folderID.ToString)
                    End If
                    ' _exists becomes True whenever the call returns without throwing, whatever
                    ' isCreated holds.
                    _exists = True
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "CreateFolder", RelativeUrl, ex.Message)
                    isCreated = False
                    _exists = False
                    Throw New Exception(ex.Message)
                End Try
                CreateFolder = isCreated
            End If
        End Function

        ''' <summary>
        ''' Records the content type ID for the ContentType property, then has CSOM create the
        ''' document set with the staged values and the DateTimeKind map. This method has no version
        ''' branch.
        ''' </summary>
        Public Function CreateDocumentSet(ByVal contentTypeID As String) As Boolean
            _contentTypeID = contentTypeID
            Return ParentWeb.RequestManager.CSOM.CreateDocumentSet(ParentWeb, ContainingList, Name, contentTypeID, RelativeUrl, propertiesDict, createColumnItems)
        End Function

        ''' <summary>
        ''' Returns a new SPListItem under this folder, with a fixed name and a URL made of the
        ''' folder's stored URL, a "/" and that name.
        ''' </summary>
        Public Function CreateNewItem() As SPListItem
            Return New SPListItem("0_.000", _FolderUrl & "/0_.000", Me, ContainingList)
        End Function

        Public Function Rename(ByVal newName As String) As Boolean
            Dim isRenamed As Boolean = False
            Try
                ' Renames through SOAP RenameFolder on every version, passing the folder's list
                ' item ID; any exception counts as not renamed. The local name and URL are not
                ' updated.
                isRenamed = RequestManager.Soap.RenameFolder(ParentWeb.Url, newName, ID.ToString, ContainingList.ID.ToString)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "Rename-Soap", ex.Message)
                isRenamed = False
            End Try
            Return isRenamed
        End Function

        Public Function Delete() As Boolean
            ' SharePoint2007 and older send a Delete batch that identifies the item by ID and
            ' absolute FileRef, with empty folder and version arguments. Newer servers delete by
            ' FolderUrl through CSOM.
            If ParentWeb.RequestManager.VersionFamily <= SPVersionFamily.SharePoint2007 Then
                Dim methodItem As New XMethodListItem
                methodItem.Cmd = "Delete"
                methodItem.ID = CInt("1")
                methodItem.Field.Add(New XFieldListItem("ID", CStr(ID)))
                methodItem.Field.Add(New XFieldListItem("FileRef", AbsoluteUrl))

                Dim response As XmlElement = ParentWeb.RequestManager.Soap.UpdateListItems(ParentWeb.Url, String.Empty, ContainingList.ID.ToString, String.Empty, methodItem)
                ' Success is the absence of ErrorText; the folder is then marked missing and
                ' unverified, so a later Properties read reloads.
                If response.FirstChild("ErrorText") Is Nothing Then
                    _statusValue = RemoteObjectStatus.NotVerified
                    _exists = False
                    Return True
                End If
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "Delete-Soap", response.FirstChild("ErrorText").InnerText)
            Else
                If ParentWeb.RequestManager.CSOM.DeleteFolder(ParentWeb, FolderUrl) Then
                    _statusValue = RemoteObjectStatus.NotVerified
                    _exists = False
                    Return True
                End If
            End If
            Return False
        End Function

        Public Sub PromoteFolderAsDocumentSet()
            Try
                ' Stages two values in RPC text form for UpdateMetadata to send; the refresh stamp
                ' is the current UTC time in the sortable "s" pattern followed by "Z". A Nothing
                ' staging collection makes Set throw, and that is logged.
                propertiesDict.Set("vti_progid", "SR|SharePoint.DocumentSet")
                propertiesDict.Set("docset_LastRefresh", "SW|" & DateTime.UtcNow.ToString("s") & "Z")
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "PromoteFolderAsDocumentSet", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Builds a CAML Where clause with one Text equality test per pair, nested with And. Values
        ''' have "&lt;" and "&gt;" escaped; keys and all other characters are inserted as given.
        ''' </summary>
        Private Function PrepareQueryNode(ByVal columnValues As NameValueCollection) As String
            Dim index, pairCount As Integer
            Dim hasMultiple As Boolean
            Dim andCount, halfCount As Integer
            Dim queryNode As String = String.Empty
            Dim whereClause As StringBuilder = Nothing

            ' With one or two pairs, hasMultiple is False and the Eq nodes sit side by side; the
            ' outer And added below joins two of them, and a single pair gets no And.
            halfCount = columnValues.Count \ 2
            hasMultiple = columnValues.Count > 2
            pairCount = 0
            andCount = 1
            index = 1

            Try
                whereClause = New StringBuilder

                If columnValues IsNot Nothing AndAlso columnValues.Count > 0 Then
                    For Each key As String In columnValues.Keys
                        Dim value As String = columnValues(key)
                        If value.Contains("<") Then value = value.Replace("<", "&lt;")
                        If value.Contains(">") Then value = value.Replace(">", "&gt;")

                        ' Pairs are grouped in twos. Three pairs A, B and C give "<And>AB</And>C",
                        ' which the outer wrap turns into And(And(A,B),C). Four pairs give
                        ' "<And>AB</And><And>CD</And>", wrapped to And(And(A,B),And(C,D)).
                        If hasMultiple Then
                            If pairCount = 0 Then
                                whereClause.Append("<And>")
                            ElseIf pairCount Mod 2 = 0 Then
                                If andCount < halfCount Then whereClause.Append("<And>")
                                pairCount = 0
                                andCount += 1
                            End If
                            pairCount += 1

                            whereClause.Append("<Eq><FieldRef Name=""" & key & """ /><Value Type=""Text"">" & value & "</Value></Eq>")

                            If pairCount Mod 2 = 0 Then whereClause.Append("</And>")

                            ' With more than four pairs, every fourth pair wraps the whole clause
                            ' built so far in another And.
                            If index Mod 4 = 0 And columnValues.Count > 4 Then
                                whereClause.Insert(0, "<And>")
                                whereClause.Insert(whereClause.Length, "</And>")
                            End If
                        Else
                            whereClause.Append("<Eq><FieldRef Name=""" & key & """ /><Value Type=""Text"">" & value & "</Value></Eq>")
                        End If
                        index += 1
                    Next
                End If

                ' More than one pair gets an outer And; zero pairs give "<Where></Where>".
                If columnValues.Count > 1 Then
                    queryNode = "<Where><And>" & whereClause.ToString & "</And></Where>"
                Else
                    queryNode = "<Where>" & whereClause.ToString & "</Where>"
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "PrepareQueryNode", ex.Message)
            End Try

            Return queryNode
        End Function

        ''' <summary>
        ''' Finds the first item matching a CAML query in this folder and returns it as a folder,
        ''' file or list item object, setting [type] to match. It returns Nothing when nothing
        ''' matches or on error, and errors caught by the outer handlers are logged.
        ''' </summary>
        Public Function GetRemoteObjectByReference(ByVal query As String, ByRef [type] As RemoteObjectType, ByVal viewScope As SPViewScope) As Object
            Dim errorMessage As String
            Dim urlInfo As RelativeUrlDetails
            Dim fsObjType As String
            Dim listService As ListManagement.Lists = Nothing
            errorMessage = String.Empty
            urlInfo = Nothing
            Dim queryNode, queryOptions As XmlNode
            Dim itemUrl As String
            Dim queryDoc, resultDoc As XmlDocument
            Dim listItemsNode, viewFields As XmlNode
            Dim dataNode As XmlElement
            Dim options As StringBuilder
            Dim itemName As String

            Try
                errorMessage = String.Empty
                itemUrl = String.Empty
                fsObjType = String.Empty

                If ContainingList IsNot Nothing Then
                    If ContainingList.ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
                        ' SharePoint2010 and later hand the whole lookup to CSOM.
                        Return ParentWeb.RequestManager.CSOM.GetRemoteObjectByReference(ParentWeb, ContainingList, query, FolderUrl, [type])
                    End If

                    If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                        ' The general handler below catches this exception, so SharePoint2003
                        ' callers get Nothing and a log entry.
                        Throw New RemotingException("Equivalent SharePoint 2003 module yet to be implemented against this feature")
                    End If

                    queryDoc = New XmlDocument
                    resultDoc = New XmlDocument

                    queryNode = queryDoc.CreateElement("Query")
                    queryNode.InnerXml = query

                    viewFields = queryDoc.CreateElement("ViewFields")
                    ' Only the fields needed to locate and classify the item are requested.
                    viewFields.InnerXml = "<FieldRef Name='ID' /><FieldRef Name='FileRef' /><FieldRef Name='FSObjType' /><FieldRef Name='DocIcon' />"

                    queryOptions = queryDoc.CreateElement("QueryOptions")
                    options = New StringBuilder
                    ' The Folder option limits the search to this folder, and the scope option
                    ' widens it. Any other viewScope value adds no ViewAttributes.
                    If String.IsNullOrEmpty(FolderUrl) Then
                        options.Append("<IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns>")
                    Else
                        options.Append("<IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns><Folder>" & HttpUtility.HtmlEncode(FolderUrl) & "</Folder>")
                    End If

                    If viewScope = SPViewScope.RecursiveAll Then
                        options.Append("<ViewAttributes Scope=""RecursiveAll"" />")
                    ElseIf viewScope = SPViewScope.Recursive Then
                        options.Append("<ViewAttributes Scope=""Recursive"" />")
                    ElseIf viewScope = SPViewScope.FilesOnly Then
                        options.Append("<ViewAttributes Scope=""FilesOnly"" />")
                    End If
                    queryOptions.InnerXml = options.ToString

                    listService = New ListManagement.Lists
                    listService.Url = ContainingList.ParentWeb.Url & "/_vti_bin/lists.asmx"
                    listService.Credentials = ContainingList.ParentWeb.RequestManager.Credentials
                    ContainingList.ParentWeb.RequestManager.AssociateCredentialConfiguration(listService, ContainingList.ParentWeb.Url)

                    ' A row limit of "1" is passed, and only the first row is examined, since the
                    ' loop exits after one pass.
                    listItemsNode = listService.GetListItems(ContainingList.ID.ToString, Nothing, queryNode, viewFields, "1", queryOptions, Nothing)
                    resultDoc.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" & listItemsNode.OuterXml)
                    dataNode = resultDoc.DocumentElement("rs:data")

                    For Each rowNode As XmlElement In dataNode.ChildNodes
                        Try
                            If rowNode.HasAttribute("ows_FileRef") Then
                                itemUrl = rowNode.Attributes("ows_FileRef").Value
                                itemUrl = "/" & itemUrl.Substring(itemUrl.IndexOf("#") + 1)
                            End If

                            ' Rows are classified from FSObjType when present. Otherwise a DocIcon
                            ' attribute means a file (";#0"), and the absence of both means a
                            ' folder (";#1").
                            If rowNode.HasAttribute("ows_FSObjType") Then
                                fsObjType = rowNode.Attributes("ows_FSObjType").Value
                            ElseIf rowNode.HasAttribute("ows_DocIcon") Then
                                fsObjType = ";#0"
                            Else
                                fsObjType = ";#1"
                            End If

                            If rowNode.HasAttribute("ows_ID") Then urlInfo.ItemID = CInt(rowNode.Attributes("ows_ID").Value)
                            urlInfo.RelativeUrl = itemUrl
                            itemName = urlInfo.RelativeUrl.Substring(urlInfo.RelativeUrl.LastIndexOf("/") + 1)

                            If fsObjType.EndsWith("#1") Then
                                urlInfo.UrlType = RemoteObjectType.Folder
                                [type] = urlInfo.UrlType
                                Return ContainingList.GetFastFolder(itemName, urlInfo.RelativeUrl)
                            End If

                            ' In lists whose BaseType is 1, non-folder rows are returned as files;
                            ' in other lists they are returned as list items with the row's ID.
                            If ContainingList.BaseType = 1 Then
                                urlInfo.UrlType = RemoteObjectType.File
                                [type] = urlInfo.UrlType
                                Return ContainingList.GetFastFile(itemName, urlInfo.RelativeUrl)
                            End If

                            urlInfo.UrlType = RemoteObjectType.ListItem
                            [type] = urlInfo.UrlType
                            Return ContainingList.GetFastItem(itemName, urlInfo.RelativeUrl, urlInfo.ItemID)
                        Catch ex As Exception
                            ' A failure on the row is only recorded in errorMessage; the loop then
                            ' exits and Nothing is returned.
                            errorMessage = ex.Message
                        End Try
                        Exit For
                    Next
                Else
                    errorMessage = "Unable to retrieve relative URL as field is not associated with any SharePoint list. [" & query & "]"
                End If
            Catch ex As SoapException
                errorMessage = ex.Detail.InnerText & " [" & query & "]"
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "GetRemoteObject", errorMessage)
            Catch ex As Exception
                errorMessage = ex.Message & " [" & query & "]"
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "GetRemoteObject", errorMessage)
            Finally
                ' The web service proxy is disposed on every path, including early returns.
                If listService IsNot Nothing Then
                    listService.Dispose()
                    listService = Nothing
                End If
                queryDoc = Nothing
                resultDoc = Nothing
                viewFields = Nothing
                queryOptions = Nothing
                queryNode = Nothing
                listItemsNode = Nothing
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Asks the lists web service for this folder's items, requesting only the ID field with a
        ''' row limit of "1", and reports whether the returned data's ItemCount is above zero. SOAP
        ''' errors and other errors are logged and yield False.
        ''' </summary>
        Public Function DoesFolderContainItems() As Boolean
            Dim errorMessage As String
            Dim itemCount As Integer
            Dim listService As ListManagement.Lists = Nothing
            errorMessage = String.Empty
            itemCount = 0
            Dim queryOptions As XmlNode
            Dim queryDoc, resultDoc As XmlDocument
            Dim listItemsNode As XmlNode

            Try
                listService = New ListManagement.Lists
                listService.Url = ContainingList.ParentWeb.Url & "/_vti_bin/lists.asmx"
                listService.Credentials = ContainingList.ParentWeb.RequestManager.Credentials
                ContainingList.ParentWeb.RequestManager.AssociateCredentialConfiguration(listService, ContainingList.ParentWeb.Url)

                queryDoc = New XmlDocument
                queryOptions = queryDoc.CreateNode(XmlNodeType.Element, "QueryOptions", "")
                ' The Folder option takes the list-relative path from ToRelativeFolderPath,
                ' HTML-encoded.
                queryOptions.InnerXml = "<Folder>" & HttpUtility.HtmlEncode(ToRelativeFolderPath(FolderUrl)) & "</Folder>"

                Dim viewFields As XmlNode = queryDoc.CreateElement("ViewFields")
                viewFields.InnerXml = "<FieldRef Name='ID' />"

                listItemsNode = listService.GetListItems(ContainingList.ID.ToString, Nothing, Nothing, viewFields, "1", queryOptions, Nothing)

                resultDoc = New XmlDocument
                resultDoc.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" & listItemsNode.OuterXml)
                Dim dataNode As XmlElement = resultDoc.DocumentElement("rs:data")
                ' A missing ItemCount attribute throws and goes to the handler; a non-numeric
                ' value leaves the count at zero.
                Integer.TryParse(dataNode.Attributes("ItemCount").Value, itemCount)
            Catch ex As SoapException
                itemCount = 0
                errorMessage = ex.Detail.InnerText & " [" & FolderUrl & "]"
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "DoesFolderContainItems", errorMessage)
            Catch ex As Exception
                itemCount = 0
                errorMessage = ex.Message & " [" & FolderUrl & "]"
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "DoesFolderContainItems", errorMessage)
            Finally
                If listService IsNot Nothing Then
                    listService.Dispose()
                    listService = Nothing
                End If
                queryDoc = Nothing
                resultDoc = Nothing
                queryOptions = Nothing
                listItemsNode = Nothing
            End Try

            Return itemCount > 0
        End Function

        ''' <summary>
        ''' Uses the same rule as ToListRelativeUrl: drop the list URL prefix, ignoring case, then
        ''' one leading slash.
        ''' </summary>
        Private Function ToRelativeFolderPath(ByVal url As String) As String
            Dim relativePath As String = url
            If url.StartsWith(ContainingList.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                relativePath = url.Substring(_List.ServerRelativeUrl.Length)
            End If

            If relativePath.StartsWith("/") Then relativePath = relativePath.Substring(1)

            Return relativePath
        End Function

        ''' <summary>
        ''' Clears and drops both property tables and resets the status, so later reads of
        ''' Properties or ListItemProperties start over. isDisposed is set on every call, but the
        ''' cleanup runs only on the first call with disposing True.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not isDisposed Then
                If disposing Then
                    If _ItemProperties IsNot Nothing Then
                        _isItemPropertiesLoaded = False
                        _ItemProperties.Clear()
                        _ItemProperties = Nothing
                    End If

                    If _Properties IsNot Nothing Then
                        ResetStatus()
                        _Properties.Clear()
                        _Properties = Nothing
                    End If

                    _ParentFolder = Nothing
                    resultNode = Nothing
                End If
            End If
            isDisposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Makes the next Properties read reload from the server and, on older servers, the next
        ''' ListItemProperties read fetch again. TimeVerified reports MinValue until a load
        ''' succeeds.
        ''' </summary>
        Public Sub ResetStatus() Implements IRemoteStatus.ResetStatus
            _statusValue = RemoteObjectStatus.NotVerified
            _isItemPropertiesLoaded = False
        End Sub

        Public ReadOnly Property TimeVerified() As DateTime Implements IRemoteStatus.TimeVerified
            Get
                If _statusValue = RemoteObjectStatus.NotVerified Then
                    Return DateTime.MinValue
                Else
                    Return _verifiedTime
                End If
            End Get
        End Property

        Public Sub VerifyStatus() Implements IRemoteStatus.VerifyStatus
            ' Reading Properties here may load from the server. The folder counts as existing only
            ' if properties were obtained, the status is not Error, and no vti_filesize key is
            ' present.
            _exists = False
            If Properties IsNot Nothing AndAlso _statusValue <> RemoteObjectStatus.Error Then
                If _Properties.ContainsKey("vti_filesize") Then
                    _exists = False
                Else
                    _exists = True
                End If
            End If
        End Sub

        Public Sub ClearMetadata()
            ' Empties the staged values, or creates an empty collection, so later SetMetadataValue
            ' calls skip the LoadProperties step.
            If propertiesDict IsNot Nothing Then
                propertiesDict.Clear()
            Else
                propertiesDict = New NameValueCollection
            End If
        End Sub

        Public Sub OnIgnore(ByVal result As RequestResult) Implements IListItemCollectRequest.OnIgnore

        End Sub

        ''' <summary>
        ''' Pairs a remote object with its RemoteObjectType.
        ''' </summary>
        Public Structure RemoteObjectInfo
            Public RemoteObject As IRemoteObject
            Public ObjectType As RemoteObjectType

            Public Sub New(ByVal remoteObj As IRemoteObject, ByVal objType As RemoteObjectType)
                RemoteObject = remoteObj
                ObjectType = objType
            End Sub
        End Structure

        ''' <summary>
        ''' Fetches this folder's own row from the level of its parent; ListItemProperties uses it
        ''' on older servers. Building it sends the request at once, rows come back through
        ''' OnCollect, and folder rows are loaded into the owning SPFolder.
        ''' </summary>
        Friend Class ListItemPropertiesCollector
            Implements IListItemCollectRequest

            Private _folder As SPFolder
            Private _query As SPQuery

            Friend Sub New(ByVal callerFolder As SPFolder)
                _folder = callerFolder
                InitializeQuery()
            End Sub

            Public Sub OnPrepareCollect() Implements IListItemCollectRequest.OnPrepareCollect

            End Sub

            Public Sub OnCollect(ByVal result As RequestResult) Implements IListItemCollectRequest.OnCollect
                ' DirectCast expects an XML result; any other result type throws
                ' InvalidCastException here.
                Dim itemNode As XmlElement = DirectCast(result, ListItemRequestResultEx).ListItemNode
                Dim isFolder As Boolean = False

                If itemNode.HasAttribute("ows_FSObjType") Then
                    Dim fsObjType As String = itemNode.Attributes("ows_FSObjType").Value
                    isFolder = fsObjType.EndsWith(";#1")
                ElseIf itemNode.HasAttribute("ows_DocIcon") Then
                    isFolder = Not itemNode.HasAttribute("ows_DocIcon")
                Else
                    isFolder = False
                End If

                ' Load replaces the folder's URL, name, IDs and tables and marks it verified.
                If isFolder Then
                    _folder.Load(itemNode)
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ListItemPropertiesCollector", "OnCollect", "DocIcon or FSObjType does not denote a folder")
                End If
            End Sub

            Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements IListItemCollectRequest.OnEndCollect

            End Sub

            Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements IListItemCollectRequest.OnNotify

            End Sub

            Public ReadOnly Property RelativeUrl() As String Implements IListItemCollectRequest.RelativeUrl
                Get
                    ' The query runs at the parent's level. For FolderUrl "/sites/a/Docs/A/B"
                    ' under list "/sites/a/Docs", the parent "/sites/a/Docs/A" becomes "A".
                    Dim parentUrl As String = _folder.FolderUrl.Substring(0, _folder.FolderUrl.LastIndexOf("/"))
                    Dim listRelativeUrl As String = _folder.ToListRelativeUrl(parentUrl)
                    Return listRelativeUrl
                End Get
            End Property

            Public ReadOnly Property ViewGuid() As Guid Implements IListItemCollectRequest.ViewGuid
                Get
                    ' Nothing for a Guid is Guid.Empty.
                    Return Nothing
                End Get
            End Property

            Public ReadOnly Property ViewQuery() As SPQuery Implements IListItemCollectRequest.ViewQuery
                Get
                    Return _query
                End Get
            End Property

            Public ReadOnly Property ListGuid() As Guid Implements IListItemCollectRequest.ListGuid
                Get
                    Return _folder.ContainingList.ID
                End Get
            End Property

            Public ReadOnly Property Url() As String Implements IListItemCollectRequest.Url
                Get
                    Return _folder.ContainingList.ParentWeb.Url
                End Get
            End Property

            Public ReadOnly Property CollectFolderOnly() As Boolean Implements IListItemCollectRequest.CollectFolderOnly
                Get
                    Return False
                End Get
            End Property

            Public ReadOnly Property CollectResultType() As RequestResultType Implements IListItemCollectRequest.CollectResultType
                Get
                    Return RequestResultType.RawXml
                End Get
            End Property

            ''' <summary>
            ''' Requests every list field and filters on FileLeafRef equal to the folder name, which
            ''' is placed into the CAML text as it is. SharePoint2010 and later also order by
            ''' FileLeafRef with Override.
            ''' </summary>
            Private Sub InitializeQuery()
                Try
                    _query = New SPQuery
                    Dim fieldRef As New StringBuilder

                    For Each field As SPField In _folder.ContainingList.Fields
                        fieldRef.Append("<FieldRef Name=" & Pelvera.Windows.Application.Text.StringFormat.Quotes(field.InternalName) & "/>")
                    Next
                    _query.ViewFields = fieldRef.ToString

                    If _folder.ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
                        _query.Query = "<OrderBy Override='TRUE' ><FieldRef Name='FileLeafRef' /></OrderBy><Where><Eq><FieldRef Name='FileLeafRef'/><Value Type='Text'>" & _folder.Name & "</Value></Eq></Where>"
                    Else
                        _query.Query = "<Where><Eq><FieldRef Name='FileLeafRef'/><Value Type='Text'>" & _folder.Name & "</Value></Eq></Where>"
                    End If

                    ' The request is sent from within the constructor, so _folder and the query
                    ' must be set before this line.
                    _folder.ContainingList.ParentWeb.RequestManager.SendRequest(RequestType.CollectListItemWithXmlResult, Me, False, "")

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFolder", "FetchListItemProperties", ex.Message)
                End Try
            End Sub

            Public Sub OnIgnore(ByVal result As RequestResult) Implements IListItemCollectRequest.OnIgnore

            End Sub

        End Class

    End Class
End Namespace
