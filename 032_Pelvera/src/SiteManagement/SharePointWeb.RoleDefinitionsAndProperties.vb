' Extends the partial SharePointWeb class with role definition, web part, file, list lookup and
' web property access for a remote SharePoint site. Each operation picks a path from the Version
' property: legacy SOAP or collector calls for 2007-era servers, and client object model or
' ModernCollector calls for later ones. Many properties fill themselves lazily: reads backed by
' web properties call LoadWebProperties while _webId is still Guid.Empty, and RoleDefinitions,
' SubWebs and Lists keep what they fetch in fields. FindListDefinition relies on EnsureListCache
' to write the XML list cache at CacheFolder, then scans that cache for a matching list. Most
' failures are logged through ErrorLog and returned as Nothing instead of being thrown.
Option Compare Text

Imports System.Xml
Imports App.SharePointSync
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.WebPartPagesManagement
Imports Pelvera.Windows.Application.Logging

Namespace SiteManagement

    Partial Public Class SharePointWeb
        Implements IDisposable, IRemoteObject, ICopyable(Of SharePointWeb, Pelvera.SharePoint.Remoting.Schema.XWebCreate, Pelvera.SharePoint.Remoting.Schema.XWebUpdate)

#Region "Fields"
#End Region

        ''' <summary>
        ''' Hands the page URL and this web to SiteHelper.ModernCollector and returns its collection
        ''' unchanged; this method does no version check of its own.
        ''' </summary>
        Public Function GetWebPartDefinitions(ByVal pageUrl As String) As Microsoft.SharePoint.Client.WebParts.WebPartDefinitionCollection
            Return SiteHelper.ModernCollector.ts(pageUrl, Me)
        End Function

        ''' <summary>
        ''' Before SharePoint 2010 this returns True without asking the server, because OrElse
        ''' short-circuits; from 2010 onward the answer comes from the ModernCollector lookup for
        ''' featureName.
        ''' </summary>
        Public Function IsFeatureAvailable(ByVal featureName As String) As Boolean
            Return Version.VersionFamily < SPVersionFamily.SharePoint2010 OrElse SiteHelper.ModernCollector.tt(featureName, Me)
        End Function

        ''' <summary>
        ''' Uses two client object model round trips. The first loads the web's ServerRelativeUrl.
        ''' The second loads the file's name, URL and list item field values, both as text and raw.
        ''' Any failure, such as a missing file, is logged and Nothing is returned.
        ''' </summary>
        Public Function ReadFileDetails(ByVal fileUrl As String, ByVal listDefinition As SiteManagement.ListDefinition) As ResourceLinkRewriter
            Dim result As ResourceLinkRewriter
            Dim spFile As Microsoft.SharePoint.Client.File
            Try
                spFile = Nothing
                Using context As Microsoft.SharePoint.Client.ClientContext = SiteHelper.GetClientContext(SiteUrl)
                    ' The web's server-relative URL must be loaded and executed first because the
                    ' file path below is built from it.
                    context.Load(context.Web, Function(w) w.ServerRelativeUrl)
                    context.ExecuteQuery()
                    ' fileUrl is appended with no separator added, so it has to be relative to
                    ' this web and start with its own leading separator.
                    spFile = context.Web.GetFileByServerRelativeUrl(String.Concat(context.Web.ServerRelativeUrl, fileUrl))
                    context.Load(spFile, Function(f) f.Name, Function(f) f.ServerRelativeUrl, Function(f) f.ListItemAllFields, Function(f) f.ListItemAllFields.FieldValuesAsText)
                    context.ExecuteQuery()
                    ' The list definition turns the loaded name, URL and both value maps into the
                    ' returned ResourceLinkRewriter. The context is disposed when the Using block
                    ' ends, after this call returns.
                    result = listDefinition.MakeFileReference(spFile.Name, spFile.ServerRelativeUrl, spFile.ListItemAllFields.FieldValuesAsText.FieldValues, spFile.ListItemAllFields.FieldValues)
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Pelvera.SharePoint.Area.Web.ReadFileDetails", "An error occured while trying to read the file {0}. {1}", fileUrl, ex.Message)
                result = Nothing
            End Try
            Return result
        End Function

        ''' <summary>
        ''' On SharePoint 2007 this deletes every shared web part on the page through the
        ''' WebPartPages SOAP service. It returns Nothing on success, or the exception message if
        ''' the service cannot be set up or the parts cannot be read. Other versions delegate the
        ''' whole job to ModernCollector.
        ''' </summary>
        Public Function DeleteWebParts(ByVal pageUrl As String) As String
            Dim result As String = Nothing
            If Version.VersionFamily = SPVersionFamily.SharePoint2007 Then
                Dim service As WebPartPagesWebService = Nothing
                Try
                    service = New WebPartPagesWebService()
                    service.Credentials = SiteHelper.Credentials
                    service.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.WebPart)
                    ' Authentication is applied after Url is set, so it works against the final
                    ' service endpoint for SiteUrl.
                    SiteHelper.ApplySoapAuthentication(service, SiteUrl)
                    Dim webParts As XmlNode = service.GetWebPartProperties2(pageUrl, Storage.Shared, SPWebServiceBehavior.Version3)
                    ' Each child node describes one web part. A failure on one part is logged and
                    ' the loop moves on, so one bad part does not stop the others from being
                    ' deleted, and the result still stays Nothing.
                    For Each webPart As XmlNode In webParts.ChildNodes
                        Try
                            Dim webPartId As String = webPart.Attributes("ID").Value
                            Dim webPartTitle As String = webPart.Attributes("Title").InnerText
                            ' Only the ID attribute is needed for the delete. A value that is not
                            ' a GUID throws here and lands in the per-part handler.
                            service.DeleteWebPart(pageUrl, New Guid(webPartId), Storage.Shared)
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Pelvera.SharePoint.Area.Web.DeleteWebParts", "An error occured while trying to delete a web part. {0} Page: {1}", ex.Message, pageUrl)
                        End Try
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Pelvera.SharePoint.Area.Web.DeleteWebParts", "An error occured while trying to read the web parts. {0} Page: {1}", ex.Message, pageUrl)
                    result = ex.Message
                End Try
                Return result
            End If
            Return SiteHelper.ModernCollector.hvEPhZ(pageUrl, Me)
        End Function

        ''' <summary>
        ''' From SharePoint 2010 onward the lookup is delegated to ModernCollector. Older versions
        ''' get a log entry and Nothing, so callers must handle a Nothing result.
        ''' </summary>
        Public Function GetPermissionLevel(ByVal roleName As String) As String
            If Version.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                Return SiteHelper.ModernCollector.tx(roleName, Me)
            End If
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Pelvera.SharePoint.Area.Web.GetPermissionLevel", "{0}", "Permission levels are not available for this version.")
            Return Nothing
        End Function

        ''' <summary>
        ''' Uses the lazily loaded RoleDefinitions collection, so the first call here may cost a
        ''' server round trip.
        ''' </summary>
        Public Function GetRoleDefinition2(ByVal roleName As String) As Microsoft.SharePoint.Client.RoleDefinition
            Return RoleDefinitions.GetByName(roleName)
        End Function

        ''' <summary>
        ''' Goes through the loaded role definitions and returns the first one whose trimmed name
        ''' equals roleName, ignoring case under the invariant culture. roleName itself is not
        ''' trimmed, so surrounding spaces stop a match. When nothing matches, the function ends
        ''' with its default False and leaves roleDefinition as it was. A Nothing roleName throws on
        ''' ToString.
        ''' </summary>
        Public Function TryGetRoleDefinition(ByVal roleName As String, ByRef roleDefinition As Microsoft.SharePoint.Client.RoleDefinition) As Boolean
            For Each role As Microsoft.SharePoint.Client.RoleDefinition In RoleDefinitions
                If String.Equals(roleName.ToString(), role.Name.Trim(), StringComparison.InvariantCultureIgnoreCase) Then
                    roleDefinition = role
                    Return True
                End If
            Next
        End Function

        ''' <summary>
        ''' Fetches the web's role definitions once through the shared ClientContext and keeps them
        ''' in _roleDefinitions. Later reads return the same cached collection, so server changes
        ''' made after the first load are not seen.
        ''' </summary>
        Public ReadOnly Property RoleDefinitions() As Microsoft.SharePoint.Client.RoleDefinitionCollection
            Get
                If _roleDefinitions Is Nothing Then
                    Dim context As Microsoft.SharePoint.Client.ClientContext = ClientContext
                    _roleDefinitions = context.Web.RoleDefinitions
                    context.Load(Of Microsoft.SharePoint.Client.RoleDefinitionCollection)(_roleDefinitions)
                    context.ExecuteQuery()
                End If
                Return _roleDefinitions
            End Get
        End Property

        Public ReadOnly Property CacheFilePath() As String
            Get
                ' Joins the login user name with this site's root web ID, with any braces trimmed
                ' and a colon appended. For example, user name "user1" and a web ID gives
                ' "user1\<guid>:" on Windows.
                Return IO.Path.Combine(SiteHelper.LoginUserName, String.Concat(Root.WebId.ToString().TrimStart("{"c).TrimEnd("}"c), ":"))
            End Get
        End Property

        ''' <summary>
        ''' The branch is chosen from the root web's version, not from this web's Version property.
        ''' Servers up to 2007 use FindContentType, and later ones use the client-model
        ''' FindContentTypeByClient.
        ''' </summary>
        Public Sub Populate(ByVal handler As IContentTypeUnavailableHandler)
            If RootWeb.Version.VersionFamily <= SPVersionFamily.SharePoint2007 Then
                FindContentType(handler)
            Else
                FindContentTypeByClient(handler)
            End If
        End Sub

#Region "Properties"
        Public ReadOnly Property ClientContext() As Microsoft.SharePoint.Client.ClientContext
            Get
                Return _clientContext
            End Get
        End Property

        Public ReadOnly Property Web() As Microsoft.SharePoint.Client.Web
            Get
                Return _web
            End Get
        End Property

        Public ReadOnly Property PendingItems() As List(Of FieldDefinition.FieldSchemaReader.FieldSetting)
            Get
                Return _pendingEntries
            End Get
        End Property

        Public ReadOnly Property _serverPath() As String
            Get
                Return _groupName
            End Get
        End Property

        Public Property SiteKey() As String
            Get
                Return _culture
            End Get
            Set(ByVal value As String)
                _culture = value
            End Set
        End Property

        ''' <summary>
        ''' Loads the last sync time on first read, while the field still holds DateTime.MinValue.
        ''' Versions after 2007 call LoadSettings and 2007 calls LoadWebProperties. If loading
        ''' leaves the value at MinValue, every later read tries to load again.
        ''' </summary>
        Public ReadOnly Property LastModifiedTime() As DateTime
            Get
                If DateTime.Compare(_lastSyncTime, DateTime.MinValue) = 0 Then
                    If Version.VersionFamily > SPVersionFamily.SharePoint2007 Then
                        LoadSettings()
                    Else
                        LoadWebProperties()
                    End If
                End If
                Return _lastSyncTime
            End Get
        End Property

        Public ReadOnly Property SiteUrl() As String
            Get
                Return _siteUrl
            End Get
        End Property

        Public ReadOnly Property SiteName() As String
            Get
                Return _description
            End Get
        End Property

        Public ReadOnly Property WebTemplateName() As String
            Get
                Return _webTemplate
            End Get
        End Property

        Public ReadOnly Property WebLanguageName() As String
            Get
                Return _prefixText
            End Get
        End Property

        Public ReadOnly Property ContentPathName() As String
            Get
                Return _contentPath
            End Get
        End Property

        Public ReadOnly Property ThemeName() As String
            Get
                Return _localeText
            End Get
        End Property

        Public ReadOnly Property FontSchemaURL() As String
            Get
                Return _fontSchemaURL
            End Get
        End Property

        Public ReadOnly Property LayoutName() As String
            Get
                Return _cssClass
            End Get
        End Property

        Public ReadOnly Property MasterPageName() As String
            Get
                Return _email
            End Get
        End Property

        Public ReadOnly Property CustomCssName() As String
            Get
                Return _customCss
            End Get
        End Property

        Public ReadOnly Property IsRootWeb() As Boolean
            Get
                Return _isEnabled
            End Get
        End Property

        Public ReadOnly Property HasCustomMaster() As Boolean
            Get
                Return _hasCustomMaster
            End Get
        End Property

        Public ReadOnly Property ContentTypeList() As List(Of ContentTypeInfo2)
            Get
                Return _contentTypes
            End Get
        End Property

        Public ReadOnly Property AvailableContentTypeList() As List(Of ContentTypeInfo2)
            Get
                Return _availableContentTypes
            End Get
        End Property

        Public ReadOnly Property IsSynchronized() As Boolean
            Get
                Return _hasUniquePermissions2
            End Get
        End Property

        Public ReadOnly Property IsRefreshedFlag() As Boolean
            Get
                Return _isCopying
            End Get
        End Property

        Public ReadOnly Property MaxItemCount() As Integer
            Get
                Return _lastErrorCode
            End Get
        End Property

        ''' <summary>
        ''' Reads SiteHelper.ServerInfo on every access and stores it in _parentSettings, so the
        ''' returned value always reflects SiteHelper's current server information.
        ''' </summary>
        Public ReadOnly Property Version() As SiteVersion
            Get
                _parentSettings = SiteHelper.ServerInfo
                Return _parentSettings
            End Get
        End Property

        Public ReadOnly Property WebId() As Guid
            Get
                ' Guid.Empty marks web properties that have not been loaded, so the first read of
                ' any property guarded this way pulls them all in through one LoadWebProperties
                ' call.
                If _webId.Equals(Guid.Empty) Then
                    LoadWebProperties()
                End If
                Return _webId
            End Get
        End Property

        Public ReadOnly Property IsVisible() As Boolean
            Get
                If _webId.Equals(Guid.Empty) Then
                    LoadWebProperties()
                End If
                ' The result is the negation of _allowEdit, read after the lazy load.
                Return Not _allowEdit
            End Get
        End Property

        Public ReadOnly Property HasUniquePermissions() As Boolean
            Get
                Return _hasUniquePermissions
            End Get
        End Property

        Public ReadOnly Property FeatureXml() As XmlDocument
            Get
                Return _featureXml
            End Get
        End Property

        Public ReadOnly Property ListTotal() As Integer
            Get
                If _webId.Equals(Guid.Empty) Then
                    LoadWebProperties()
                End If
                Return _languageId
            End Get
        End Property

        Public ReadOnly Property LastModifiedByName() As String
            Get
                If _webId.Equals(Guid.Empty) Then
                    LoadWebProperties()
                End If
                Return _defaultDomain
            End Get
        End Property

        Public ReadOnly Property RevisionNumber() As UInteger
            Get
                If _webId.Equals(Guid.Empty) Then
                    LoadWebProperties()
                End If
                Return _revision
            End Get
        End Property

        Public ReadOnly Property WebPartTotal() As Integer
            Get
                ' The lazy load runs only for servers older than SharePoint 2013. On 2013 and
                ' later this returns _assignmentCount as it stands, without loading.
                If _managementClient.SharePointVersion < SPVersionFamily.SharePoint2013 AndAlso _webId.Equals(Guid.Empty) Then
                    LoadWebProperties()
                End If
                Return _assignmentCount
            End Get
        End Property

        Public ReadOnly Property LanguageCodeValue() As Short
            Get
                If _webId.Equals(Guid.Empty) Then
                    LoadWebProperties()
                End If
                Return _flags
            End Get
        End Property

        Public ReadOnly Property PublishedText() As String
            Get
                If _webId.Equals(Guid.Empty) Then
                    LoadWebProperties()
                End If
                ' Converts the Boolean field to text with CStr, which gives "True" or "False".
                Return CStr(_isDirty)
            End Get
        End Property

        Public ReadOnly Property TimeZoneIndexValue() As Integer
            Get
                Return _errorCode
            End Get
        End Property

        ''' <summary>
        ''' Default indexed property. When no system zone matches, or the lookup throws, it returns
        ''' the value of _daylightSupport left from an earlier call rather than a fresh answer for
        ''' dateValue.
        ''' </summary>
        Default Public ReadOnly Property IsDaylightSavingTime(ByVal dateValue As DateTime) As Boolean
            Get
                Try
                    For Each zone As TimeZoneInfo In TimeZoneInfo.GetSystemTimeZones()
                        ' A system zone matches when its display name equals the stored zone name
                        ' with GMT replaced by UTC. The stored flag is set to whether the matching
                        ' zone is in daylight saving time on dateValue.
                        If String.Equals(zone.DisplayName, CStr(_defaultValue.Replace("GMT", "UTC")), StringComparison.InvariantCultureIgnoreCase) Then
                            ' Stores the answer in the field so that it is kept as the fallback
                            ' for later calls that find no match.
                            _daylightSupport = zone.IsDaylightSavingTime(dateValue)
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Pelvera.SharePoint.Area.Web.IsDaylightSavingTime", "An error occured while trying to read the time zone. ", ex.Message)
                End Try
                ' CBool converts the stored flag, whatever its declared type, to the Boolean
                ' result.
                Return CBool(_daylightSupport)
            End Get
        End Property

        Public ReadOnly Property RequestManager() As SharePointConnection Implements IRemoteObject.RequestManager
            Get
                Return _managementClient
            End Get
        End Property
#End Region

        Public ReadOnly Property SubWebs() As DisplayOptions
            Get
                Dim collected As DisplayOptions = _displayOptions
                Try
                    ' Sub-webs are collected once. If collection throws, the object created before
                    ' the failure is returned but not cached, so the next access collects again.
                    If collected Is Nothing Then
                        collected = New DisplayOptions(Me)
                        _managementClient.DispatchCollectRequest(RequestManagement.RequestType.CollectSubWeb, collected, False, "")
                        _displayOptions = collected
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Pelvera.SharePoint.Area.Web.SubWebs", "An error occured while trying to retrieve the subwebs.  ", ex.Message)
                End Try
                Return collected
            End Get
        End Property

        ''' <summary>
        ''' Collects the lists when none are cached or the cached collection is empty, so a web with
        ''' no lists is queried again on every read. The new collection is assigned before the
        ''' dispatch, so if collection throws, the partly filled collection is kept and returned.
        ''' </summary>
        Public ReadOnly Property Lists() As Pelvera.SharePoint.Remoting.SPListCollection
            Get
                Try
                    If _listCollection Is Nothing OrElse _listCollection.Count = 0 Then
                        _listCollection = New Pelvera.SharePoint.Remoting.SPListCollection(Me)
                        _managementClient.DispatchCollectRequest(RequestManagement.RequestType.CollectListWithXmlResult, _listCollection, False, "")
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Pelvera.SharePoint.Area.Web.Lists", "An error occured while trying to retrieve the lists ", ex.Message)
                End Try
                Return _listCollection
            End Get
        End Property

        ''' <summary>
        ''' Sets the flag that IsRefreshedFlag reports. Nothing shown here resets it.
        ''' </summary>
        Public Sub MarkRefreshed()
            _isCopying = True
        End Sub

        ''' <summary>
        ''' Runs the collect-and-cache request only when no file exists at CacheFolder, passing that
        ''' path so the collected lists are written there. Once the file exists it is reused, so
        ''' lists changed later are not reflected until the file is removed. Failures are logged and
        ''' not rethrown.
        ''' </summary>
        Public Sub EnsureListCache()
            Try
                If Not IO.File.Exists(CacheFolder) Then
                    _managementClient.DispatchCollectRequest(RequestType.CollectListAndCache, New Pelvera.SharePoint.Remoting.SPListCollection(Me), False, CacheFolder)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Pelvera.SharePoint.Area.Web.CollectAndCacheLists", "An error occured while trying to cache the lists. ", ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Finds the list that owns listUrl by scanning the cached XML fragment for the first
        ''' element whose computed absolute URL matches. It builds a ListDefinition for that element
        ''' and returns Nothing when nothing matches or reading fails.
        ''' </summary>
        Public Function FindListDefinition(ByVal listUrl As String) As SiteManagement.ListDefinition

            ' The cache file must exist before the reader opens it. If caching failed, Create
            ' throws and the outer handler logs it.
            EnsureListCache()
            Dim _list As SiteManagement.ListDefinition = Nothing
            Dim objXmlReader As XmlReader
            Dim objXmlReaderSettings As XmlReaderSettings = New XmlReaderSettings()
            objXmlReader = Nothing
            Try
                ' Fragment conformance lets the cache hold several top-level elements instead of
                ' one root element.
                objXmlReaderSettings.ConformanceLevel = System.Xml.ConformanceLevel.Fragment
                objXmlReader = Xml.XmlReader.Create(CacheFolder, objXmlReaderSettings)
                objXmlReader.MoveToElement()
                While objXmlReader.Read()
                    Dim scopeId As String
                    Dim attribValue As String
                    Dim absoluteURL As String
                    Dim listPath As String
                    Dim subString As String
                    If objXmlReader.NodeType = XmlNodeType.Element Then
                        ' The match below runs only for elements whose name is not List under an
                        ' invariant, case-insensitive check. Elements named List are passed over.
                        If Not (String.Equals("List", objXmlReader.Name, StringComparison.InvariantCultureIgnoreCase)) Then
                            attribValue = objXmlReader.GetAttribute(SPObjectStatic.DefaultViewUrl)
                            subString = objXmlReader.GetAttribute(SPObjectStatic.ListURL)
                            scopeId = objXmlReader.GetAttribute("ScopeId")
                            ' absoluteURL starts empty for each element and is set only at the end
                            ' of the path logic that succeeds. Any exception partway through
                            ' leaves it empty, so that element cannot match.
                            absoluteURL = String.Empty
                            listPath = String.Empty
                            ' With a default view URL, the list path comes from that URL. For
                            ' example, /sites/a/Shared Documents/Forms/AllItems.aspx is cut at its
                            ' last separator to /sites/a/Shared Documents/Forms, and the Forms
                            ' step cuts once more to /sites/a/Shared Documents.
                            If Not String.IsNullOrEmpty(attribValue) Then
                                Try
                                    If attribValue.EndsWith(SPObjectStatic.aspxExtension, StringComparison.InvariantCultureIgnoreCase) Then
                                        ' If the URL contains no ForwardSlash, LastIndexOf returns
                                        ' -1 and Substring throws. The handler below then logs it
                                        ' and absoluteURL stays empty.
                                        listPath = attribValue.Substring(0, attribValue.LastIndexOf(SPObjectStatic.ForwardSlash, StringComparison.InvariantCultureIgnoreCase)).Trim()
                                    Else
                                        listPath = attribValue
                                    End If
                                    If listPath.EndsWith(SPObjectStatic.Forms) Then
                                        listPath = listPath.Substring(0, listPath.LastIndexOf(SPObjectStatic.ForwardSlash, StringComparison.InvariantCultureIgnoreCase)).Trim
                                    End If

                                    ' A missing ListURL attribute comes back as Nothing, which
                                    ' VB's = treats as equal to String.Empty, so in that case the
                                    ' web prefix is derived from the view URL instead.
                                    If subString = String.Empty AndAlso Not String.IsNullOrEmpty(attribValue) Then
                                        Dim strTemp As String
                                        strTemp = String.Empty
                                        If attribValue.EndsWith(SPObjectStatic.aspxExtension, StringComparison.InvariantCultureIgnoreCase) Then
                                            strTemp = attribValue.Substring(0, attribValue.LastIndexOf(SPObjectStatic.ForwardSlash, StringComparison.InvariantCultureIgnoreCase)).Trim()
                                        Else
                                            strTemp = attribValue
                                        End If
                                        'In case of Page Libraries, server relative url contains "Pages" after last slash.
                                        If scopeId = 1 AndAlso strTemp.EndsWith(ListNames.Pages) Then
                                            strTemp = strTemp.Substring(0, strTemp.LastIndexOf(SPObjectStatic.ForwardSlash, StringComparison.InvariantCultureIgnoreCase)).Trim()
                                        End If
                                        If scopeId = 1 Then
                                            subString = strTemp.Substring(0, strTemp.LastIndexOf(SPObjectStatic.ForwardSlash, StringComparison.InvariantCultureIgnoreCase)).Trim()
                                        Else
                                            ' Outside scope 1 the prefix is also cut at the last
                                            ' ForwardSlash.
                                            subString = strTemp.Substring(0, strTemp.LastIndexOf(SPObjectStatic.ForwardSlash, StringComparison.InvariantCultureIgnoreCase)).Trim()
                                        End If
                                        ' When the cut leaves nothing, which happens when the only
                                        ' separator is the first character, the prefix becomes a
                                        ' single ForwardSlash so the EndsWith test below still has
                                        ' a value.
                                        If subString = String.Empty Then
                                            subString = SPObjectStatic.ForwardSlash
                                        End If
                                    End If
                                    If SiteUrl.EndsWith(subString, True, System.Globalization.CultureInfo.InvariantCulture) Then
                                        absoluteURL = SiteUrl.Remove(SiteUrl.LastIndexOf(subString, StringComparison.InvariantCultureIgnoreCase)) & listPath
                                    Else
                                        absoluteURL = SiteUrl & listPath
                                    End If
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Pelvera.SharePoint.Area.Web.GetList", "An error occured while trying to retrieve the list. ", ex.Message)
                                End Try
                            Else
                                ' With no default view URL, the list path is the list's root
                                ' folder. On 2010 and later it is fetched through the client model
                                ' by the element's ID; on older servers it is read from the legacy
                                ' collector's list XML.
                                If Version.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                                    Try
                                        Dim tList As Microsoft.SharePoint.Client.List = _managementClient.ModernCollector.FindList(Me, objXmlReader.GetAttribute("ID"))
                                        listPath = tList.RootFolder.ServerRelativeUrl
                                        If SiteUrl.EndsWith(subString, True, System.Globalization.CultureInfo.InvariantCulture) Then
                                            absoluteURL = SiteUrl.Remove(SiteUrl.LastIndexOf(subString, StringComparison.InvariantCultureIgnoreCase)) & listPath
                                        Else
                                            absoluteURL = SiteUrl & listPath
                                        End If
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Pelvera.SharePoint.Area.Web.GetList", "An error occured while trying to retrieve the list. ", ex.Message)
                                    End Try
                                Else
                                    Dim _stsadmList As XmlElement
                                    Try
                                        _stsadmList = _managementClient.LegacyCollector.LoadList(SiteUrl, New Guid(objXmlReader.GetAttribute("ID")), CStr(False), False)
                                        ' When the legacy collector returns no element, listPath
                                        ' stays empty and absoluteURL falls back to SiteUrl or its
                                        ' trimmed form alone.
                                        If _stsadmList IsNot Nothing Then
                                            listPath = _stsadmList.Attributes(SPObjectStatic.RootFolder).Value
                                        End If
                                        If SiteUrl.EndsWith(subString, True, System.Globalization.CultureInfo.InvariantCulture) Then
                                            absoluteURL = SiteUrl.Remove(SiteUrl.LastIndexOf(subString, StringComparison.InvariantCultureIgnoreCase)) & listPath
                                        Else
                                            absoluteURL = SiteUrl & listPath
                                        End If
                                    Catch ex As Exception
                                        _stsadmList = Nothing
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Schema.XForm.Method, "", ex.Message)
                                        ' The inner exception is logged as its own entry so the
                                        ' underlying cause is kept alongside the outer message.
                                        If ex.InnerException IsNot Nothing Then
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Schema.XForm.Method, "", ex.InnerException.Message)
                                        End If
                                    End Try
                                End If
                            End If
                            ' A cached element matches when its computed absoluteURL equals
                            ' listUrl ignoring case, or when the trimmed, lowercased listUrl fits
                            ' the pattern formed by absoluteURL plus the Wildcard value under the
                            ' Like operator, so a URL inside the list can also match. An element
                            ' whose absoluteURL is empty never matches.
                            If Not String.IsNullOrEmpty(absoluteURL) AndAlso (String.Equals(absoluteURL, listUrl, StringComparison.InvariantCultureIgnoreCase) OrElse listUrl.Trim().ToLowerInvariant() Like absoluteURL.Trim().ToLowerInvariant() & SPObjectStatic.Wildcard) Then
                                Dim xmlDoc As XmlDocument = New XmlDocument()
                                ' ReadOuterXml copies the matched element and moves the reader
                                ' past it. Since the loop exits right after this, the first match
                                ' wins.
                                xmlDoc.LoadXml(objXmlReader.ReadOuterXml())
                                Dim listElement As XmlNode = xmlDoc.DocumentElement
                                ' On 2007 and earlier the cached element itself defines the list.
                                ' On later versions the list is fetched again by ID and built from
                                ' its server SchemaXml, which costs one more round trip for each
                                ' lookup.
                                If SiteHelper.SharePointVersion <= SPVersionFamily.SharePoint2007 Then
                                    _list = New SiteManagement.ListDefinition(CType(listElement, XmlElement), Me)
                                Else
                                    Dim list As Microsoft.SharePoint.Client.List = SiteHelper.ModernCollector.FindList(Me, listElement.Attributes("ID").Value)
                                    Dim schemaDoc As XmlDocument = New XmlDocument()
                                    schemaDoc.LoadXml(list.SchemaXml)
                                    Dim schemaElement As XmlNode = schemaDoc.DocumentElement
                                    _list = New SiteManagement.ListDefinition(CType(schemaElement, XmlElement), Me)
                                End If
                                ' The append mode from this web is copied onto the definition
                                ' before it is returned.
                                _list.FillInAppendMode = AppendType
                                Exit While
                            End If
                        End If
                    End If
                End While
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Pelvera.SharePoint.Area.Web.GetList", "An error occured while trying to load the web.  ", ex.Message)
            Finally
                ' The reader is closed in Finally so the cache file is released on success, on no
                ' match, and on error alike.
                If Not objXmlReader Is Nothing Then
                    objXmlReader.Close()
                End If
            End Try
            Return _list
        End Function

    End Class
End Namespace
