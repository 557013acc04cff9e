' Wraps one version of a SharePoint document and exposes its metadata and content. A version is
' built from an XML element plus a table of response headers, or from a client-object-model
' FileVersion; the shared ResourceLinkRewriter context supplies site settings, user lookup and the
' download calls. In the XML path, the constructor copies the headers into _properties first, and
' LoadVersion then adds the parsed values to that table. ModifiedBy, Status, Title and Size read
' their values from _properties the first time they are asked for and keep the result. GetStream,
' GetResponse, OpenFileResponse and WriteContent pick a download route from the server version and
' service type.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports SharePointDefinition
Imports App.SharePointSync

Namespace SiteManagement
	Public Class DocumentVersion
		Implements IDisposable

		#Region "Constructors"
        ''' <summary>
        ''' LoadProperties must run before LoadVersion, because LoadVersion writes the comment, date
        ''' and size into _properties. If ResponseHeaders is Nothing, _properties stays Nothing, so
        ''' LoadVersion throws on its first table write. That exception is only logged, which leaves
        ''' the remaining fields at their Initialize defaults.
        ''' </summary>
        Friend Sub New(ByVal Response As Xml.XmlElement, ByVal ResponseHeaders As Hashtable, _
                       ByVal pClientContext As ResourceLinkRewriter)
            MyBase.New()
            Me.Initialize()
            Me._context = pClientContext
            Me.LoadProperties(ResponseHeaders)
            Me.LoadVersion(Response)
        End Sub

		''' <summary>
		''' _properties is never loaded on this path and stays Nothing. So ModifiedBy, Status and
		''' Title return Nothing, and Size depends only on what LoadVersion copied from the
		''' FileVersion.
		''' </summary>
		Friend Sub New(ByVal Response As Microsoft.SharePoint.Client.FileVersion, ByVal pClientContext As ResourceLinkRewriter)
			MyBase.New()
			Me.Initialize()
			Me._context = pClientContext
			Me.LoadVersion(Response)
		End Sub
		#End Region

		#Region "Properties"
		Public ReadOnly Property Comment() As String
			Get
				Return _comment
			End Get
		End Property

		Public ReadOnly Property Created() As Date
			Get
				Return _created
			End Get
		End Property

		Public ReadOnly Property Author() As String
			Get
				Return _author
			End Get
		End Property

        Public ReadOnly Property CreatorId() As String
			Get
				Return _creatorId
			End Get
		End Property

		Public ReadOnly Property Context() As ResourceLinkRewriter
			Get
				Return _context
			End Get
		End Property

		Public ReadOnly Property Version() As System.Version
			Get
				Return _version
			End Get
		End Property

		''' <summary>
		''' Reads the context's Settings, not this version. It is True only when the value under
		''' ResourceStrings.eqq() starts with ResourceStrings.hid(); a missing key gives False.
		''' </summary>
		Public ReadOnly Property IsApproved() As Boolean
			Get
                If (_context.Settings.ContainsKey(ResourceStrings.eqq())) Then
					If _context.Settings(ResourceStrings.eqq()).ToString().StartsWith(ResourceStrings.hid()) Then
						Return True
					End If
				End If
				Return False
			End Get
		End Property

		''' <summary>
		''' Falls back to _properties when the parsed size is 0. For example, _size = 0 with the
		''' ResourceStrings.eec() entry "2048" gives 2048, which is then cached. A true size of 0 is
		''' looked up again on every call.
		''' </summary>
		Public ReadOnly Property Size() As Integer
			Get
				If (_size = 0) Then
                    If (Not Me._properties Is Nothing AndAlso Me._properties.ContainsKey(ResourceStrings.eec())) Then
                        _size = CInt(Me._properties(ResourceStrings.eec()))
					End If
				End If
				Return Me._size
			End Get
		End Property

		Public ReadOnly Property FileUrl() As String
			Get
				Return _fileUrl
			End Get
		End Property

		Public Property Properties() As Hashtable
			Get
				Return _properties
			End Get
			Set(ByVal value As Hashtable)
				_properties = value
			End Set
		End Property

		''' <summary>
		''' On SP2010 and later, SharePoint Online goes through the HttpWeb layer, while other
		''' services download _downloadUrl directly. Older servers request the stream by version
		''' label.
		''' </summary>
		Public Function GetStream() As IO.Stream
			If (Context.RootWeb.Version.MajorVersion >= SharePointVersion.SP2010) Then
                If (Context.SiteInfo.ServiceType = ServiceType.SPOnline) Then
                    Return GetStream(Pelvera.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType.HttpWeb)
                End If
                Return _context.RequestManager.FileRequests.DownloadFileStream(_downloadUrl)
            Else
                Return _context.DownloadVersionStream(_version.ToString())
            End If
		End Function

        Public ReadOnly Property DownloadUrl() As String
            Get
                Return _downloadUrl
            End Get
        End Property

        ''' <summary>
        ''' Any layer type other than HttpRpc or HttpWeb returns an empty MemoryStream at position
        ''' 0, not Nothing.
        ''' </summary>
        Public Function GetStream(type As ApplicationProtocolLayerType) As IO.Stream
            Dim versionStream As New IO.MemoryStream
            If (type = Pelvera.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType.HttpRpc) Then
                Return _context.DownloadVersionStream(_version.ToString())
            ElseIf (type = Pelvera.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType.HttpWeb) Then
                Return _context.DownloadVersionStream(_version.ToString(), Pelvera.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType.HttpWeb)
            Else
                versionStream.Position = 0
                Return versionStream
            End If
        End Function

        Public Function GetResponse() As Net.HttpWebResponse
            Return _context.DownloadVersionStreamAsHttpWebResponse(_version.ToString())
        End Function

        ''' <summary>
        ''' First tries the download with False. If that throws, it logs and retries once with True.
        ''' An exception from the retry reaches the caller.
        ''' </summary>
        Public Function OpenFileResponse() As Net.HttpWebResponse
            Try
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hia(), ResourceStrings.hib(), _
                                                FileUrl)
                Return _context.RootWeb.RequestManager.FileRequests.DownloadVersionStreamAsHttpWebResponse(FileUrl, False, _
                                                _context.RootWeb.SiteUrl)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hia(), ResourceStrings.hic(), _
                                                FileUrl)
                Return _context.RootWeb.RequestManager.FileRequests.DownloadVersionStreamAsHttpWebResponse(FileUrl, True, _
                                                _context.RootWeb.SiteUrl)

            End Try
        End Function

		''' <summary>
		''' Uses the same version split as GetStream() but writes into the caller's writer and
		''' returns the Boolean from the download call.
		''' </summary>
		Public Function WriteContent(ByVal pOutputFileStream As IO.BinaryWriter, ByVal pApplicationLayerType As ApplicationProtocolLayerType) As Boolean
			If (Context.RootWeb.Version.MajorVersion >= SharePointVersion.SP2010) Then
				Return _context.RootWeb.RequestManager.FileRequests.DownloadFileStream(_downloadUrl, pOutputFileStream)
			Else
				Return _context.DownloadVersionStream(_version.ToString(), pOutputFileStream)
			End If
		End Function

		''' <summary>
		''' The value is computed once and cached. A missing key leaves the field Nothing, so the
		''' lookup is repeated on later calls, but an exception caches an empty string.
		''' </summary>
		Public ReadOnly Property ModifiedBy() As String
			Get
				If (_modifiedBy Is Nothing) Then
					Dim mySettings As Hashtable = _properties
					Try
                        If (Not mySettings Is Nothing AndAlso mySettings.ContainsKey(ResourceStrings.enr())) Then
							_modifiedBy = mySettings(ResourceStrings.enr()).ToString()
						End If
					Catch ex As Exception
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hhy(), ResourceStrings.gwh(), ex.Message)
						_modifiedBy = ""
					Finally
						mySettings = Nothing
					End Try
				End If
				Return _modifiedBy
			End Get
		End Property

		''' <summary>
		''' A numeric value is turned into text by SiteInfo.GetDocumentVersionNumber, for example
		''' "3" becomes GetDocumentVersionNumber(3). A non-numeric value is returned as it stands. A
		''' missing key leaves the field Nothing and is retried; an exception caches an empty
		''' string.
		''' </summary>
		Public ReadOnly Property Status() As String
			Get
				If (_status Is Nothing) Then
					Dim versionNo As Integer
					Dim mySettings As Hashtable = _properties
                    versionNo = -1
					Try
                        If (Not mySettings Is Nothing AndAlso mySettings.ContainsKey(ResourceStrings.ele())) Then
							If (Integer.TryParse(CStr(mySettings(ResourceStrings.ele())), versionNo)) Then
								_status = Context.SiteInfo.GetDocumentVersionNumber(versionNo)
							Else
								_status = mySettings(ResourceStrings.ele()).ToString()
							End If
						End If
					Catch ex As Exception
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hhy(), ResourceStrings.gwg(), ex.Message)
						_status = ""
					Finally
						mySettings = Nothing
					End Try
				End If
				Return _status
			End Get
		End Property

		''' <summary>
		''' Same caching rules as ModifiedBy: an absent key is retried on the next call, and an
		''' exception stores an empty string.
		''' </summary>
		Public ReadOnly Property Title() As String
			Get
				If (_title Is Nothing) Then
					Dim mySettings As Hashtable = _properties
					Try
                        If (Not mySettings Is Nothing AndAlso mySettings.ContainsKey(ResourceStrings.ent())) Then
							_title = mySettings(ResourceStrings.ent()).ToString()
						End If
					Catch ex As Exception
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hhy(), ResourceStrings.gwg(), ex.Message)
						_title = ""
					Finally
						mySettings = Nothing
					End Try
				End If
				Return _title
			End Get
		End Property
		#End Region

		#Region "Methods"
		#Region "Private Methods"
        ''' <summary>
        ''' Resets the loaded fields to neutral defaults. _creatorId and _downloadUrl keep their
        ''' field initializers, and the cached ModifiedBy, Status and Title fields are not touched.
        ''' </summary>
        Private Sub Initialize()
			_comment = String.Empty
			_created = New Date
			_author = String.Empty
			_context = Nothing
			_version = New System.Version(0, 0)
			_size = 0
			_fileUrl = String.Empty
			_properties = Nothing
		End Sub

        ''' <summary>
        ''' Each value is read through GetAttributeValue, so a missing attribute gives an empty
        ''' string. Any exception ends the load early, keeps the values already set and is only
        ''' logged.
        ''' </summary>
        Private Sub LoadVersion(ByVal pdoc As Xml.XmlElement)
            Dim dttext As String
            Dim uid As Integer
            Dim versionText As String
            Dim ver As System.Globalization.CultureInfo
            Dim ver1 As System.Globalization.CultureInfo
            Dim dtval As DateTime
			Try
                _comment = GetAttributeValue(ResourceStrings.gwd(), pdoc)
                ' Existing keys are overwritten and new ones added, so the copied header table
                ' always holds the parsed comment, date and size.
                If (_properties.ContainsKey(ResourceStrings.hhz())) Then
                    _properties(ResourceStrings.hhz()) = _comment
                Else
                    _properties.Add(ResourceStrings.hhz(), _comment)
                End If
                ' The same attribute feeds _downloadUrl here and _fileUrl at the end of the
                ' method.
                _downloadUrl = GetAttributeValue(ResourceStrings.Ы(), pdoc)
                dttext = GetAttributeValue(ResourceStrings.gwe(), pdoc)
                ' The first date attribute is parsed with DateParser in the site's regional
                ' culture.
                If Not String.IsNullOrWhiteSpace(dttext) Then
                    ver = New System.Globalization.CultureInfo(_context.SiteInfo.RegionalSettingsLanguage, False)
                    _created = DateParser.ParseToDateTime(dttext, ver)
                    If (_properties.ContainsKey(ResourceStrings.fjj())) Then
                        _properties(ResourceStrings.fjj()) = _created.ToString(ver.DateTimeFormat)
                    Else
                        _properties.Add(ResourceStrings.fjj(), _created.ToString(ver.DateTimeFormat))
                    End If
                Else
                    ' The fallback date attribute is parsed with Date.TryParse and shifted by
                    ' RegionalSettingsTimeZone minutes. For example, 10:00 with 120 becomes 12:00.
                    ' If both attributes are empty or unparsable, _created becomes UtcNow and no
                    ' date entry is written.
                    dttext = GetAttributeValue(ResourceStrings.gcd(), pdoc)
                    If (Not (String.IsNullOrWhiteSpace(dttext))) Then
                        ver1 = New System.Globalization.CultureInfo(_context.SiteInfo.RegionalSettingsLanguage, False)
                        If (Date.TryParse(dttext, ver1, System.Globalization.DateTimeStyles.None, dtval)) Then
                            _created = dtval.AddMinutes(Context.SiteInfo.RegionalSettingsTimeZone)
                            If (_properties.ContainsKey(ResourceStrings.fjj())) Then
                                _properties(ResourceStrings.fjj()) = _created.ToString(ver1.DateTimeFormat)
                            Else
                                _properties.Add(ResourceStrings.fjj(), _created.ToString(ver1.DateTimeFormat))
                            End If
                        Else
                            _created = DateTime.UtcNow
                        End If
                    Else
                        _created = DateTime.UtcNow
                    End If
                End If
                uid = 0
                _author = GetAttributeValue(ResourceStrings.gwf(), pdoc)
                ' A numeric author is treated as a user id: the id becomes _creatorId and the name
                ' comes from LookupAccountName. Otherwise the id is resolved from the login name,
                ' and the author is replaced by the account name unless it contains
                ' ResourceStrings.dzf().
                If (Integer.TryParse(_author, uid)) Then
                    _author = _context.RootWeb.LookupAccountName(CStr(uid))
                    _creatorId = CStr(uid)
                Else
                    Me._creatorId = _context.RootWeb.ResolveUserId(Author, UserIDQueryType.LoginName, "")
                    If (Not _author.Contains(ResourceStrings.dzf())) Then
                        _author = _context.RootWeb.LookupAccountName(_creatorId)
                    End If
                End If
                versionText = GetAttributeValue(ResourceStrings.eef(), pdoc)
                ' When the label starts with ResourceStrings.gwb(), only the first character is
                ' dropped before parsing.
                If (versionText.StartsWith(ResourceStrings.gwb())) Then
                    _version = PermissionConverter.ParseVersion(versionText.Substring(1))
                Else
                    _version = PermissionConverter.ParseVersion(versionText)
                End If
                ' A missing or non-numeric size attribute gives 0, which lets the Size property
                ' fall back to ResourceStrings.eec().
                _size = GetAttributeIntValue(ResourceStrings.eeg(), pdoc)
                If (_properties.ContainsKey(ResourceStrings.fjm())) Then
                    _properties(ResourceStrings.fjm()) = _size
                Else
                    _properties.Add(ResourceStrings.fjm(), _size)
                End If
                _fileUrl = GetAttributeValue(ResourceStrings.Ы(), pdoc)
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hhy(), ResourceStrings.eeo(), ex.Message, ex.StackTrace)
			End Try
		End Sub

        Private Sub LoadVersion(ByVal SPfile As Microsoft.SharePoint.Client.FileVersion)
            _version = New System.Version(SPfile.VersionLabel)
            _created = SPfile.Created
            _comment = SPfile.CheckInComment
            ' Size is copied only on servers newer than SP2010; otherwise it stays 0.
            If (_context.SiteInfo.RootWeb.Version.MajorVersion > SharePointVersion.SP2010) Then
                _size = SPfile.Size
            End If
            _creatorId = CStr(CType(SPfile.CreatedBy, Microsoft.SharePoint.Client.Principal).Id)
            _author = CType(SPfile.CreatedBy, Microsoft.SharePoint.Client.Principal).LoginName
            ' Builds the absolute URL by joining the site URL, ResourceStrings.Ψ() and the
            ' server-relative file URL. FileUrl and DownloadUrl then share this value.
            _downloadUrl = Context.SiteInfo.RootWeb.SiteUrl & ResourceStrings.Ψ() & SPfile.Url
            _fileUrl = _downloadUrl
        End Sub

		Private Sub LoadProperties(ByVal pSettings As Hashtable)
			Try
				If (Not pSettings Is Nothing) Then
                    ' Hashtable.Clone makes a shallow copy, so adding keys in LoadVersion and
                    ' clearing the table in Dispose leave the caller's table unchanged.
                    _properties = CType(pSettings.Clone(), Hashtable)
				Else
					_properties = Nothing
				End If
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hhy(), ResourceStrings.gcn(), ex.Message)
			End Try
		End Sub

        Private Function GetAttributeValue(ByVal AttributeName As String, ByVal pElement As Xml.XmlElement) As String
			Dim val As String
			val = String.Empty
			If (pElement.HasAttribute(AttributeName)) Then
				val = pElement.Attributes(AttributeName).Value
			End If
			Return val
		End Function

        ''' <summary>
        ''' Convert.ToInt32 throws on an empty or non-numeric string, for example "abc". The catch
        ''' turns that into 0.
        ''' </summary>
        Private Function GetAttributeIntValue(ByVal AttributeName As String, ByVal pElement As Xml.XmlElement) As Integer
			Dim tmpVal As String
			Dim val As Integer
			tmpVal = String.Empty
			val = 0
			If (pElement.HasAttribute(AttributeName)) Then
				tmpVal = pElement.Attributes(AttributeName).Value
			End If
			Try
				val = Convert.ToInt32(tmpVal)
			Catch ex As Exception
				val = 0
			End Try
			Return val
		End Function

		#End Region
		#End Region

		#Region "Others"
		#Region "Private Variables"
        Private _fileUrl As String
        ''' <summary>
        ''' Starts with ResourceStrings.eds() and keeps it when neither LoadVersion branch sets an
        ''' id.
        ''' </summary>
        Private _creatorId As String = ResourceStrings.eds()
        Private _context As ResourceLinkRewriter
        Private _downloadUrl As String = String.Empty
        Private _author As String
        Private _created As Date
        Private _version As System.Version
        Private _modifiedBy As String = Nothing
        Private _comment As String
        Private _status As String = Nothing
        Private _title As String = Nothing
        Private _size As Integer
        Private _properties As Hashtable
        Private _disposed As Boolean = False
		#End Region

		#Region "IDisposable Support"
		''' <summary>
		''' Clearing the table also empties any table a caller passed in through the Properties
		''' setter. _disposed is set even on repeated calls.
		''' </summary>
		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			If (Not _disposed) Then
				If (disposing) Then
                    If (Not _properties Is Nothing) Then
                        _properties.Clear()
                        _properties = Nothing
                    End If
				End If
			End If
			_disposed = True
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub
		#End Region
		#End Region

	End Class
End Namespace
