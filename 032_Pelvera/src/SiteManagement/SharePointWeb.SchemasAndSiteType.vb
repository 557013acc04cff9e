' Adds the web-level operations of SharePointWeb: reading list templates, finding parent and root
' webs, detecting 2003-family area and portal sites, extracting names from URLs, connecting a
' search service, and filling create and update schemas for copying webs. Most methods branch on
' Version.VersionFamily, using the client object model for the 2010 family and later and SOAP
' services or the legacy collector otherwise. Nearly every method catches its own exceptions, logs
' them through ErrorLog and returns a default or partial result instead of throwing. Shared fields
' such as _cachedRootWeb, _isLoaded and _connectionInfo carry state between calls.
Imports System.Xml

Imports Microsoft.SharePoint.Client

Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.WebManagement
Imports Pelvera.SharePoint.Remoting.ROMDefinitionManagement
Imports Pelvera.Windows.Application.Logging
Imports App.SharePointSync

Namespace SiteManagement
Partial Public Class SharePointWeb
    Implements IDisposable, IRemoteObject, ICopyable(Of SharePointWeb, XWebCreate, XWebUpdate)

#Region " Web "

    ''' <summary>
    ''' Returns the templates available on this web. On the 2010 family and later it loads
    ''' ListTemplates through a ClientContext and maps BaseType to a category text; otherwise it
    ''' calls the Webs SOAP service and reads the attributes of each returned node. Both paths build
    ''' each ListTemplateInfo from a numeric type id, name, internal name, category and feature id.
    ''' </summary>
    Public Function GetListTemplates() As List(Of ListTemplateInfo)

        Dim lst As New List(Of ListTemplateInfo)
        Dim itemCollection As ListTemplateCollection
        Dim templateNodes As XmlNodeList
        Dim resultNode As XmlNode = Nothing
        Dim webService As Webs = Nothing
        Dim categoryValue As String = String.Empty
        Dim id As String = String.Empty
        Dim name As String = String.Empty
        Dim internalName As String = String.Empty
        Dim displayName As String = String.Empty
        Dim featureId As String = String.Empty

        If Version.VersionFamily >= SPVersionFamily.SharePoint2010 Then

            ' Using disposes the context, and the return inside it means the SOAP path below runs
            ' only for older versions.
            Using context As ClientContext = Connection.GetClientContext(SiteUrl)
                Dim nativeWeb As Web = context.Web
                itemCollection = nativeWeb.ListTemplates
                context.Load(itemCollection)
                context.ExecuteQuery()

                For Each item As ListTemplate In itemCollection
                    ' Errors are caught for each template separately, so an unreadable template is
                    ' logged and skipped while the rest are kept.
                    Try
                        Select Case item.BaseType
                            Case BaseType.DocumentLibrary
                                categoryValue = Resources2.MessageStrings.DocumentLibraryCategory
                            Case BaseType.DiscussionBoard
                                categoryValue = Resources2.MessageStrings.DiscussionBoardCategory
                            Case BaseType.GenericList
                                categoryValue = Resources2.MessageStrings.GenericListCategory
                            Case BaseType.Issue
                                categoryValue = Resources2.MessageStrings.IssueCategory
                            Case BaseType.Survey
                                categoryValue = Resources2.MessageStrings.SurveyCategory
                            Case BaseType.Unused
                                categoryValue = Resources2.MessageStrings.UnusedCategory
                            Case BaseType.None
                                categoryValue = Resources2.MessageStrings.NoneCategory
                        End Select

                        name = item.Name
                        internalName = item.InternalName
                        ' ListTemplateTypeKind is turned into text here and back into a number by
                        ' CInt below.
                        id = item.ListTemplateTypeKind.ToString
                        ' The feature id fills the fifth argument, the same slot the SOAP path
                        ' fills from the FeatureId attribute.
                        displayName = item.FeatureId.ToString

                        lst.Add(
                            New ListTemplateInfo(
                            CInt(id),
                            name,
                            internalName,
                            categoryValue,
                            displayName))

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.WebLogSource, Resources2.MessageStrings.ListTemplateReadError, ex.Message)
                    End Try
                Next
            End Using

            Return lst

        End If

        Try

            webService = New Webs()
            webService.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.Web)
            webService.Credentials = Connection.Credentials
            ' Credentials and the connection's SOAP authentication have to be applied before the
            ' service is called.
            Connection.ApplySoapAuthentication(webService, SiteUrl)

            resultNode = webService.GetListTemplates()

            templateNodes = resultNode.ChildNodes
            For Each templateNode As XmlNode In templateNodes
                If Not templateNode.Attributes(Resources2.MessageStrings.TypeAttribute) Is Nothing Then
                    id = templateNode.Attributes(Resources2.MessageStrings.TypeAttribute).Value
                End If
                If Not templateNode.Attributes(Resources2.MessageStrings.NameAttribute) Is Nothing Then
                    name = templateNode.Attributes(Resources2.MessageStrings.NameAttribute).Value
                End If
                If Not templateNode.Attributes(Resources2.MessageStrings.InternalNameAttribute) Is Nothing Then
                    internalName = templateNode.Attributes(Resources2.MessageStrings.InternalNameAttribute).Value
                End If
                If Not templateNode.Attributes(Resources2.MessageStrings.CategoryAttribute) Is Nothing Then
                    categoryValue = templateNode.Attributes(Resources2.MessageStrings.CategoryAttribute).Value
                End If
                If Not templateNode.Attributes(Resources2.MessageStrings.FeatureIdAttribute) Is Nothing Then
                    featureId = templateNode.Attributes(Resources2.MessageStrings.FeatureIdAttribute).Value
                End If
                ' On this path any failure, such as a Type value that CInt cannot convert, ends
                ' the whole loop; the outer handler logs it, and the templates read so far are
                ' still returned.
                lst.Add(New ListTemplateInfo(CInt(id), name, internalName, categoryValue, featureId))
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.WebLogSource, Resources2.MessageStrings.ListTemplateServiceError, ex.Message)
        Finally
            ' The service proxy is disposed whether or not the call succeeded.
            If webService IsNot Nothing Then
                webService.Dispose()
            End If
        End Try


        Return lst

    End Function

    Public ReadOnly Property ConfigXml() As XmlDocument
        Get
            Return _configXml
        End Get
    End Property

    ''' <summary>
    ''' Walks upward through RootWeb until it reaches a web whose IsVisible is True and returns that
    ''' web; it returns Nothing when the chain runs out or any step throws.
    ''' </summary>
    Private Function FindRootWeb(ByVal candidate As SharePointWeb) As SharePointWeb

        Dim findWeb As SharePointWeb = Nothing

        Try
            'Check to see if this web is a root web of a site collection
            If candidate.IsVisible Then
                findWeb = candidate
                Return findWeb
            End If

            'Not root, try to find the root
            Dim parent As SharePointWeb = candidate.RootWeb
            If Not parent Is Nothing Then
                findWeb = FindRootWeb(parent)
            End If

        Catch ex As Exception
            findWeb = Nothing
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.WebLogSource, Resources2.MessageStrings.RootWebLookupError, ex.Message)
        End Try

        Return findWeb

    End Function

    ''' <summary>
    ''' Loads the parent web into _cachedRootWeb by cutting the last path segment from SiteUrl, so
    ''' a/b/c gives a/b. On the 2010 family and later the parent is fetched only when its URL is no
    ''' shorter than the root web's URL; otherwise _cachedRootWeb is left unchanged. A URL with no
    ''' separator makes Remove throw, and the handler then sets _cachedRootWeb to Nothing.
    ''' </summary>
    Private Sub LoadParent()

        Dim parentUrl As String = String.Empty

        Try

            If Version.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                parentUrl = SiteUrl.Remove(SiteUrl.LastIndexOfAny(Resources2.MessageStrings.PathSeparators))
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.WebLogSource, Resources2.MessageStrings.ParentWebLogFormat, Resources2.MessageStrings.ParentWebLookupText, parentUrl, SiteUrl)

                If parentUrl.Length >= Root.SiteUrl.Length Then
                    _cachedRootWeb = Connection.ModernCollector.GetWeb(parentUrl, Nothing)
                End If
            Else
                parentUrl = SiteUrl.Remove(SiteUrl.LastIndexOfAny(Resources2.MessageStrings.PathSeparators))
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.WebLogSource, Resources2.MessageStrings.ParentWebLogFormat, Resources2.MessageStrings.ParentWebLookupText, parentUrl, SiteUrl)

                _cachedRootWeb = Connection.LegacyCollector.GetWebByUrl(parentUrl, Nothing, True)
            End If
        Catch ex As Exception
            _cachedRootWeb = Nothing
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.WebLogSource, Resources2.MessageStrings.ParentWebLogFormat, parentUrl, SiteUrl, ex.Message)
        End Try
    End Sub

    '<Summary>
    'Is this web is the area(publishing)?
    'I actually use hidden property of Web Application to find the ID of portal web. Then if two webIDs matches,
    'I style this site as "area(publishing)"
    '</Summary>
    Private Sub InitializeSiteType()
        ' Runs once per instance: _isLoaded is set in Finally, so a detection that fails is not
        ' retried.
        If Not _isLoaded Then
            Try
                ' Only 2003-family area sites get a SubArea; every other web keeps its current
                ' site type.
                If Version.VersionFamily = SPVersionFamily.SharePoint2003 AndAlso SiteUrlResolver.IsAreaSite(SiteUrl, Connection) Then
                    'This is WSS2.0
                    Dim guidOfPortalSiteCollectionWeb As Guid = Guid.Empty

                    Dim guidOfWeb As Guid = Guid.Empty

                    guidOfPortalSiteCollectionWeb = Connection.LegacyCollector.GetHomeAreaId(SiteUrl)
                    guidOfWeb = Connection.LegacyCollector.GetAreaIdForUrl(SiteUrl)

                    ' An empty area id leaves the settings unset. An id equal to the home area id
                    ' marks the portal site, and any other id marks an area.
                    If Not guidOfWeb.Equals(Guid.Empty) Then
                        _fieldSettings = New SubArea(Connection, Me, guidOfWeb, _serverPath, SiteUrl)
                        If Object.Equals(guidOfWeb, guidOfPortalSiteCollectionWeb) Then
                            _parentSettings.SiteType = SPSiteType.PortalSite
                        Else
                            _parentSettings.SiteType = SPSiteType.Area
                        End If
                    End If
                End If
            Catch ex As Exception
                _fieldSettings = Nothing
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.AreaLogSource, Resources2.MessageStrings.AreaDetectionError, SiteUrl, ex.Message)
            Finally
                _isLoaded = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads the web properties first if the web id is still empty, then reports ready only when a
    ''' connection handle exists and is active.
    ''' </summary>
    Private ReadOnly Property IsWebReady() As Boolean
        Get
            If _webId.Equals(Guid.Empty) Then
                LoadWebProperties()
            End If

            If _connectionHandle Is Nothing OrElse _connectionHandle.IsActive = False Then
                Return False
            End If

            Return True
        End Get
    End Property

    ''' <summary>
    ''' For a 2003-family URL ending in the page suffix, returns through the ByRef argument the last
    ''' path segment with the suffix removed; otherwise the argument is left unchanged. Replace
    ''' removes every occurrence of the suffix in that segment, not only the final one.
    ''' </summary>
    Friend Sub ExtractPageName(ByVal userIdentity As String, ByRef userDisplayName As String)

        Try

            If Version.VersionFamily = SPVersionFamily.SharePoint2003 AndAlso userIdentity.EndsWith(Resources2.MessageStrings.PageSuffix, StringComparison.InvariantCultureIgnoreCase) Then
                Dim command As String = userIdentity.Substring(userIdentity.LastIndexOfAny(Resources2.MessageStrings.PathSeparators) + 1)
                userDisplayName = command.Replace(Resources2.MessageStrings.PageSuffix, "")
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.WebLogSource, Resources2.MessageStrings.NameExtractionError, userIdentity, userDisplayName, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns through groupName the text of headerText that starts four characters after the last
    ''' occurrence of the marker. When the marker is absent, the miss is logged and groupName keeps
    ''' its incoming value.
    ''' </summary>
    Friend Sub ExtractSuffix(ByVal headerText As String, ByRef groupName As String)

        Try
            Dim headerNameKeyIndex As Integer = headerText.LastIndexOf(Resources2.MessageStrings.SuffixMarker)
            If headerNameKeyIndex > -1 Then
                groupName = headerText.Substring(headerNameKeyIndex + 4)
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.WebLogSource, Resources2.MessageStrings.SuffixNotFoundFormat, headerText, Resources2.MessageStrings.SuffixNotFoundText)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.WebLogSource, Resources2.MessageStrings.NameExtractionError, headerText, groupName, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure a search client is stored in _connectionInfo and reports whether that worked. Up
    ''' to the 2010 family, the legacy client is created only when none is cached. Later versions
    ''' build a new enterprise client on every call, because the Nothing check tests a local
    ''' variable that was just declared. Any failure, including the DirectCast to
    ''' SearchServiceClient, clears the cache and returns False.
    ''' </summary>
    Private Function EnsureSearchService() As Boolean

        Dim isAvailable As Boolean = True

        Dim urlRequest As SearchUrlRequest = Nothing
        Dim enterpriseRequest As EnterpriseSearchRequest = Nothing

        If Connection.SharePointVersion <= SPVersionFamily.SharePoint2010 Then
            'Backward compatible
            If _connectionInfo Is Nothing Then
                Try
                    urlRequest = New SearchUrlRequest(Me)
                    _connectionInfo = DirectCast(urlRequest.ExecuteSearch, SearchQueries.SearchServiceClient)
                Catch ex As Exception
                    isAvailable = False
                    _connectionInfo = Nothing
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.WebLogSource, Resources2.MessageStrings.SearchServiceError, ex.Message)
                End Try
            End If
        Else
            'SharePoint 2013
            If enterpriseRequest Is Nothing Then
                Try
                    enterpriseRequest = New EnterpriseSearchRequest(Me)
                    _connectionInfo = DirectCast(enterpriseRequest.CreateEnterpriseSearch, SearchQueries.SearchServiceClient)
                Catch ex As Exception
                    isAvailable = False
                    _connectionInfo = Nothing
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.WebLogSource, Resources2.MessageStrings.SearchServiceError, ex.Message)
                End Try
            End If
        End If

        Return isAvailable

    End Function


    ''' <summary>
    ''' Fills a creation schema from this web's values, with unique permissions always off. A
    ''' failure after the schema is constructed returns the partly filled object rather than
    ''' Nothing.
    ''' </summary>
    Public Function GetCreateSchema() As XWebCreate Implements ICopyable(Of SharePointWeb, XWebCreate, XWebUpdate).GetCreateSchema

        Dim webCreate As XWebCreate = Nothing

        Try

            webCreate = New XWebCreate()

            webCreate.Title = _serverPath
            webCreate.Description = SiteName
            webCreate.Template = LastModifiedByName
            webCreate.Language = MaxItemCount
            webCreate.UseUniquePermissions = False

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.WebLogSource, Resources2.MessageStrings.CreateSchemaError, ex.Message)
        End Try

        Return webCreate

    End Function

    ''' <summary>
    ''' Fills an update schema from source, not from this instance. UpdateType is set to time zone
    ''' plus sort order only when the source's connection is active, and otherwise keeps its
    ''' default. Errors are logged and the partly filled schema is returned.
    ''' </summary>
    Public Function GetUpdateSchema(ByVal source As SharePointWeb, ByVal copy As RemoteObjectCopyType) As XWebUpdate Implements ICopyable(Of SharePointWeb, XWebCreate, XWebUpdate).GetUpdateSchema

        Dim webUpdate As XWebUpdate = Nothing

        Try

            webUpdate = New XWebUpdate()

            webUpdate.Title = source._serverPath
            webUpdate.Description = source.SiteName
            webUpdate.CalendarType = source.LanguageCodeValue
            webUpdate.LocaleID = source.ListTotal
            webUpdate.TimeZone = source.WebPartTotal
            webUpdate.TimeFormat = source.PublishedText
            webUpdate.SortOrder = source.RevisionNumber


            If source._connectionHandle.IsActive Then
                webUpdate.UpdateType = WebUpdateType.UpdateTimeZone Or WebUpdateType.UpdateSortOrder
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.WebLogSource, Resources2.MessageStrings.UpdateSchemaError, ex.Message)
        End Try

        Return webUpdate

    End Function

#End Region 'Management

End Class
End Namespace
