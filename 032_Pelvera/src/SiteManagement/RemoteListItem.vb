' Represents one entry of a SharePoint list for remote access, and fills it in one of three ways:
' from an XML row through LoadFromXml, from dictionaries of field values through LoadFromValues,
' or from a path that is verified at construction. Field values live in two tables: _fieldValues
' is keyed by field name, and _values (exposed by ValuesByName) is keyed by RPC internal name or
' cloned from the first. ValuesByName rebuilds and re-verifies _values whenever _status is
' NotVerified. Most metadata properties parse RawProperties lazily and cache the result in a field
' whose default value means not read yet. Checks on Site.RequestManager.SharePointVersion and
' Version.jkm choose between the SOAP Lists service or RequestClient calls on one side and
' ModernCollector calls on the other, while _queryParams feeds SendCheckRequest and the nested
' ItemCollector hands collected XML rows back to LoadFromXml.
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.Text
Imports System.Web
Imports System.Web.Services.Protocols
Imports System.Xml
Imports App.SharePointSync
Imports SharePointDefinition
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text

Namespace SiteManagement

    Partial Public Class RemoteListItem
        Implements ICollectListener, IStatusVerifiable, IRemoteObject, IDisposable

        ' Fields
        Private _list As ListDefinition
        ''' <summary>
        ''' Parent folder item. When it is Nothing, ParentItem builds it lazily from the parent
        ''' folder of FullPath and stores it here.
        ''' </summary>
        Private _parent As RemoteListItem
        Private _view As ListView2
        ''' <summary>
        ''' Server item id, 0 until LoadFromValues parses it from the ebn value. The values path
        ''' derives _exists from it (existing means an id above 0), and SubmitRequest sends it as
        ''' text.
        ''' </summary>
        Private _itemId As Integer = 0
        ''' <summary>
        ''' ItemNode cached by the Request property after its first successful build. Neither
        ''' ResetStatus nor Dispose clears it.
        ''' </summary>
        Private _request As ItemNode = Nothing
        ''' <summary>
        ''' Set True at the end of LoadFromXml and back to False by ResetStatus and Dispose.
        ''' </summary>
        Private _loaded As Boolean = False
        ''' <summary>
        ''' Field values keyed by the list's field name. LoadFromXml writes an entry for every list
        ''' field. LoadFromValues adds one per incoming pair with Hashtable.Add, so a key that is
        ''' already present makes that pair fail and be logged.
        ''' </summary>
        Private _fieldValues As Hashtable = Nothing
        ''' <summary>
        ''' Field values keyed by RPC internal name on the XML path, or a shallow clone of
        ''' _fieldValues on the values path. Reading through ValuesByName replaces this table with a
        ''' fresh one whenever _status is NotVerified.
        ''' </summary>
        Private _values As Hashtable = Nothing
        ''' <summary>
        ''' Parameters collected for later requests. SendCheckRequest copies only the hhb entry, and
        ''' VerifyAndInitialize removes the fjp entry, so the collection must exist before that
        ''' method runs.
        ''' </summary>
        Private _queryParams As NameValueCollection
        ''' <summary>
        ''' When False, ValuesByName skips all verification, and VerifyStatus leaves _exists False.
        ''' </summary>
        Private _verifyStatus As Boolean = True
        ''' <summary>
        ''' DateTime.MinValue means not read yet. Created and Modified retry parsing on every read
        ''' while the value stays MinValue, and after an exception they store UtcNow, which is then
        ''' kept.
        ''' </summary>
        Private _created As DateTime = DateTime.MinValue
        Private _modified As DateTime = DateTime.MinValue
        Private _authorName As String = String.Empty
        Private _editorName As String = String.Empty
        ''' <summary>
        ''' Start as ResourceStrings.eds(). They are replaced from the gxv and gxw XML attributes,
        ''' or from the user lookup id in LoadFromValues.
        ''' </summary>
        Private _authorId As String = ResourceStrings.eds()
        Private _editorId As String = ResourceStrings.eds()
        ''' <summary>
        ''' Nothing means not read. ContentTypeId stores an empty string after an exception, and
        ''' that value stays cached.
        ''' </summary>
        Private _contentTypeId As String = Nothing
        Private _contentType As ContentTypeInfo = Nothing
        ''' <summary>
        ''' Content type name text used by ParentFolder on SharePointVersion 2 and above. Once it is
        ''' non-empty it is not read from RawProperties again.
        ''' </summary>
        Private _contentTypeText As String = String.Empty
        Private _contentTypeName As String = Nothing
        Private _fileName As String = Nothing
        Private _dueDate As DateTime = DateTime.MinValue
        Private _notes As String = ""
        ''' <summary>
        ''' NotVerified until a verification or load finishes. ValuesByName, TimeVerified and
        ''' VerifyStatus all branch on this value.
        ''' </summary>
        Private _status As RemoteObjectStatus = RemoteObjectStatus.NotVerified
        ''' <summary>
        ''' For SharePointVersion below 2, the Exists property recomputes this through VerifyStatus
        ''' on every read. Otherwise Exists returns the stored flag.
        ''' </summary>
        Private _exists As Boolean = False
        ''' <summary>
        ''' Field names added by RegisterField, kept free of duplicates.
        ''' </summary>
        Friend _requiredFields As New List(Of String)
        ''' <summary>
        ''' DateTimeKind per field, set by SetDateTimeKind. A second call for the same name replaces
        ''' the kind.
        ''' </summary>
        Friend _dateKinds As New Dictionary(Of String, DateTimeKind)
        ''' <summary>
        ''' Created by the first SetExtraParam call. Set replaces any earlier value stored under the
        ''' same name.
        ''' </summary>
        Friend _extraParams As NameValueCollection
        ''' <summary>
        ''' Source dictionaries kept from the values constructor, so that Request can later build a
        ''' values-based ItemNode from them.
        ''' </summary>
        Private _sourceValues As Dictionary(Of String, String)
        Private _sourceObjects As Dictionary(Of String, Object)
        ''' <summary>
        ''' For the author and editor fields: the text after the edz marker on the XML path, or the
        ''' raw pair value on the values path.
        ''' </summary>
        Private _authorLookup As String = String.Empty
        Private _editorLookup As String = String.Empty
        Private _path As String
        Private _leafName As String
        ''' <summary>
        ''' Row the item was loaded from. Request prefers it when Version.jkm is below 2.
        ''' </summary>
        Private _sourceXml As XmlElement
        ''' <summary>
        ''' Reported as CollectResultType. It is initialised to RawXml.
        ''' </summary>
        Private _resultType As RequestResultType = RequestResultType.RawXml
        Private _disposed As Boolean = False
        ''' <summary>
        ''' Time of the last verification call. TimeVerified returns MinValue instead while _status
        ''' is NotVerified.
        ''' </summary>
        Private _timeVerified As DateTime = DateTime.Now

        ''' <summary>
        ''' Builds an item from a collected XML row. SetDefaults runs first, so _path and _leafName
        ''' are empty strings rather than Nothing when the row lacks the path or name attributes.
        ''' Because _queryParams already exists afterwards, the first SetQueryParam call does not
        ''' trigger VerifyAndInitialize.
        ''' </summary>
        Friend Sub New(ByVal xml As XmlElement, ByVal parent As RemoteListItem, ByVal parentList As ListDefinition)
            SetDefaults()
            _parent = parent
            _list = parentList
            _queryParams = New NameValueCollection()
            LoadFromXml(xml)
        End Sub

        ''' <summary>
        ''' Builds an item or folder from a path. With no parent the item is a list root, named by
        ''' the name argument or by the list title when name is empty. With a parent, name is
        ''' ignored and the leaf is the text after the last ResourceStrings.Ψ() in folder, e.g.
        ''' ΨDocsΨReports gives Reports.
        ''' </summary>
        Friend Sub New(ByVal name As String, ByVal folder As String, ByVal parent As RemoteListItem, ByVal parentList As ListDefinition, Optional ByVal verifyStatus As Boolean = True)
            'add slash if folder not start with slash
            If Not folder.StartsWith(ResourceStrings.Ψ()) Then
                folder = ResourceStrings.Ψ() & folder
            End If
            _path = folder
            _parent = parent
            _list = parentList
            ' _values is created before verification, so VerifyAndInitialize has a table to pass
            ' to RequestClient.ahb.
            _fieldValues = New Hashtable()
            _values = New Hashtable()
            _verifyStatus = verifyStatus

            If parent Is Nothing Then
                If String.IsNullOrEmpty(name) Then
                    _leafName = parentList.ListTitle
                Else
                    _leafName = name
                End If
            Else
                _leafName = folder.Substring(folder.LastIndexOf(ResourceStrings.Ψ()) + 1)
            End If

            ' Must exist before VerifyAndInitialize, which removes the fjp entry from it. A
            ' Nothing collection would make that method fail and mark the item Error.
            _queryParams = New NameValueCollection()
            ' Verification runs inside the constructor. Passing verifyStatus False skips it:
            ' _exists stays False, and while _status is NotVerified, ValuesByName returns a new
            ' empty table on every read.
            If verifyStatus Then
                If Site.RequestManager.SharePointVersion < 2 Then
                    VerifyAndInitialize()
                Else
                    VerifyModernItem()
                End If
            Else
                Me._exists = False
            End If
        End Sub

        ''' <summary>
        ''' Builds an item from two dictionaries keyed by field name, one of text values and one of
        ''' raw objects. The root case (no parent) takes the list title as its leaf and is marked as
        ''' existing. Otherwise the leaf is the text of fileName after its last ResourceStrings.Ψ().
        ''' </summary>
        Friend Sub New(ByVal name As String, ByVal fileName As String, ByVal values As Dictionary(Of String, String), ByVal objects As Dictionary(Of String, Object), ByVal parent As RemoteListItem, ByVal parentList As ListDefinition)
            'add slash if folder not start with slash
            If Not fileName.StartsWith(ResourceStrings.Ψ()) Then
                fileName = ResourceStrings.Ψ() & fileName
            End If
            _path = fileName
            _parent = parent
            _list = parentList

            If parent Is Nothing Then
                _leafName = parentList.ListTitle
                ' This True survives only if LoadFromValues throws before it recomputes _exists
                ' from the item id. The root also leaves _queryParams Nothing, so the first
                ' SetQueryParam call on it runs VerifyAndInitialize.
                Me._exists = True
            Else
                _leafName = fileName.Substring(fileName.LastIndexOf(ResourceStrings.Ψ()) + 1)
                _queryParams = New NameValueCollection()
            End If

            ' LoadFromValues may still replace _leafName with the first non-empty ebl, eco or ecp
            ' value, and _path with the ebm value. The dictionaries are stored afterwards for
            ' Request to reuse.
            LoadFromValues(values, objects)
            Me._sourceValues = values
            Me._sourceObjects = objects
        End Sub

        Public ReadOnly Property LeafName() As String
            Get
                Return Me._leafName
            End Get
        End Property

        Public ReadOnly Property ItemId As Integer
            Get
                Return Me._itemId
            End Get
        End Property

        Public ReadOnly Property ParentItem As RemoteListItem
            Get
                ' Built on first access from the parent folder of FullPath. The new item has no
                ' parent and an empty name, so its leaf name is the list title, and it is verified
                ' during construction because verifyStatus is True.
                If _parent Is Nothing Then
                    Dim folder As String = SharePointConnection.GetParentFolder(Me.FullPath)
                    _parent = New RemoteListItem(String.Empty, folder, Nothing, Me.ListContext, True)
                End If
                Return _parent
            End Get
        End Property

        Public ReadOnly Property ItemName() As String
            Get
                Return Me._leafName
            End Get
        End Property

        Public ReadOnly Property FullPath() As String
            Get
                ' Prefixes the list's ParentFolder unless _path already starts with it (compared
                ' case-insensitively). Full and list-relative paths therefore end in the same
                ' form: with ParentFolder P, the path ΨX gives PΨX, while PΨX is returned
                ' unchanged.
                If Me._path.StartsWith(Me.ListContext.ParentFolder, StringComparison.InvariantCultureIgnoreCase) Then
                    Return Me._path
                End If
                Return Me.ListContext.ParentFolder & Me._path
            End Get
        End Property

        Public ReadOnly Property Exists() As Boolean
            Get
                ' On SharePointVersion below 2, every read re-runs VerifyStatus. That goes through
                ' ValuesByName and can trigger verification while _status is NotVerified.
                If Site.RequestManager.SharePointVersion < 2 Then
                    VerifyStatus()
                End If
                Return Me._exists
            End Get
        End Property

        Public ReadOnly Property Request() As ItemNode
            Get
                ' Built once and then cached. It stays Nothing while the item's AbsoluteUrl equals
                ' the list's RootUrl (compared case-insensitively) or while RawProperties returns
                ' Nothing.
                If Not String.Equals(Me.AbsoluteUrl, Me.ListContext.RootUrl, StringComparison.InvariantCultureIgnoreCase) AndAlso (_request Is Nothing And Not (RawProperties Is Nothing)) Then
                    ' When Version.jkm is below 2 and a source row exists, the node is built from
                    ' that row. Otherwise it is built from leaf, full path, item id and the stored
                    ' source dictionaries, which are Nothing for items not made by the values
                    ' constructor. Calling ParentItem here can create and verify the parent.
                    If Me.ListContext.Context.Version.jkm < 2 AndAlso _sourceXml IsNot Nothing Then
                        _request = New ItemNode(Me._sourceXml, Nothing, Me.ListContext)
                    Else
                        _request = New ItemNode(Me.LeafName, Me.FullPath, Me._itemId, Me._sourceValues, Me._sourceObjects, Me.ParentItem, Me.ListContext)
                    End If
                End If
                Return _request
            End Get
        End Property

        Public ReadOnly Property AbsoluteUrl() As String
            Get
                ' Normalises _path in place, so reading this property also changes the stored path
                ' that RelativeUrl and other readers see.
                If Not Me._path.StartsWith(ResourceStrings.Ψ()) Then
                    Me._path = ResourceStrings.Ψ() & Me._path
                End If
                Dim relativeFolder As String
                Dim siteUrl As String = Me.Site.SiteUrl
                relativeFolder = Me.ListContext.RelativeFolderPath
                ' When the site URL already ends with the list's relative folder path, that last
                ' occurrence is cut off and _path is appended. For example, a site URL S ending in
                ' R gives S without R, followed by _path. Otherwise _path is resolved against the
                ' site URL by System.Uri's relative resolution.
                If Not String.IsNullOrEmpty(relativeFolder) AndAlso siteUrl.EndsWith(relativeFolder, True, CultureInfo.InvariantCulture) Then
                    Return siteUrl.Remove(siteUrl.LastIndexOf(relativeFolder, StringComparison.InvariantCultureIgnoreCase)) & Me._path
                End If
                Dim fullUri As New Uri(New Uri(siteUrl), Me._path)
                Dim result As Object = fullUri.OriginalString
                Return CStr(result)
            End Get
        End Property

        Public ReadOnly Property ValuesByName() As Hashtable
            Get
                ' Or evaluates both conditions. Whenever _status is NotVerified, the previous
                ' table and anything written into it are discarded. With _verifyStatus False
                ' nothing here changes the status, so each read returns a new empty table and
                ' writes through it are lost.
                If Me._values Is Nothing Or Me._status = RemoteObjectStatus.NotVerified Then
                    Me._values = New Hashtable()
                    If Me._verifyStatus Then
                        ' This check uses Site.Version.jkm rather than
                        ' RequestManager.SharePointVersion. VerifyExisting moves _status to
                        ' Verified or Error, so later reads keep the same table until ResetStatus.
                        If Me.Site.Version.jkm >= 2 Then
                            VerifyModernItem()
                        Else
                            VerifyExisting()
                        End If
                    End If
                End If
                Return Me._values
            End Get
        End Property

        Public ReadOnly Property Created() As DateTime
            Get
                ' MinValue marks the value as unread, and TryParse writes MinValue on failure. A
                ' missing or unparseable value is therefore looked up again on the next read.
                If Me._created = DateTime.MinValue Then
                    Dim values As Hashtable = Nothing
                    Try
                        values = RawProperties
                        If values IsNot Nothing Then
                            ' On SharePoint2003 sites the ekp value is parsed with the invariant
                            ' culture and treated as UTC. Other versions parse the ebq value with
                            ' the culture of the list's LocaleId and no style adjustments.
                            If Me.Site.Version.jkm = SPVersionFamily.SharePoint2003 AndAlso values.ContainsKey(ResourceStrings.ekp()) Then
                                DateTime.TryParse(CStr(values(ResourceStrings.ekp())), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, Me._created)
                            ElseIf values.ContainsKey(ResourceStrings.ebq()) Then
                                Dim culture As New CultureInfo(Me.ListContext.LocaleId, False)
                                DateTime.TryParse(CStr(values(ResourceStrings.ebq())), culture, DateTimeStyles.None, Me._created)
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.hao(), ex.Message)
                        ' After an exception the current UTC time is stored. The getter does not
                        ' read it again, because the value is no longer MinValue.
                        Me._created = DateTime.UtcNow
                    Finally
                        values = Nothing
                    End Try
                End If
                Return Me._created
            End Get
        End Property

        Public ReadOnly Property Modified() As DateTime
            Get
                If Me._modified = DateTime.MinValue Then
                    Dim values As Hashtable = Nothing
                    Try
                        values = RawProperties
                        If values IsNot Nothing Then
                            ' Sources are tried in order: the eko value on SharePoint2003
                            ' (invariant culture, UTC), then ebs with the list culture, then eko
                            ' with the list culture.
                            If Me.Site.Version.jkm = SPVersionFamily.SharePoint2003 AndAlso values.ContainsKey(ResourceStrings.eko()) Then
                                DateTime.TryParse(CStr(values(ResourceStrings.eko())), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, Me._modified)
                            ElseIf values.ContainsKey(ResourceStrings.ebs()) Then
                                Dim culture As New CultureInfo(Me.ListContext.LocaleId, False)
                                DateTime.TryParse(CStr(values(ResourceStrings.ebs())), culture, DateTimeStyles.None, Me._modified)
                                Try
                                    Dim tempDateModified As DateTime = DateTime.Parse(CStr(values(ResourceStrings.ebs())), culture, DateTimeStyles.None)
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.hhk(), ex.Message)
                                End Try
                                ' If TryParse left MinValue, a strict Parse is attempted so the
                                ' failure is logged under hhl together with the current value.
                                ' _modified then stays MinValue and is retried on the next read.
                                If Me._modified = DateTime.MinValue Then
                                    Try
                                        Me._modified = DateTime.Parse(CStr(values(ResourceStrings.ebs())), culture, DateTimeStyles.None)
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.hhl(), Me._modified, ex.Message)
                                    End Try
                                End If
                            ElseIf values.ContainsKey(ResourceStrings.eko()) Then
                                Dim culture As New CultureInfo(Me.ListContext.LocaleId, False)
                                DateTime.TryParse(CStr(values(ResourceStrings.eko())), culture, DateTimeStyles.None, Me._modified)
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.han(), ex.Message)
                        Me._modified = DateTime.UtcNow
                    Finally
                        values = Nothing
                    End Try
                End If
                Return Me._modified
            End Get
        End Property

        Public ReadOnly Property AuthorName() As String
            Get
                ' An empty string marks the value as unread. A missing key, or a caught exception
                ' (which also stores an empty string), means the next read queries RawProperties
                ' again.
                If Me._authorName = String.Empty Then
                    Dim values As Hashtable = Nothing
                    Try
                        values = RawProperties
                        If values IsNot Nothing AndAlso values.ContainsKey(ResourceStrings.ebp()) Then
                            Me._authorName = values(ResourceStrings.ebp()).ToString()
                            ' Values without ResourceStrings.dzf() are passed to
                            ' Site.LookupAccountName with the DisplayName query type. Values that
                            ' contain it are returned as stored.
                            If Not Me._authorName.Contains(ResourceStrings.dzf()) Then
                                Me._authorName = Me.Site.LookupAccountName(Me._authorName, UserNameQueryType.DisplayName)
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.ebp(), ex.Message)
                        Me._authorName = ""
                    Finally
                        values = Nothing
                    End Try
                End If
                Return Me._authorName
            End Get
        End Property

        Public ReadOnly Property EditorName() As String
            Get
                ' Follows the same rules as AuthorName, using the ebr value and logging failures
                ' under ham.
                If Me._editorName = String.Empty Then
                    Dim values As Hashtable = Nothing
                    Try
                        values = RawProperties
                        If values IsNot Nothing AndAlso values.ContainsKey(ResourceStrings.ebr()) Then
                            Me._editorName = values(ResourceStrings.ebr()).ToString()
                            If Not Me._editorName.Contains(ResourceStrings.dzf()) Then
                                Me._editorName = Me.Site.LookupAccountName(Me._editorName, UserNameQueryType.DisplayName)
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.ham(), ex.Message)
                        Me._editorName = ""
                    Finally
                        values = Nothing
                    End Try
                End If
                Return Me._editorName
            End Get
        End Property

        Public ReadOnly Property AuthorId() As String
            Get
                Return Me._authorId
            End Get
        End Property

        Public ReadOnly Property EditorId() As String
            Get
                Return Me._editorId
            End Get
        End Property

        Public ReadOnly Property ContentTypeId() As String
            Get
                ' Nothing marks the value as unread. A missing enr key leaves Nothing, so the next
                ' read retries, while an exception caches an empty string.
                If Me._contentTypeId Is Nothing Then
                    Dim values As Hashtable = Nothing
                    Try
                        values = RawProperties
                        If values IsNot Nothing AndAlso values.ContainsKey(ResourceStrings.enr()) Then
                            Me._contentTypeId = values(ResourceStrings.enr()).ToString()
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.gwh(), ex.Message)
                        Me._contentTypeId = ""
                    Finally
                        values = Nothing
                    End Try
                End If
                Return Me._contentTypeId
            End Get
        End Property

        Public ReadOnly Property ParentFolder() As ContentTypeInfo
            Get
                ' Resolves a ContentTypeInfo by passing the eqq text to
                ' ListDefinition.FindContentTypeByName, and caches it. A Nothing result is looked
                ' up again on the next read, and an exception also leaves Nothing.
                If Me._contentType Is Nothing Then
                    Dim values As Hashtable = Nothing
                    Try
                        If Me.Site.RequestManager.SharePointVersion >= 2 Then
                            ' On SharePointVersion 2 and above the text is cached in
                            ' _contentTypeText, and the lookup runs even when that text is still
                            ' empty. Older versions look up only when the eqq key is present.
                            If String.IsNullOrEmpty(Me._contentTypeText) Then
                                values = RawProperties
                                If values IsNot Nothing AndAlso values.ContainsKey(ResourceStrings.eqq()) Then
                                    Me._contentTypeText = values(ResourceStrings.eqq()).ToString()
                                End If
                            End If
                            Me._contentType = Me._list.FindContentTypeByName(Me._contentTypeText)
                        Else
                            values = RawProperties
                            If values IsNot Nothing AndAlso values.ContainsKey(ResourceStrings.eqq()) Then
                                Dim typeName As String = values(ResourceStrings.eqq()).ToString()
                                Me._contentType = Me._list.FindContentTypeByName(typeName)
                            End If
                        End If
                    Catch ex As Exception
                        Me._contentType = Nothing
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.enr(), ex.Message)
                    Finally
                        values = Nothing
                    End Try
                End If
                Return Me._contentType
            End Get
        End Property

        Public ReadOnly Property ContentTypeName() As String
            Get
                ' Nothing marks the value as unread. The ele value is cached once found, and an
                ' exception caches an empty string.
                If Me._contentTypeName Is Nothing Then
                    Dim values As Hashtable = Nothing
                    Try
                        values = RawProperties
                        If values IsNot Nothing AndAlso values.ContainsKey(ResourceStrings.ele()) Then
                            Me._contentTypeName = values(ResourceStrings.ele()).ToString()
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.gwg(), ex.Message)
                        Me._contentTypeName = ""
                    Finally
                        values = Nothing
                    End Try
                End If
                Return Me._contentTypeName
            End Get
        End Property

        Public ReadOnly Property FileName() As String
            Get
                ' A present ent key with a Nothing value caches an empty string. A missing key
                ' leaves Nothing, so the next read retries.
                If Me._fileName Is Nothing Then
                    Dim values As Hashtable = Nothing
                    Try
                        values = RawProperties
                        If values IsNot Nothing AndAlso values.ContainsKey(ResourceStrings.ent()) Then
                            If values(ResourceStrings.ent()) IsNot Nothing Then
                                Me._fileName = values(ResourceStrings.ent()).ToString()
                            Else
                                Me._fileName = String.Empty
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.hhj(), ex.Message)
                        Me._fileName = ""
                    Finally
                        values = Nothing
                    End Try
                End If
                Return Me._fileName
            End Get
        End Property

        Public ReadOnly Property DueDate() As DateTime
            Get
                ' Read only when Version.jkm is at least 1. Above 1, the eoa value is parsed with
                ' the current thread culture; at exactly 1, it is parsed with the invariant
                ' culture as UTC. A failed parse leaves MinValue for a retry, and an exception
                ' caches UtcNow.
                If Me._dueDate = DateTime.MinValue Then
                    Dim values As Hashtable = Nothing
                    Try
                        values = RawProperties
                        If values IsNot Nothing AndAlso Me.Site.Version.jkm >= 1 AndAlso values.ContainsKey(ResourceStrings.eoa()) Then
                            If Me.Site.Version.jkm > 1 Then
                                DateTime.TryParse(CStr(values(ResourceStrings.eoa())), Me._dueDate)
                            Else
                                DateTime.TryParse(CStr(values(ResourceStrings.eoa())), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, Me._dueDate)
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.eoa(), ex.Message)
                        Me._dueDate = DateTime.UtcNow
                    Finally
                        values = Nothing
                    End Try
                End If
                Return Me._dueDate
            End Get
        End Property

        Public Property Notes() As String
            Get
                Return Me._notes
            End Get
            Set(ByVal value As String)
                Me._notes = value
            End Set
        End Property

        Public ReadOnly Property AuthorLookup() As String
            Get
                Return Me._authorLookup
            End Get
        End Property

        Public ReadOnly Property EditorLookup() As String
            Get
                Return Me._editorLookup
            End Get
        End Property

        Public ReadOnly Property SourceXml() As XmlElement
            Get
                Return Me._sourceXml
            End Get
        End Property

        Public ReadOnly Property Site() As SharePointWeb
            Get
                ' Every site-level call goes through the list definition's Context, so each
                ' constructor must receive a list that is not Nothing.
                Return Me._list.Context
            End Get
        End Property

        Public ReadOnly Property RequestManager() As SharePointConnection Implements IRemoteObject.RequestManager
            Get
                Return Me.Site.RequestManager
            End Get
        End Property

        Public ReadOnly Property ListContext() As ListDefinition
            Get
                Return Me._list
            End Get
        End Property

        Public Sub FetchItemIdFor(ByVal item As RemoteListItem, ByRef foundId As Integer)
            ' Runs FetchItemId on the given item, not on this one, and drops its Boolean result.
            ' foundId receives the parsed number, or 0.
            item.FetchItemId(foundId)
        End Sub

        ''' <summary>
        ''' Reduces FullPath to a list-relative path. It strips RelativeFolderPath when Version.jkm
        ''' is above 1 (ParentFolder otherwise), then one leading Ψ; e.g. prefix P and full path
        ''' PΨaΨb give aΨb. Unlike VerifyAndInitialize, it leaves _leafName and _queryParams alone,
        ''' and it calls RequestClient.ahb only when _status is not already Verified.
        ''' </summary>
        Friend Sub VerifyExisting()
            Try
                ' The timestamp is refreshed even when the call below is skipped because the item
                ' is already Verified.
                Me._timeVerified = DateTime.Now
                Dim path As String = Me.FullPath
                Dim prefix As String = String.Empty
                If Me.ListContext.Context.Version.jkm > 1 Then
                    prefix = Me.ListContext.RelativeFolderPath
                Else
                    prefix = Me.ListContext.ParentFolder
                End If
                If Me.FullPath.StartsWith(prefix, StringComparison.InvariantCultureIgnoreCase) Then
                    path = Me.FullPath.Substring(prefix.Length)
                End If
                If path.StartsWith(ResourceStrings.Ψ()) Then
                    path = path.Substring(1)
                End If
                If Me._status <> RemoteObjectStatus.Verified Then
                    ' The Boolean from RequestClient.ahb alone decides between Verified and Error.
                    ' The call receives the site URL, the reduced path and the _values table.
                    If Me.Site.RequestManager.RequestClient.ahb(Me.Site.SiteUrl, path, Me._values) Then
                        Me._status = RemoteObjectStatus.Verified
                    Else
                        Me._status = RemoteObjectStatus.Error
                    End If
                End If
            Catch ex As Exception
                Me._status = RemoteObjectStatus.Error
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.gyj(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Reduces the path the same way as VerifyExisting, but always calls RequestClient.ahb. It
        ''' then resets _leafName from the reduced path and drops the fjp query parameter. Any
        ''' exception, including one from a Nothing _queryParams, marks the item Error and is
        ''' logged.
        ''' </summary>
        Friend Sub VerifyAndInitialize()
            Try
                Me._timeVerified = DateTime.Now
                Dim path As String = Me.FullPath
                Dim prefix As String = String.Empty
                If Me.ListContext.Context.Version.jkm > 1 Then
                    prefix = Me.ListContext.RelativeFolderPath
                Else
                    prefix = Me.ListContext.ParentFolder
                End If
                If Me.FullPath.StartsWith(prefix, StringComparison.InvariantCultureIgnoreCase) Then
                    path = Me.FullPath.Substring(prefix.Length)
                End If
                If path.StartsWith(ResourceStrings.Ψ()) Then
                    path = path.Substring(1)
                End If
                If Me.Site.RequestManager.RequestClient.ahb(Me.Site.SiteUrl, path, Me._values) Then
                    Me._status = RemoteObjectStatus.Verified
                Else
                    Me._status = RemoteObjectStatus.Error
                End If
                ' The leaf becomes the text after the last ResourceStrings.Ψ() of the reduced
                ' path, e.g. aΨb gives b. A path without the separator is used whole.
                If Me._values IsNot Nothing Then
                    Me._leafName = path.Substring(path.LastIndexOf(ResourceStrings.Ψ()) + 1)
                End If
                Me._queryParams.Remove(ResourceStrings.fjp())
            Catch ex As Exception
                Me._status = RemoteObjectStatus.Error
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.gwm(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Fills the item from two dictionaries: values holds text and objects holds the matching
        ''' raw objects (user values, string arrays, dates), both keyed by field name. Each pair is
        ''' converted by field type into _fieldValues, and a failing pair is logged and skipped. A
        ''' failure in the steps after the loop skips every later step, including setting _status to
        ''' Verified.
        ''' </summary>
        Friend Sub LoadFromValues(ByVal values As Dictionary(Of String, String), ByVal objects As Dictionary(Of String, Object))
            Dim path As String
            Dim field As FieldDefinition
            Dim value As String
            Try
                If Me._values Is Nothing Then
                    Me._values = New Hashtable()
                End If
                If Me._fieldValues Is Nothing Then
                    Me._fieldValues = New Hashtable()
                End If
                For Each pair As KeyValuePair(Of String, String) In values
                    Try
                        If pair.Value IsNot Nothing Then
                            ' A key that Fields cannot resolve ends in an exception, which the
                            ' per-pair Try logs before moving on.
                            field = Me.ListContext.Fields(pair.Key)
                            value = String.Empty
                            value = pair.Value
                            Select Case field.TypeName
                                Case ResourceStrings.Ί()
                                    ' Single user field: the object must be present, because the
                                    ' dictionary indexer throws for a missing key. For ebp and
                                    ' ebr, the lookup id is also kept as the author or editor id
                                    ' and the raw text as the lookup string. In every case the
                                    ' stored value becomes the account name for that id.
                                    Dim userValue As Microsoft.SharePoint.Client.FieldUserValue = CType(objects(field.Name), Microsoft.SharePoint.Client.FieldUserValue)
                                    value = String.Empty
                                    If String.Equals(field.Name, ResourceStrings.ebp(), StringComparison.InvariantCultureIgnoreCase) Then
                                        Me._authorId = userValue.LookupId.ToString()
                                        value = Me.Site.LookupAccountName(CStr(userValue.LookupId))
                                        Me._authorLookup = pair.Value
                                    ElseIf String.Equals(field.Name, ResourceStrings.ebr(), StringComparison.InvariantCultureIgnoreCase) Then
                                        Me._editorId = userValue.LookupId.ToString()
                                        value = Me.Site.LookupAccountName(CStr(userValue.LookupId))
                                        Me._editorLookup = pair.Value
                                    ElseIf userValue IsNot Nothing Then
                                        value = Me.Site.LookupAccountName(CStr(userValue.LookupId))
                                    End If
                                Case ResourceStrings.Ό()
                                    Dim rawUsers As Object = objects(field.Name)
                                    value = String.Empty
                                    If rawUsers IsNot Nothing Then
                                        ' Each user becomes an account name followed by
                                        ' ResourceStrings.env(), e.g. ids 3 and 8 give name3 env
                                        ' name8 env. An absent object leaves the value empty.
                                        Dim users As Microsoft.SharePoint.Client.FieldUserValue() = CType(rawUsers, Microsoft.SharePoint.Client.FieldUserValue())
                                        For Each user As Microsoft.SharePoint.Client.FieldUserValue In users
                                            Dim account As String = Me.Site.LookupAccountName(CStr(user.LookupId))
                                            If value = String.Empty Then
                                                value = account & ResourceStrings.env()
                                            Else
                                                value = value & account & ResourceStrings.env()
                                            End If
                                        Next
                                    End If
                                Case ResourceStrings.egz()
                                    Dim rawChoices As Object = objects(field.Name)
                                    value = String.Empty
                                    If rawChoices IsNot Nothing Then
                                        ' Choices are joined with ResourceStrings.Α() before,
                                        ' between and after them, e.g. {x, y} becomes Α x Α y Α.
                                        Dim choices As String() = CType(rawChoices, String())
                                        For Each choice As String In choices
                                            If value = String.Empty Then
                                                value = choice & ResourceStrings.Α()
                                            Else
                                                value = value & choice & ResourceStrings.Α()
                                            End If
                                        Next
                                        value = ResourceStrings.Α() & value
                                    End If
                                Case ResourceStrings.eta()
                                    Dim dateValue As DateTime = DateTime.MinValue
                                    ' The date comes from objects, not from the text in values.
                                    ' For the fjc static name the text value is kept as sent.
                                    ' Other dates are formatted with the DateTimeFormat of the
                                    ' list's LocaleId, and MinValue gives an empty string.
                                    objects.TryGetValue(field.Name, dateValue)
                                    Try
                                        If dateValue <> DateTime.MinValue Then
                                            If String.Equals(field.StaticName, ResourceStrings.fjc(), StringComparison.InvariantCultureIgnoreCase) Then
                                                value = values(field.Name)
                                            Else
                                                value = dateValue.ToString(New CultureInfo(Me.ListContext.LocaleId).DateTimeFormat)
                                            End If
                                        Else
                                            value = String.Empty
                                        End If
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.hhg(), pair.Key, value)
                                    End Try
                                Case ResourceStrings.gwy(), ResourceStrings.ezd(), ResourceStrings.gwz(), ResourceStrings.fiv(), ResourceStrings.Ύ(), ResourceStrings.jwi(), ResourceStrings.gxd()
                                    ' These field types take their text from objects rather than
                                    ' from values. A missing key clears the value, and the
                                    ' empty-value step below then tries once more.
                                    objects.TryGetValue(field.Name, value)
                            End Select

                            ' Any type that produced an empty value gets a second attempt from
                            ' objects. Errors there are ignored and the value stays empty.
                            If String.IsNullOrEmpty(value) Then
                                Try
                                    objects.TryGetValue(field.Name, value)
                                Catch ex As Exception
                                End Try
                            End If

                            ' The content type field is stored only when the list knows a content
                            ' type of that name; in that case its axx is also written under the
                            ' enr key. A later enr pair then fails on Add and is logged. An
                            ' unknown name leaves the eqq field out of _fieldValues.
                            If String.Equals(field.Name, ResourceStrings.eqq(), StringComparison.InvariantCultureIgnoreCase) Then
                                Dim contentType As ContentTypeInfo = Me.ListContext.FindContentTypeByName(pair.Value)
                                If contentType IsNot Nothing Then
                                    Me._fieldValues(ResourceStrings.enr()) = contentType.axx
                                    Me._fieldValues.Add(pair.Key, value)
                                End If
                            Else
                                Me._fieldValues.Add(pair.Key, value)
                            End If
                        Else
                            ' A pair with a Nothing value still gets an entry, stored as an empty
                            ' string.
                            Me._fieldValues.Add(pair.Key, String.Empty)
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.gmb(), pair.Key, ex.Message)
                    End Try
                Next

                If Me._fieldValues IsNot Nothing Then
                    ' The leaf name is taken from the first non-empty value among ebl, eco and
                    ' ecp, in that order. If all are empty, the constructor's leaf stays.
                    If Me._fieldValues.ContainsKey(ResourceStrings.ebl()) AndAlso Not String.IsNullOrEmpty(CStr(Me._fieldValues(ResourceStrings.ebl()))) Then
                        Me._leafName = CStr(Me._fieldValues(ResourceStrings.ebl()))
                    ElseIf Me._fieldValues.ContainsKey(ResourceStrings.eco()) AndAlso Not String.IsNullOrEmpty(CStr(Me._fieldValues(ResourceStrings.eco()))) Then
                        Me._leafName = CStr(Me._fieldValues(ResourceStrings.eco()))
                    ElseIf Me._fieldValues.ContainsKey(ResourceStrings.ecp()) AndAlso Not String.IsNullOrEmpty(CStr(Me._fieldValues(ResourceStrings.ecp()))) Then
                        Me._leafName = CStr(Me._fieldValues(ResourceStrings.ecp()))
                    End If
                End If

                ' The values indexer throws when ebn is missing, which jumps to the outer Catch
                ' and skips the path, name-map, existence, clone and status steps. A present but
                ' non-numeric value leaves _itemId at 0.
                Integer.TryParse(values(ResourceStrings.ebn()), Me._itemId)

                ' Ensures an eco entry, copied from the ebl object. This runs after the leaf name
                ' was chosen, so it never changes _leafName.
                If Not Me._fieldValues.ContainsKey(ResourceStrings.eco()) Then
                    Me._fieldValues.Add(ResourceStrings.eco(), objects(ResourceStrings.ebl()).ToString())
                End If

                path = String.Empty
                ' The ebm value replaces _path as given, without a leading separator being added.
                If values.TryGetValue(ResourceStrings.ebm(), path) Then
                    Me._path = path
                End If

                ' Registers FullPath with the item id text in the list's FieldNameMap. The first
                ' item loaded for a path keeps its entry.
                If Not Me.ListContext.FieldNameMap.ContainsKey(Me.FullPath) Then
                    Me.ListContext.FieldNameMap.Add(Me.FullPath, Me.ItemId.ToString())
                End If

                Me._exists = Me._itemId > 0

                If Me._fieldValues IsNot Nothing Then
                    ' A shallow clone: later key changes in either table do not appear in the
                    ' other. The clone replaces whatever _values held before.
                    Me._values = CType(Me._fieldValues.Clone(), Hashtable)
                End If

                ' Marking the item Verified keeps ValuesByName from discarding the clone on its
                ' next read.
                Me._status = RemoteObjectStatus.Verified
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.gxl(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Errors from the ItemCollector constructor are logged here. That constructor stores this
        ''' item as the owner and runs InitializeQuery.
        ''' </summary>
        Friend Sub CreateCollector()
            Dim collector As ItemCollector
            Try
                collector = New ItemCollector(Me)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.gwk(), ex.Message)
            Finally
                collector = Nothing
            End Try
        End Sub

        Public Sub SubmitRequest(ByVal handler As IAssignmentHandler)
            ' Passes the site, the list id and the item id as text to ModernCollector.uu. ItemId
            ' is 0 unless LoadFromValues parsed one.
            RequestManager.ModernCollector.uu(handler, Me.Site, Me.ListContext.ListId, Me.ItemId.ToString())
        End Sub

        ''' <summary>
        ''' Makes a path list-relative by removing the list's ParentFolder prefix
        ''' (case-insensitive), then one leading ResourceStrings.Ψ(). A path outside the folder
        ''' loses only that leading separator.
        ''' </summary>
        Private Function ToListRelativePath(ByVal path As String) As String
            Dim result As String = path
            If path.StartsWith(Me.ListContext.ParentFolder, StringComparison.InvariantCultureIgnoreCase) Then
                result = path.Substring(Me._list.ParentFolder.Length)
            End If
            If result.StartsWith(ResourceStrings.Ψ()) Then
                result = result.Substring(1)
            End If
            Return result
        End Function

        ''' <summary>
        ''' The progress and end callbacks of both collect interfaces do nothing in this class.
        ''' </summary>
        Public Sub OnPrepareCollect(ByVal total As Integer) Implements IListCollectSink.OnPrepareCollect
        End Sub

        Public Sub OnEndCollect() Implements IListCollectSink.OnEndCollect
        End Sub

        Public Sub OnPrepareCollect() Implements ICollectListener.OnPrepareCollect
        End Sub

        Public Sub OnCollect(ByVal result As CollectResult2) Implements IListCollectSink.OnCollect
            If TypeOf result Is CollectResultData Then
                Dim data As CollectResultData = CType(result, CollectResultData)
                If data.iyt Then
                    Return
                End If
            ElseIf TypeOf result Is CollectedNode Then
                Dim isItem As Boolean
                Dim element As XmlElement
                Dim node As CollectedNode = CType(result, CollectedNode)
                element = node.izd
                isItem = False
                If element.HasAttribute(ResourceStrings.ggw()) Then
                    Dim category As String = element.Attributes(ResourceStrings.ggw()).Value
                    isItem = category.EndsWith(ResourceStrings.ggz())
                ElseIf element.HasAttribute(ResourceStrings.ggx()) Then
                    isItem = Not element.HasAttribute(ResourceStrings.ggx())
                Else
                    isItem = False
                End If
                If isItem Then
                End If
            End If
        End Sub

        Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements ICollectListener.OnEndCollect
        End Sub

        Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements ICollectListener.OnNotify
        End Sub

        Public ReadOnly Property RelativeUrl As String Implements IListCollectSink.RelativeUrl
            Get
                ' Returns the stored _path as it is, without the ParentFolder prefix that FullPath
                ' adds.
                Return Me._path
            End Get
        End Property

        Public ReadOnly Property Url As String Implements IListCollectSink.Url
            Get
                Return Me._list.Context.SiteUrl
            End Get
        End Property

        Public ReadOnly Property ListGuid As Guid Implements IListCollectSink.ListGuid
            Get
                Return Me._list.ListId
            End Get
        End Property

        Public ReadOnly Property ViewGuid As Guid Implements IListCollectSink.ViewGuid
            Get
                Return Guid.Empty
            End Get
        End Property

        Public ReadOnly Property ViewQuery As ConnectionSettings Implements IListCollectSink.ViewQuery
            Get
                ' Builds the Domain text by placing every list field name, quoted by
                ' StringFormat.Quotes, between ResourceStrings.frk() and frl(). A list with no
                ' fields gives an empty Domain.
                Dim query As New ConnectionSettings()
                Dim builder As New StringBuilder()
                For Each field As FieldDefinition In Me._list.Fields
                    builder.Append(ResourceStrings.frk() & StringFormat.Quotes(field.Name) & ResourceStrings.frl())
                Next
                query.Domain = builder.ToString()
                Return query
            End Get
        End Property

        Public ReadOnly Property CollectFolderOnly As Boolean Implements IListCollectSink.CollectFolderOnly
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property CollectResultType As RequestResultType Implements IListCollectSink.CollectResultType
            Get
                Return Me._resultType
            End Get
        End Property

        Private Sub SetDefaults()
            ' Gives path and leaf a non-Nothing starting value, since the XML row may supply
            ' neither.
            _path = String.Empty
            _leafName = String.Empty
        End Sub

        ''' <summary>
        ''' Get meta data of current document
        ''' </summary>
        Private Sub LoadFromXml(ByVal xml As XmlElement)
            'Save xml for later usage
            Me._sourceXml = xml

            'Set relative url
            If xml.HasAttribute(ResourceStrings.gxm()) Then
                ' Keeps the text after the first '#' and puts ResourceStrings.Ψ() in front, e.g.
                ' 7#DocsΨa becomes ΨDocsΨa. Without a '#', IndexOf returns -1 and the whole value
                ' is kept.
                _path = xml.Attributes(ResourceStrings.gxm()).Value
                _path = ResourceStrings.Ψ() & _path.Substring(_path.IndexOf("#"c) + 1)
            ElseIf xml.HasAttribute(ResourceStrings.gxn()) Then
                ' The gxn attribute is used as given, with no separator added.
                _path = xml.Attributes(ResourceStrings.gxn()).Value
            End If

            If xml.HasAttribute(ResourceStrings.gxo()) Then
                _leafName = xml.Attributes(ResourceStrings.gxo()).Value
                ' Uses the same '#' rule as the path: only the text after the first '#' is kept.
                _leafName = _leafName.Substring(_leafName.IndexOf("#"c) + 1)
            ElseIf xml.HasAttribute(ResourceStrings.hhf()) Then
                _leafName = xml.Attributes(ResourceStrings.hhf()).Value
            ElseIf xml.HasAttribute(ResourceStrings.gxq()) Then
                _leafName = xml.Attributes(ResourceStrings.gxq()).Value
            End If

            If xml.HasAttribute(ResourceStrings.gxv()) Then
                Me._authorId = xml.Attributes(ResourceStrings.gxv()).Value
                ' The id is the trimmed text before the first ResourceStrings.env(). The attribute
                ' must contain that marker; otherwise Substring gets a length of -1 and the
                ' exception propagates out of LoadFromXml.
                Me._authorId = Me._authorId.Substring(0, Me._authorId.IndexOf(ResourceStrings.env())).Trim()
            End If
            If xml.HasAttribute(ResourceStrings.gxw()) Then
                Me._editorId = xml.Attributes(ResourceStrings.gxw()).Value
                Me._editorId = Me._editorId.Substring(0, Me._editorId.IndexOf(ResourceStrings.env())).Trim()
            End If

            ' Existing field values are cleared, so a reload through ItemCollector reflects only
            ' the new row.
            If Me._fieldValues Is Nothing Then
                Me._fieldValues = New Hashtable()
            Else
                Me._fieldValues.Clear()
            End If

            ' Must come before the field loop. VerifyStatus reads ValuesByName, which creates
            ' _values and may run VerifyExisting or VerifyModernItem, so the ContainsKey and
            ' indexer calls below have a table. It also sets _exists from that result.
            VerifyStatus()

            For Each field As FieldDefinition In Me.ListContext.Fields
                ' Each field is read from the attribute named ResourceStrings.frj() plus the field
                ' name, HTML-decoded; the display attribute is built the same way from the field's
                ' ListTitle. Both tables get a key for every field, so fields missing from the row
                ' end up as empty strings.
                Dim attributeName As String = HttpUtility.HtmlDecode(ResourceStrings.frj() & field.Name)
                Dim internalName As String = RpcText.GetRpcInternalName(field.Name)
                Dim displayAttribute As String = HttpUtility.HtmlDecode(ResourceStrings.frj() & field.ListTitle)
                If Not Me._fieldValues.ContainsKey(field.Name) Then
                    Me._fieldValues.Add(field.Name, Nothing)
                End If
                If Not Me._values.ContainsKey(internalName) Then
                    Me._values.Add(internalName, Nothing)
                End If
                If xml.HasAttribute(attributeName) Then
                    ' The gxy attribute holds a number that GetChoiceLabel turns into a label.
                    ' CInt throws for non-numeric text, and the exception leaves the method.
                    If attributeName = ResourceStrings.gxy() Then
                        Dim idText As String = xml.Attributes(attributeName).Value
                        Me._fieldValues(field.Name) = Me.ListContext.GetChoiceLabel(CInt(idText))
                        Me._values(internalName) = Me.ListContext.GetChoiceLabel(CInt(idText))
                    Else
                        Dim fieldType As String = field.TypeName
                        Dim value As String = xml.Attributes(attributeName).Value
                        Select Case fieldType
                            ' The raw attribute is stored first. If verification already put a
                            ' non-empty value under the internal name, that text wins after fja
                            ' and fiz are both replaced by fir, and it is written to both tables.
                            Case ResourceStrings.fiv(), ResourceStrings.fgh()
                                Me._fieldValues(field.Name) = value
                                If ValuesByName IsNot Nothing Then
                                    Dim key As String = RpcText.GetRpcInternalName(field.Name)
                                    If ValuesByName.ContainsKey(key) Then
                                        Dim text As String = CStr(ValuesByName(key))
                                        If text IsNot Nothing AndAlso text <> String.Empty Then
                                            text = text.Replace(ResourceStrings.fja(), ResourceStrings.fir())
                                            text = text.Replace(ResourceStrings.fiz(), ResourceStrings.fir())
                                            ValuesByName(key) = text
                                            Me._fieldValues(field.Name) = text
                                        End If
                                    End If
                                End If
                            ' Dates are stripped with StripPrefix and parsed by DateParser.aik
                            ' with the list culture. For the fjc static name the value is shifted
                            ' by -(TimeZoneOffset - 60) minutes and only the short date pattern is
                            ' kept; e.g. an offset of 120 moves it back 60 minutes. Other dates
                            ' use the culture's default format.
                            Case ResourceStrings.eta()
                                value = ResourceLinkRewriter.StripPrefix(value)
                                Dim culture As New CultureInfo(Me.ListContext.LocaleId, False)
                                Dim dateValue As DateTime = DateParser.aik(value, culture)
                                If String.Equals(field.StaticName, ResourceStrings.fjc(), StringComparison.InvariantCultureIgnoreCase) Then
                                    dateValue = dateValue.AddMinutes(-(Me.ListContext.TimeZoneOffset - 60))
                                    Me._fieldValues(field.Name) = dateValue.ToString(culture.DateTimeFormat.ShortDatePattern)
                                    Me._values(internalName) = dateValue.ToString(culture.DateTimeFormat.ShortDatePattern)
                                Else
                                    Me._fieldValues(field.Name) = dateValue.ToString(culture.DateTimeFormat)
                                    Me._values(internalName) = dateValue.ToString(culture.DateTimeFormat)
                                End If
                                ' And evaluates both sides. When jkm is 1 or above, the date of
                                ' the ebs field is also copied to the fjj key.
                                If Me._list.Context.Version.jkm >= 1 And field.Name.Equals(ResourceStrings.ebs(), StringComparison.InvariantCultureIgnoreCase) Then
                                    ValuesByName(ResourceStrings.fjj()) = dateValue.ToString(culture.DateTimeFormat)
                                End If
                            Case ResourceStrings.gvj(), ResourceStrings.fqf()
                                Me._fieldValues(field.Name) = ResourceLinkRewriter.StripPrefix(value)
                                Me._values(internalName) = ResourceLinkRewriter.StripPrefix(value)
                            ' gve fields keep the stripped text in _fieldValues only. When their
                            ' LookupList equals the eta type name, the text is reparsed as a date
                            ' in the list culture and also written through ValuesByName. Otherwise
                            ' _values keeps whatever verification or the Nothing seed left there.
                            Case ResourceStrings.gve()
                                value = ResourceLinkRewriter.StripPrefix(value)
                                Me._fieldValues(field.Name) = value
                                If field.LookupList = ResourceStrings.eta() Then
                                    Dim culture As New CultureInfo(Me.ListContext.LocaleId, False)
                                    Dim dateValue As DateTime = DateParser.aik(value, culture)
                                    Me._fieldValues(field.Name) = dateValue.ToString(culture.DateTimeFormat)
                                    If ValuesByName IsNot Nothing Then
                                        ValuesByName(RpcText.GetRpcInternalName(field.Name)) = dateValue.ToString(culture.DateTimeFormat)
                                    End If
                                End If
                            ' For ebr and ebp, the text after the ResourceStrings.edz() marker is
                            ' kept as the editor or author lookup. For every user field, the
                            ' stored value becomes the result of ResolveDisplayValue. On
                            ' SharePoint2007 the editor and author values are also copied to the
                            ' fji and fjh keys.
                            Case ResourceStrings.Ί()
                                If field.Name.Equals(ResourceStrings.ebr(), StringComparison.InvariantCultureIgnoreCase) Then
                                    Me._editorLookup = value.Substring(value.IndexOf(ResourceStrings.edz()) + 1)
                                End If
                                If field.Name.Equals(ResourceStrings.ebp(), StringComparison.InvariantCultureIgnoreCase) Then
                                    Me._authorLookup = value.Substring(value.IndexOf(ResourceStrings.edz()) + 1)
                                End If
                                value = ResolveDisplayValue(value)
                                Me._fieldValues(field.Name) = value
                                If ValuesByName IsNot Nothing Then
                                    ValuesByName(RpcText.GetRpcInternalName(field.Name)) = value
                                    If Me._list.Context.Version.jkm = SPVersionFamily.SharePoint2007 And field.Name.Equals(ResourceStrings.ebr(), StringComparison.InvariantCultureIgnoreCase) Then
                                        ValuesByName(ResourceStrings.fji()) = value
                                    End If
                                    If Me._list.Context.Version.jkm = SPVersionFamily.SharePoint2007 And field.Name.Equals(ResourceStrings.ebp(), StringComparison.InvariantCultureIgnoreCase) Then
                                        ValuesByName(ResourceStrings.fjh()) = value
                                    End If
                                End If
                            Case ResourceStrings.Ό()
                                ' ResolveLookupIds turns the ids into resolved account names, and
                                ' ids that do not resolve are dropped.
                                value = ResolveLookupIds(value)
                                Me._fieldValues(field.Name) = value
                                If ValuesByName IsNot Nothing Then
                                    ValuesByName(RpcText.GetRpcInternalName(field.Name)) = value
                                End If
                            ' Escaped with EscapeRpcValue before storing. On SharePoint2003 the
                            ' eko field is also copied to fjj.
                            Case ResourceStrings.dyw()
                                value = ResourceLinkRewriter.EscapeRpcValue(value)
                                Me._fieldValues(field.Name) = value
                                If ValuesByName IsNot Nothing Then
                                    ValuesByName(RpcText.GetRpcInternalName(field.Name)) = value
                                    If Me._list.Context.Version.jkm = SPVersionFamily.SharePoint2003 And field.Name.Equals(ResourceStrings.eko(), StringComparison.InvariantCultureIgnoreCase) Then
                                        ValuesByName(ResourceStrings.fjj()) = value
                                    End If
                                End If
                            Case ResourceStrings.dyx()
                                value = ResourceLinkRewriter.JoinRpcValues(value)
                                Me._fieldValues(field.Name) = value
                                If ValuesByName IsNot Nothing Then
                                    ValuesByName(RpcText.GetRpcInternalName(field.Name)) = value
                                End If
                            ' The raw value goes to _fieldValues. The display attribute, when
                            ' present, goes into _values under the internal name of the field's
                            ' ListTitle, not of its Name.
                            Case ResourceStrings.gyh()
                                Me._fieldValues(field.Name) = value
                                If xml.HasAttribute(displayAttribute) Then
                                    value = xml.Attributes(displayAttribute).Value
                                    Me._values(RpcText.GetRpcInternalName(field.ListTitle)) = value
                                End If
                            ' Term values: the escaped text goes to _fieldValues, and ValuesByName
                            ' gets the raw text, replaced by ResolveTermValue when a term id is
                            ' known. A GUID found in the previous verified value wins over one
                            ' extracted from the new text. With neither, the reference is logged
                            ' and the raw text stays.
                            Case ResourceStrings.Έ()
                                Dim termId As String = String.Empty
                                Dim escapedValue As String = String.Empty
                                escapedValue = ResourceLinkRewriter.EscapeRpcValue(value)
                                Me._fieldValues(field.Name) = escapedValue
                                Dim reference As String = String.Empty
                                Dim storedId As Guid = Guid.Empty
                                Dim parsedId As Guid = ResourceLinkRewriter.ExtractGuidReference(field, value, reference)
                                If ValuesByName IsNot Nothing Then
                                    Dim key As String = RpcText.GetRpcInternalName(field.Name)
                                    If ValuesByName.ContainsKey(key) Then
                                        Dim previous As String = CStr(ValuesByName(key))
                                        ValuesByName(key) = value
                                        If Not String.IsNullOrEmpty(previous) Then
                                            storedId = ResourceLinkRewriter.ParseTrailingGuid(previous)
                                        End If
                                    End If
                                    If storedId = Guid.Empty Then
                                        If parsedId = Guid.Empty Then
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.eeo(), ResourceStrings.Έ(), reference)
                                        Else
                                            termId = parsedId.ToString()
                                        End If
                                    Else
                                        termId = storedId.ToString()
                                    End If
                                    If Not String.IsNullOrEmpty(termId) Then
                                        ValuesByName(key) = field.ResolveTermValue(termId, escapedValue)
                                    End If
                                End If
                            Case ResourceStrings.Ή()
                                ' FormatFieldValues converts the text before it is stored in both
                                ' tables.
                                value = ResourceLinkRewriter.FormatFieldValues(field, value)
                                Me._fieldValues(field.Name) = value
                                If ValuesByName IsNot Nothing Then
                                    ValuesByName(internalName) = value
                                End If
                            Case Else
                                ' Other field types are stored unchanged in both tables.
                                Me._fieldValues(field.Name) = value
                                Me._values(internalName) = value
                        End Select
                    End If
                Else
                    ' Fields absent from the row become empty strings, replacing any verified
                    ' value in _values.
                    Me._fieldValues(field.Name) = String.Empty
                    Me._values(internalName) = String.Empty
                End If
            Next
            Me._loaded = True
        End Sub

        Public Function SetDateTimeKind(ByVal fieldName As String, ByVal kind As DateTimeKind) As Object
            ' Adds or replaces the DateTimeKind for a field name, recreating the dictionary if it
            ' was set to Nothing.
            If _dateKinds Is Nothing Then
                _dateKinds = New Dictionary(Of String, DateTimeKind)
            End If
            If Not _dateKinds.ContainsKey(fieldName) Then
                _dateKinds.Add(fieldName, kind)
            Else
                _dateKinds(fieldName) = kind
            End If
        End Function

        Public Function RegisterField(ByVal fieldName As String) As Object
            ' Adds a field name once and ignores repeats. The list is recreated if it was set to
            ' Nothing.
            If _requiredFields Is Nothing Then
                _requiredFields = New List(Of String)
            End If
            If Not _requiredFields.Contains(fieldName) Then
                _requiredFields.Add(fieldName)
            End If
        End Function

        Public Function SetQueryParam(ByVal fieldName As String, ByVal value As String) As String
            ' Stores a parameter and overwrites any earlier value of the same name. Creating the
            ' collection here also runs VerifyAndInitialize, so the first call on an item built
            ' without one verifies it. Every call is logged with its name and value.
            Try
                If Me._queryParams Is Nothing Then
                    Me._queryParams = New NameValueCollection()
                    VerifyAndInitialize()
                End If
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.hhe(), fieldName, value)
                ' On SharePointVersion below 2, four names are swapped for fixed ones: ebt to fjf,
                ' gch to gyu, gyv to gyw and gyx to gyy. Any other name becomes its RPC internal
                ' name, while the swapped names are not converted. Newer versions keep the name as
                ' given.
                If Me.Site.RequestManager.SharePointVersion < 2 Then
                    If String.Compare(ResourceStrings.ebt(), fieldName, True, CultureInfo.InvariantCulture) = 0 Then
                        fieldName = ResourceStrings.fjf()
                    ElseIf String.Compare(ResourceStrings.gch(), fieldName, True, CultureInfo.InvariantCulture) = 0 Then
                        fieldName = ResourceStrings.gyu()
                    ElseIf String.Compare(ResourceStrings.gyv(), fieldName, True, CultureInfo.InvariantCulture) = 0 Then
                        fieldName = ResourceStrings.gyw()
                    ElseIf String.Compare(ResourceStrings.gyx(), fieldName, True, CultureInfo.InvariantCulture) = 0 Then
                        fieldName = ResourceStrings.gyy()
                    ElseIf Me.Site.RequestManager.SharePointVersion < 2 Then
                        fieldName = RpcText.GetRpcInternalName(fieldName)
                    End If
                End If
                Me._queryParams.Set(fieldName, value)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.gzj(), ex.Message)
            End Try
        End Function

        Public Function SetQueryParamIfMissing(ByVal fieldName As String, ByVal value As String) As String
            ' Like SetQueryParam, but it writes only when no stored key equals the final name, and
            ' it does not log each call.
            Try
                If Me._queryParams Is Nothing Then
                    Me._queryParams = New NameValueCollection()
                    VerifyAndInitialize()
                End If
                If Me.Site.RequestManager.SharePointVersion < 2 Then
                    If String.Compare(ResourceStrings.ebt(), fieldName, True, CultureInfo.InvariantCulture) = 0 Then
                        fieldName = ResourceStrings.fjf()
                    ElseIf String.Compare(ResourceStrings.gch(), fieldName, True, CultureInfo.InvariantCulture) = 0 Then
                        fieldName = ResourceStrings.gyu()
                    ElseIf String.Compare(ResourceStrings.gyv(), fieldName, True, CultureInfo.InvariantCulture) = 0 Then
                        fieldName = ResourceStrings.gyw()
                    ElseIf String.Compare(ResourceStrings.gyx(), fieldName, True, CultureInfo.InvariantCulture) = 0 Then
                        fieldName = ResourceStrings.gyy()
                    End If
                End If
                ' Here the RPC conversion also applies to the four swapped names, unlike in
                ' SetQueryParam. The same input can therefore produce different keys in the two
                ' methods.
                If Me.Site.RequestManager.SharePointVersion < 2 Then
                    fieldName = RpcText.GetRpcInternalName(fieldName)
                End If
                ' An existing value is never replaced by this method. Presence is checked with
                ' Array.IndexOf over AllKeys.
                If Array.IndexOf(Me._queryParams.AllKeys, fieldName) = -1 Then
                    Me._queryParams.Set(fieldName, value)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.hhd(), ex.Message)
            End Try
        End Function

        Public Sub SetExtraParam(ByVal fieldName As String, ByVal value As String)
            ' These parameters are kept apart from _queryParams, and a repeated name replaces the
            ' earlier value.
            If _extraParams Is Nothing Then
                _extraParams = New NameValueCollection()
            End If
            _extraParams.Set(fieldName, value)
        End Sub

        Public Function CheckExists() As Boolean
            Dim result As Boolean
            ' For lists with BaseType 1 on SharePointVersion below 2, RequestClient.lDpGfZ is
            ' asked with the list-relative path. If that throws, SendCheckRequest is tried, and
            ' only if it also fails is the first exception's message rethrown as a new Exception.
            ' All other lists use SendCheckRequest directly.
            If Me.ListContext.BaseType = 1 AndAlso Me.Site.RequestManager.SharePointVersion < 2 Then
                Try
                    result = Me.Site.RequestManager.RequestClient.lDpGfZ(Me.Site.SiteUrl, ToListRelativePath(Me.FullPath))
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.hhc(), ex.Message)
                    If SendCheckRequest() Then
                        result = True
                    Else
                        Throw New Exception(ex.Message)
                    End If
                End Try
            Else
                Return SendCheckRequest()
            End If
            Return result
        End Function

        Public Function SendCheckRequest() As Boolean
            ' The existence check sends the leaf name in three fields and returns whatever SaveMetadata
            ' reports.
            Dim node As New ItemNode(Me.LeafName, Me.FullPath, Me.ParentItem, Me.ListContext)
            node.cap(ResourceStrings.enl(), Me.LeafName)
            node.cap(ResourceStrings.ebo(), ResourceStrings.jwe())
            node.cap(ResourceStrings.ebt(), Me.LeafName)
            ' Lists with TemplateType 108 get no content type fields (enr and eqq).
            If Me.ListContext.TemplateType <> 108 Then
                node.cap(ResourceStrings.enr(), ResourceStrings.fqe())
                node.cap(ResourceStrings.eqq(), ResourceStrings.hha())
            End If
            ' Only the hhb parameter is copied, as the leaf name followed by its HTML-encoded
            ' value. Other collected parameters are not added to the node.
            If Me._queryParams IsNot Nothing AndAlso Me._queryParams.Count > 0 Then
                For Each key As String In Me._queryParams
                    If String.Equals(ResourceStrings.hhb(), key, StringComparison.InvariantCultureIgnoreCase) Then
                        node.cap(ResourceStrings.hhb(), Me.LeafName & HttpUtility.HtmlEncode(Me._queryParams(key)))
                        Exit For
                    End If
                Next
            End If
            Return node.SaveMetadata()
        End Function

        Public Function CreateRequest() As ItemNode
            ' Builds an ItemNode named ResourceStrings.hgy() at _path followed by hgz(), with this
            ' item as its parent.
            Return New ItemNode(ResourceStrings.hgy(), Me._path & ResourceStrings.hgz(), Me, Me.ListContext)
        End Function

        Public Function TryRenameTo(ByVal newPath As String) As Boolean
            ' Both paths are made list-relative before RequestClient.ahk is called. Its Boolean is
            ' returned, and this object's state is left untouched.
            Return Me.Site.RequestManager.RequestClient.ahk(Me.Site.SiteUrl, ToListRelativePath(Me.FullPath), ToListRelativePath(newPath))
        End Function

        Public Function RenameTo(ByVal newName As String) As Boolean
            Dim path As String = Me.FullPath
            Dim newPath As String
            Dim trimmed As String
            ' Trailing '/' characters are trimmed first, so a folder path still yields its parent;
            ' e.g. PΨaΨold/ becomes PΨaΨ followed by newName. On success only _path changes, and
            ' _leafName and the loaded values keep the old name.
            trimmed = path.TrimEnd("/"c)
            newPath = trimmed.Substring(0, trimmed.LastIndexOf(ResourceStrings.Ψ()) + 1) & newName
            If TryRenameTo(newPath) Then
                Me._path = newPath
            Else
                Return False
            End If
            Return True
        End Function

        Public Function Delete() As Boolean
            ' Versions up to 1 delete through RequestClient.JDuol with the list-relative path, and
            ' newer ones pass the full path to ModernCollector.e4nm3Z. Only a success marks the
            ' item unverified and non-existent; a failure leaves its state as it was.
            If Me.Site.RequestManager.SharePointVersion <= 1 Then
                If Me.Site.RequestManager.RequestClient.JDuol(Me.Site.SiteUrl, ToListRelativePath(Me.FullPath)) Then
                    Me._status = RemoteObjectStatus.NotVerified
                    Me._exists = False
                    Return True
                End If
            ElseIf Me.Site.RequestManager.ModernCollector.e4nm3Z(Me.Site, Me.FullPath) Then
                Me._status = RemoteObjectStatus.NotVerified
                Me._exists = False
                Return True
            End If
            Return False
        End Function

        Public Sub SetTimestampParams()
            Try
                ' Writes two fixed parameters; the second embeds the current UTC time, formatted
                ' with the eib pattern, between hgv and hgw. _queryParams must exist, otherwise
                ' the exception is logged and nothing is set.
                Me._queryParams.Set(ResourceStrings.hgs(), ResourceStrings.hgt())
                Me._queryParams.Set(ResourceStrings.hgu(), ResourceStrings.hgv() & DateTime.UtcNow.ToString(ResourceStrings.eib()) & ResourceStrings.hgw())
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.hgx(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Builds query markup from name/value pairs after replacing frh with hgh and fiy with hgi
        ''' in each value. Let e stand for hgk key hgl value hgm. With three or more pairs they are
        ''' grouped two at a time: 3 pairs give hgj e1 e2 hgn e3, and 4 pairs give hgj e1 e2 hgn hgj
        ''' e3 e4 hgn. With more than four pairs, every fourth pair also wraps the whole builder in
        ''' another hgj and hgn.
        ''' </summary>
        Private Function BuildQueryXml(ByVal values As NameValueCollection) As String
            Dim index As Integer
            Dim pairCount As Integer
            Dim multiple As Boolean
            Dim group As Integer
            Dim half As Integer
            Dim result As String = String.Empty
            Dim builder As StringBuilder = Nothing
            ' values.Count is read before the Try and the null check below, so a Nothing argument
            ' throws to the caller.
            half = values.Count \ 2
            multiple = values.Count > 2
            pairCount = 0
            group = 1
            index = 1
            Try
                builder = New StringBuilder()
                If values IsNot Nothing AndAlso values.Count > 0 Then
                    For Each key As String In values.Keys
                        Dim value As String = values(key)
                        If value.Contains(ResourceStrings.frh()) Then
                            value = value.Replace(ResourceStrings.frh(), ResourceStrings.hgh())
                        End If
                        If value.Contains(ResourceStrings.fiy()) Then
                            value = value.Replace(ResourceStrings.fiy(), ResourceStrings.hgi())
                        End If
                        If multiple Then
                            If pairCount = 0 Then
                                builder.Append(ResourceStrings.hgj())
                            ElseIf pairCount Mod 2 = 0 Then
                                If group < half Then
                                    builder.Append(ResourceStrings.hgj())
                                End If
                                pairCount = 0
                                group += 1
                            End If
                            pairCount += 1
                            builder.Append(ResourceStrings.hgk() & key & ResourceStrings.hgl() & value & ResourceStrings.hgm())
                            If pairCount Mod 2 = 0 Then
                                builder.Append(ResourceStrings.hgn())
                            End If
                            If index Mod 4 = 0 And values.Count > 4 Then
                                builder.Insert(0, ResourceStrings.hgj())
                                builder.Insert(builder.Length, ResourceStrings.hgn())
                            End If
                        Else
                            builder.Append(ResourceStrings.hgk() & key & ResourceStrings.hgl() & value & ResourceStrings.hgm())
                        End If
                        index += 1
                    Next
                End If
                ' More than one pair is wrapped in hgo and hgp; one pair or none is wrapped in fsi
                ' and hgq. Any exception inside the Try returns an empty string.
                If values.Count > 1 Then
                    result = ResourceStrings.hgo() & builder.ToString() & ResourceStrings.hgp()
                Else
                    result = ResourceStrings.fsi() & builder.ToString() & ResourceStrings.hgq()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.hgr(), ex.Message)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Runs the query against this item's folder and turns the first returned row into a
        ''' folder, file or item reference, reporting its kind through objectType. When Version.jkm
        ''' is 2 or above, the whole call is handed to ModernCollector.tr. SharePoint2003 raises an
        ''' exception that is logged, so the method returns Nothing.
        ''' </summary>
        Public Function GetChildItems(ByVal query As String, ByRef objectType As RemoteObjectType, ByVal scope As SPViewScope) As Object
            Dim message As String
            Dim info As FieldDefinition.ListItemInfo
            Dim objectClass As String
            Dim service As Lists = Nothing
            message = String.Empty
            Dim queryNode As XmlNode
            Dim optionsNode As XmlNode
            Dim path As String
            Dim requestDoc As XmlDocument
            Dim responseDoc As XmlDocument
            Dim resultNode As XmlNode
            Dim fieldsNode As XmlNode
            Try
                message = String.Empty
                path = String.Empty
                objectClass = String.Empty
                If Me.ListContext IsNot Nothing Then
                    If Me.ListContext.Context.Version.jkm >= 2 Then
                        Return Me.Site.RequestManager.ModernCollector.tr(Me.Site, Me.ListContext, query, Me.FullPath, objectType)
                    End If
                    If Me.Site.Version.jkm = SPVersionFamily.SharePoint2003 Then
                        Throw New SharePointException(ResourceStrings.hfz())
                    End If
                    requestDoc = New XmlDocument()
                    responseDoc = New XmlDocument()
                    queryNode = requestDoc.CreateElement(ResourceStrings.goo())
                    ' The query text becomes InnerXml, so it must be a well-formed XML fragment;
                    ' otherwise the XmlException is logged and Nothing is returned.
                    queryNode.InnerXml = query
                    fieldsNode = requestDoc.CreateElement(ResourceStrings.got())
                    fieldsNode.InnerXml = ResourceStrings.hga()
                    optionsNode = requestDoc.CreateElement(ResourceStrings.gkx())
                    Dim options As New StringBuilder()
                    ' The folder option carries FullPath, or hgb when the path is empty.
                    ' RecursiveAll, Recursive and FilesOnly each add one option, and other scopes
                    ' add none.
                    If String.IsNullOrEmpty(Me.FullPath) Then
                        options.Append(ResourceStrings.hgb())
                    Else
                        options.Append(ResourceStrings.hgc() & Me.FullPath & ResourceStrings.hfu())
                    End If
                    If scope = SPViewScope.RecursiveAll Then
                        options.Append(ResourceStrings.hgd())
                    ElseIf scope = SPViewScope.Recursive Then
                        options.Append(ResourceStrings.hge())
                    ElseIf scope = SPViewScope.FilesOnly Then
                        options.Append(ResourceStrings.hgf())
                    End If
                    optionsNode.InnerXml = options.ToString()
                    ' Calls the SOAP Lists service at the site URL plus ή, using the connection's
                    ' credentials and SOAP authentication. The service is disposed in Finally on
                    ' every path.
                    service = New Lists()
                    service.Url = Me.ListContext.Context.SiteUrl & ResourceStrings.ή()
                    service.Credentials = Me.ListContext.Context.RequestManager.Credentials
                    Me.ListContext.Context.RequestManager.ApplySoapAuthentication(service, Me.ListContext.Context.SiteUrl)
                    resultNode = service.GetListItems(Me.ListContext.ListId.ToString(), Nothing, queryNode, fieldsNode, ResourceStrings.jwe(), optionsNode, Nothing)
                    ' The response is prefixed with hfw before parsing, and rows are read from the
                    ' hfx child of the document element.
                    responseDoc.LoadXml(ResourceStrings.hfw() & resultNode.OuterXml)
                    Dim data As XmlElement = responseDoc.DocumentElement(ResourceStrings.hfx())
                    ' Each branch of the loop body returns or exits, so only the first row is
                    ' converted. An empty result falls through to Nothing.
                    For Each row As XmlElement In data.ChildNodes
                        Try
                            If row.HasAttribute(ResourceStrings.gxm()) Then
                                path = row.Attributes(ResourceStrings.gxm()).Value
                                path = ResourceStrings.Ψ() & path.Substring(path.IndexOf(ResourceStrings.edz()) + 1)
                            End If
                            ' Kind of row: a ggw attribute is used as is, a ggx attribute means
                            ' ggy, and neither means ggz. A kind ending in gha gives a folder;
                            ' otherwise lists with BaseType 1 give files, and the rest give list
                            ' items. A list item's id comes from gks and is 0 when that attribute
                            ' is absent.
                            If row.HasAttribute(ResourceStrings.ggw()) Then
                                objectClass = row.Attributes(ResourceStrings.ggw()).Value
                            ElseIf row.HasAttribute(ResourceStrings.ggx()) Then
                                objectClass = ResourceStrings.ggy()
                            Else
                                objectClass = ResourceStrings.ggz()
                            End If
                            If row.HasAttribute(ResourceStrings.gks()) Then
                                info.Id = CInt(row.Attributes(ResourceStrings.gks()).Value)
                            End If
                            info.ObjectName = path
                            Dim leaf As String = info.ObjectName.Substring(info.ObjectName.LastIndexOf(ResourceStrings.Ψ()) + 1)
                            If objectClass.EndsWith(ResourceStrings.gha()) Then
                                info.ObjectType = RemoteObjectType.Folder
                                objectType = info.ObjectType
                                Return Me.ListContext.MakeFolderReference(leaf, info.ObjectName, True)
                            End If
                            If Me.ListContext.BaseType = 1 Then
                                info.ObjectType = RemoteObjectType.File
                                objectType = info.ObjectType
                                Return Me.ListContext.MakeFileReference(leaf, info.ObjectName, True)
                            End If
                            info.ObjectType = RemoteObjectType.ListItem
                            objectType = info.ObjectType
                            Return Me.ListContext.MakeItemReference(leaf, info.ObjectName, info.Id)
                        Catch ex As Exception
                            message = ex.Message
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.eim(), message & ResourceStrings.fyw() & query & ResourceStrings.efj())
                            Exit For
                        End Try
                    Next
                Else
                    message = ResourceStrings.hgg() & query & ResourceStrings.efj()
                End If
            Catch ex As SoapException
                ' A SoapException message uses the SOAP detail text, and other exceptions use
                ' their message; both are followed by the query.
                message = ex.Detail.InnerText & ResourceStrings.fyw() & query & ResourceStrings.efj()
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.eim(), message)
            Catch ex As Exception
                message = ex.Message & ResourceStrings.fyw() & query & ResourceStrings.efj()
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.eim(), message)
            Finally
                If service IsNot Nothing Then
                    service.Dispose()
                    service = Nothing
                End If
                requestDoc = Nothing
                responseDoc = Nothing
                fieldsNode = Nothing
                optionsNode = Nothing
                queryNode = Nothing
                resultNode = Nothing
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Asks the SOAP Lists service for the row at this item's list-relative path and parses the
        ''' gkp attribute of the hfx element as an integer. That number goes to foundId, and the
        ''' result is True when it is above 0. Any failure is logged, sets 0 and returns False.
        ''' </summary>
        Public Function FetchItemId(Optional ByRef foundId As Integer = 0) As Boolean
            Dim message As String
            Dim count As Integer
            Dim service As Lists = Nothing
            message = String.Empty
            count = 0
            Dim optionsNode As XmlNode
            Dim requestDoc As XmlDocument
            Dim responseDoc As XmlDocument
            Dim resultNode As XmlNode
            Try
                service = New Lists()
                service.Url = Me.ListContext.Context.SiteUrl & ResourceStrings.ή()
                service.Credentials = Me.ListContext.Context.RequestManager.Credentials
                Me.ListContext.Context.RequestManager.ApplySoapAuthentication(service, Me.ListContext.Context.SiteUrl)
                requestDoc = New XmlDocument()
                optionsNode = requestDoc.CreateNode(XmlNodeType.Element, ResourceStrings.gkx(), "")
                ' The folder option wraps the list-relative URL between hft and hfu. The view
                ' fields come from hfv, and the row limit argument is ResourceStrings.jwe().
                optionsNode.InnerXml = ResourceStrings.hft() & ToListRelativeUrl(Me.FullPath) & ResourceStrings.hfu()
                Dim fieldsNode As XmlNode = requestDoc.CreateElement(ResourceStrings.got())
                fieldsNode.InnerXml = ResourceStrings.hfv()
                resultNode = service.GetListItems(Me.ListContext.ListId.ToString(), Nothing, Nothing, fieldsNode, ResourceStrings.jwe(), optionsNode, Nothing)
                responseDoc = New XmlDocument()
                responseDoc.LoadXml(ResourceStrings.hfw() & resultNode.OuterXml)
                Dim data As XmlElement = responseDoc.DocumentElement(ResourceStrings.hfx())
                Integer.TryParse(data.Attributes(ResourceStrings.gkp()).Value, count)
            Catch ex As SoapException
                count = 0
                message = ex.Detail.InnerText & ResourceStrings.fyw() & Me.FullPath & ResourceStrings.efj()
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.hfy(), message)
            Catch ex As Exception
                count = 0
                message = ex.Message & ResourceStrings.fyw() & Me.FullPath & ResourceStrings.efj()
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfq(), ResourceStrings.hfy(), message)
            Finally
                If service IsNot Nothing Then
                    service.Dispose()
                    service = Nothing
                End If
                requestDoc = Nothing
                responseDoc = Nothing
                optionsNode = Nothing
                resultNode = Nothing
            End Try
            foundId = count
            Return count > 0
        End Function

        Private Function ToListRelativeUrl(ByVal path As String) As String
            ' Reduces the path the same way as ToListRelativePath: ParentFolder is stripped
            ' case-insensitively, then one leading ResourceStrings.Ψ().
            Dim result As String = path
            If path.StartsWith(Me.ListContext.ParentFolder, StringComparison.InvariantCultureIgnoreCase) Then
                result = path.Substring(Me._list.ParentFolder.Length)
            End If
            If result.StartsWith(ResourceStrings.Ψ()) Then
                result = result.Substring(1)
            End If
            Return result
        End Function

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Managed state is released only when disposing is True. The tables are cleared and
            ' set to Nothing and ResetStatus runs, so a later ValuesByName read builds a fresh
            ' table. The flag is set in both cases, which makes repeated calls do nothing.
            If Not Me._disposed Then
                If disposing Then
                    If Me._fieldValues IsNot Nothing Then
                        Me._loaded = False
                        Me._fieldValues.Clear()
                        Me._fieldValues = Nothing
                    End If
                    If Me._values IsNot Nothing Then
                        ResetStatus()
                        Me._values.Clear()
                        Me._values = Nothing
                    End If
                    Me._parent = Nothing
                    Me._sourceXml = Nothing
                End If
            End If
            Me._disposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Public Sub ResetStatus() Implements IStatusVerifiable.ResetStatus
            ' Makes the next ValuesByName read discard and re-verify its table, and makes
            ' TimeVerified report MinValue. Cached properties such as Created or AuthorName keep
            ' their values.
            Me._status = RemoteObjectStatus.NotVerified
            Me._loaded = False
        End Sub

        Public ReadOnly Property TimeVerified As DateTime Implements IRemoteObject.TimeVerified
            Get
                If Me._status = RemoteObjectStatus.NotVerified Then
                    Return DateTime.MinValue
                End If
                Return Me._timeVerified
            End Get
        End Property

        Public Sub VerifyStatus() Implements IStatusVerifiable.VerifyStatus
            ' _exists is cleared first. It is set True only when ValuesByName is not Nothing,
            ' _status is not Error, verification is enabled and _values has no fjm key. The
            ' ValuesByName read can itself trigger verification.
            Me._exists = False
            If ValuesByName IsNot Nothing AndAlso Me._status <> RemoteObjectStatus.Error AndAlso Me._verifyStatus Then
                If Me._values.ContainsKey(ResourceStrings.fjm()) Then
                    Me._exists = False
                Else
                    Me._exists = True
                End If
            End If
        End Sub

        Public Sub ClearQueryParams()
            ' Empties the parameters, or creates an empty collection so that later SetQueryParam
            ' calls skip VerifyAndInitialize.
            If Me._queryParams IsNot Nothing Then
                Me._queryParams.Clear()
            Else
                Me._queryParams = New NameValueCollection()
            End If
        End Sub

        Public Function ResolveDisplayValue(ByVal value As String) As String
            ' Splits the text with GetBeforeMarker and StripPrefix. When the part before the
            ' marker is not blank and the site resolves it to a non-empty account name, that name
            ' replaces the stripped text.
            Dim account As String = String.Empty
            Dim display As String = String.Empty
            account = ResourceLinkRewriter.GetBeforeMarker(value)
            display = ResourceLinkRewriter.StripPrefix(value)
            If account.Trim() <> String.Empty Then
                Dim accountName As String = Me.ListContext.Context.LookupAccountName(account)
                If accountName IsNot Nothing AndAlso accountName <> String.Empty Then
                    display = accountName
                End If
            End If
            Return display
        End Function

        Public Function ResolveLookupIds(ByVal ids As String) As String
            ' Splits on ResourceStrings.Α(), dropping empty parts, resolves each integer part with
            ' LookupAccountName, and appends each name followed by ResourceStrings.env(); e.g.
            ' Α5Α7Α gives name5 env name7 env. Non-numeric parts and ids without a name are
            ' dropped, so the result can be empty.
            Dim text As String = ids
            Dim id As Integer
            Dim result As String
            Dim parts As String()
            parts = text.Split(New String() {ResourceStrings.Α()}, StringSplitOptions.RemoveEmptyEntries)
            result = String.Empty
            For Each part As String In parts
                If Integer.TryParse(part, id) Then
                    Dim accountName As String = Me.ListContext.Context.LookupAccountName(CStr(id))
                    If accountName IsNot Nothing AndAlso accountName <> String.Empty Then
                        result = result & accountName & ResourceStrings.env()
                    End If
                End If
            Next
            Return result
        End Function

        Public Sub OnIgnore(ByVal result As CollectResult2) Implements ICollectListener.OnIgnore
        End Sub

        ''' <summary>
        ''' Pairs a remote object with the kind it was identified as.
        ''' </summary>
        Public Structure ItemReference
            Public Target As IRemoteObject
            Public ObjectType As RemoteObjectType

            Public Sub New(ByVal item As IRemoteObject, ByVal kind As RemoteObjectType)
                Target = item
                ObjectType = kind
            End Sub
        End Structure

        Partial Friend Class ItemCollector
            Implements ICollectListener

            ''' <summary>
            ''' Item whose LoadFromXml receives the accepted collected rows.
            ''' </summary>
            Private _owner As RemoteListItem
            ''' <summary>
            ''' Query set by InitializeQuery in the constructor and returned unchanged by ViewQuery.
            ''' </summary>
            Private _query As ConnectionSettings

            Friend Sub New(ByVal owner As RemoteListItem)
                _owner = owner
                InitializeQuery()
            End Sub

            Public Sub OnPrepareCollect() Implements ICollectListener.OnPrepareCollect
            End Sub

            Public Sub OnPrepareCollect(ByVal total As Integer) Implements IListCollectSink.OnPrepareCollect
            End Sub

            Public Sub OnEndCollect() Implements IListCollectSink.OnEndCollect
            End Sub

            Public Sub OnCollect(ByVal result As CollectResult2) Implements IListCollectSink.OnCollect
                Dim isItem As Boolean
                Dim element As XmlElement
                ' Every result is cast to CollectedNode, so any other CollectResult2 type throws
                ' InvalidCastException to the caller.
                Dim node As CollectedNode = CType(result, CollectedNode)
                element = node.izd
                isItem = False
                ' A row counts as an item when its ggw attribute ends with ggz. Accepted rows
                ' replace the owner's field values through LoadFromXml; other rows are only
                ' logged.
                If element.HasAttribute(ResourceStrings.ggw()) Then
                    Dim category As String = element.Attributes(ResourceStrings.ggw()).Value
                    isItem = category.EndsWith(ResourceStrings.ggz())
                ElseIf element.HasAttribute(ResourceStrings.ggx()) Then
                    isItem = Not element.HasAttribute(ResourceStrings.ggx())
                Else
                    isItem = False
                End If
                If isItem Then
                    _owner.LoadFromXml(element)
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfr(), ResourceStrings.fee(), ResourceStrings.hfs())
                End If
            End Sub

            Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements ICollectListener.OnEndCollect
            End Sub

            Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements ICollectListener.OnNotify
            End Sub

            Public ReadOnly Property RelativeUrl As String Implements IListCollectSink.RelativeUrl
                Get
                    ' The owner's parent folder: FullPath up to its last ResourceStrings.Ψ(), made
                    ' list-relative. A FullPath without that separator makes Substring throw.
                    Dim folder As String = _owner.FullPath.Substring(0, _owner.FullPath.LastIndexOf(ResourceStrings.Ψ()))
                    Dim relative As String = _owner.ToListRelativePath(folder)
                    Return relative
                End Get
            End Property

            Public ReadOnly Property ViewGuid As Guid Implements IListCollectSink.ViewGuid
                Get
                    Dim emptyId As Guid
                    Return emptyId
                End Get
            End Property

            Public ReadOnly Property ViewQuery As ConnectionSettings Implements IListCollectSink.ViewQuery
                Get
                    Return _query
                End Get
            End Property

            Public ReadOnly Property ListGuid As Guid Implements IListCollectSink.ListGuid
                Get
                    Return _owner.ListContext.ListId
                End Get
            End Property

            Public ReadOnly Property Url As String Implements IListCollectSink.Url
                Get
                    Return _owner.ListContext.Context.SiteUrl
                End Get
            End Property

            Public ReadOnly Property CollectFolderOnly As Boolean Implements IListCollectSink.CollectFolderOnly
                Get
                    Return False
                End Get
            End Property

            Public ReadOnly Property CollectResultType As RequestResultType Implements IListCollectSink.CollectResultType
                Get
                    ' Fixed at RawXml for the collector, whatever the owner's _resultType holds.
                    Return RequestResultType.RawXml
                End Get
            End Property

            Public Sub OnIgnore(ByVal result As CollectResult2) Implements ICollectListener.OnIgnore
            End Sub
        End Class

    End Class
End Namespace
