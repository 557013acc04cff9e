' Loads a web's settings and looks up the objects inside it: field settings, files, folders, list
' items, lists, sub webs and users. Most lookups pick a modern or legacy collector from the
' SharePoint version. They catch exceptions, write them to the error log and return Nothing, False
' or the unknown-user marker. File, folder, item and generic lookups all build an ItemCollector
' for the key, call Search, check ItemType and then read the matching Current property. User
' lookups call LoadUsers first, then query by login name, email, display name or ID in turn, and
' can fall back to the people web service in ResolveUsers.
Imports SiteManagement.SharePointWeb
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.PeopleManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.Windows.Application.Logging
Imports App.SharePointSync
Imports SharePointDefinition
Imports System.Globalization

Namespace SiteManagement
Partial Public Class SharePointWeb : Implements IDisposable, IRemoteObject, ICopyable(Of SharePointWeb, XWebCreate, XWebUpdate)

    'Loads the settings of the web
    Friend Sub LoadSettings()

        ' One Try covers every step, so a failure in any collector call also skips the later
        ' steps, including the feature check, and _isConnected keeps its earlier value.
        Try

            ' Versions of 1 or lower load nothing from the modern collector and only get the
            ' feature flag below. For example, version 2 loads properties and theme but not
            ' counts, and version 3 loads all three.
            If SiteHelper.SharePointVersion > 1 Then

                SiteHelper.ModernCollector.LoadWebProperties(Me, _webTemplate, _defaultDomain, _customCss, _isEnabled, _hasCustomMaster, _contentTypes, _hasUniquePermissions2, _availableContentTypes, _lastSyncTime, _prefixText)

                If SiteHelper.SharePointVersion > 2 Then

                    SiteHelper.ModernCollector.LoadWebCounts(Me, _errorCode, _assignmentCount, _defaultValue)

                End If

                SiteHelper.ModernCollector.LoadWebTheme(Me, _contentPath, _localeText, _fontSchemaURL, _cssClass, _email)

            End If

            ' The feature check runs for every version and goes through the legacy collector
            ' against ResolvedUrl.
            Dim featureId As String = ResourceStrings.FeatureId()
            _isConnected = SiteHelper.LegacyCollector.IsFeatureActivated(ResolvedUrl, featureId)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.LoadSettingsError(), ex.Message)
        End Try

    End Sub

    'Implements the method to dispose resources
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Setting the handle to Nothing after disposing it makes a second Dispose call do nothing.
        If _connectionHandle IsNot Nothing Then
            _connectionHandle.Dispose()
            _connectionHandle = Nothing
        End If
    End Sub

    Public Sub Reset()
    End Sub

    Public Sub ClearPrincipals()
        ' Only the _pendingRoles cache is dropped, so the next FindPrincipalByKey reloads it from
        ' the server; entries added through AddPrincipal stay.
        Me._pendingRoles = Nothing
    End Sub

    Public Sub AddPrincipal(ByVal e As FieldDefinition.FieldSchemaReader.FieldSetting)
        ' The list is created on first use. Duplicates are allowed, and because FindPrincipal
        ' takes the first match, the entry added earliest wins.
        If Me._pendingEntries Is Nothing Then
            Me._pendingEntries = New List(Of FieldDefinition.FieldSchemaReader.FieldSetting)
        End If

        Me._pendingEntries.Add(e)
    End Sub

    ''' <summary>
    ''' Searches only the entries added through AddPrincipal and returns Nothing when there are none
    ''' or none match.
    ''' </summary>
    Public Function FindPrincipal(ByVal key As String) As FieldDefinition.FieldSchemaReader.FieldSetting
        Dim d As New NameFilter()
        d.Key = key

        Dim res As FieldDefinition.FieldSchemaReader.FieldSetting = Nothing
        If Me._pendingEntries IsNot Nothing AndAlso Me._pendingEntries.Count > 0 Then

            ' A key that contains the path separator anywhere is matched as a URL; any other key
            ' is matched as a name.
            If (d.Key.Contains(ResourceStrings.PathSeparator())) Then
                res = Me._pendingEntries.Where(AddressOf d.MatchesUrl).FirstOrDefault()
            Else
                res = Me._pendingEntries.Where(AddressOf d.MatchesName).FirstOrDefault()
            End If

        End If

        Return res
    End Function

    ''' <summary>
    ''' Matching uses webURL alone. listId and id are used only when the cache is empty and has to
    ''' be loaded.
    ''' </summary>
    Public Function FindPrincipalByKey(ByVal listId As String, ByVal webURL As String, ByVal id As Guid) As FieldDefinition.FieldSchemaReader.FieldSetting
        Dim s As New PrincipalFilter()
        s.Key = webURL

        ' The cache is filled once, and later calls ignore listId and id until ClearPrincipals
        ' resets it.
        If Me._pendingRoles Is Nothing Then

            ' For a version family other than 2013 or 2010 the list stays empty, so every lookup
            ' returns Nothing. For 2013, listId must parse as a Guid or the constructor throws to
            ' the caller, because this method has no Try.
            Me._pendingRoles = New List(Of FieldDefinition.FieldSchemaReader.FieldSetting)

            If Version.VersionFamily = SPVersionFamily.SharePoint2013 Then
                Me._pendingRoles = ContentSynchronizer.GetFieldSettings(Me, New Guid(listId))
            ElseIf Version.VersionFamily = SPVersionFamily.SharePoint2010 Then
                Me._pendingRoles = ContentSynchronizer.GetRootFieldSettings(Root, id)
            End If

        End If

        Dim f As FieldDefinition.FieldSchemaReader.FieldSetting
        ' Uses the same URL-or-name split on the separator as FindPrincipal.
        If s.Key.Contains(ResourceStrings.PathSeparator()) Then
            f = Me._pendingRoles.Where(AddressOf s.MatchesUrl).FirstOrDefault()
        Else
            f = Me._pendingRoles.Where(AddressOf s.MatchesName).FirstOrDefault()
        End If

        ' This message is logged on every call, whether or not a setting was found.
        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.FindPrincipalMessage(), ResourceStrings.FindPrincipalDetail())
        Return f
    End Function

    Public Overloads Function GetFile(ByVal key As String) As ResourceLinkRewriter
        Dim res As ResourceLinkRewriter = Nothing

        Dim sq As ItemCollector
        Try
            ' Search is limited to files, and a result is returned only if the collector reports a
            ' File. Any exception is logged with the key and gives Nothing.
            sq = New ItemCollector(Me, key)
            sq.Search(SearchType.File)

            If sq.ItemType = RemoteObjectType.File Then
                res = sq.CurrentFile
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.GetFileError(), key, ex.Message)
        Finally
            sq = Nothing
        End Try

        Return res
    End Function

    Public Function GetFolder(ByVal key As String) As RemoteListItem
        Dim res As RemoteListItem = Nothing

        Dim sq As ItemCollector
        Try
            sq = New ItemCollector(Me, key)
            sq.Search(SearchType.Folder)

            ' When the key resolves to a whole list, that list's root folder is returned, so
            ' callers always get a folder for either kind of key.
            If sq.ItemType = RemoteObjectType.Folder Then
                res = sq.CurrentFolder
            ElseIf sq.ItemType = RemoteObjectType.List Then
                res = sq.CurrentContainer.RootFolder
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.GetFolderError(), key, ex.Message)
        Finally
            sq = Nothing
        End Try

        Return res
    End Function

    Public ReadOnly Property IsEnabled() As Boolean
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property CacheFolder() As String
        Get
            ' The path is the login user name, then the web id with any surrounding braces
            ' removed, then the cache file name. For example, an id "{abc}" gives the folder "abc"
            ' under the user name. The folder is created on each read if it is missing, and the
            ' file path is returned.
            Dim basePath As String = SiteHelper.LoginUserName
            Dim webIdText As String = WebId.ToString()
            Dim trimmedId As String = webIdText.TrimStart("{"c)
            Dim folderPath As String = IO.Path.Combine(basePath, trimmedId.TrimEnd("}"c))
            If Not IO.Directory.Exists(folderPath) Then
                IO.Directory.CreateDirectory(folderPath)
            End If
            Return IO.Path.Combine(folderPath, ResourceStrings.CacheFileName())
        End Get
    End Property

    Public Overloads Function GetListItem(ByVal key As String) As ItemNode
        Dim res As ItemNode = Nothing

        Dim sq As ItemCollector
        Try
            sq = New ItemCollector(Me, key)
            sq.Search(SearchType.ListItem)

            If sq.ItemType = RemoteObjectType.ListItem Then
                res = sq.CurrentListItem
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.GetListItemError(), key, ex.Message)
        Finally
            sq = Nothing
        End Try

        Return res
    End Function

    Public Function GetSiteCollection() As SiteManagement.ListDefinition
        ' If _requestOptions is unset, the list is looked up again on every call, because the
        ' result is not stored.
        If Me._requestOptions Is Nothing Then

            ' Version 1 or lower finds the list by the resolved web URL plus a fixed suffix; newer
            ' versions look it up by a fixed default list name.
            If SiteHelper.SharePointVersion <= 1 Then
                Return FindListDefinition(Me.ResolvedUrl & ResourceStrings.SiteCollectionSuffix())
            Else
                Return SiteHelper.ModernCollector.GetListByName(Me, ResourceStrings.DefaultListName())
            End If

        End If

        Return Me._requestOptions
    End Function

    Public Function GetSiteCollectionById(ByVal key As String) As SiteManagement.ListDefinition
        Dim listDefinition As SiteManagement.ListDefinition = Nothing
        Dim spException As Exception

        Try

            ' From the 2010 family on, the modern collector looks the list up by id. Older
            ' families parse the key as a Guid, so a key that isn't a Guid throws, is logged, and
            ' gives Nothing.
            If Version.VersionFamily >= SPVersionFamily.SharePoint2010 Then

                listDefinition = _managementClient.ModernCollector.GetListById(Me, key)

            Else

                listDefinition = New SiteManagement.ListDefinition(_managementClient.LegacyCollector.LoadList(Me.SiteUrl, New Guid(key), "", False), Me)

            End If

        Catch spException
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.GetListByIdError(), key, spException.Message)
        End Try

        ' The completion entry, with an invariant-culture timestamp, is written whether or not the
        ' lookup succeeded.
        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.DebugCategory(), ResourceStrings.GetListByIdCompleted(), DateTime.Now.ToString(ResourceStrings.TimestampFormat(), CultureInfo.InvariantCulture))

        Return listDefinition
    End Function

    Public Function GetSiteCollectionByName(ByVal key As String) As SiteManagement.ListDefinition
        Dim listDefinition As SiteManagement.ListDefinition = Nothing

        Try

            ' Same version split as GetSiteCollectionById, but by name. On failure it logs and
            ' returns Nothing.
            If Version.VersionFamily >= SPVersionFamily.SharePoint2010 Then

                listDefinition = _managementClient.ModernCollector.GetListByName(Me, key)

            Else

                listDefinition = _managementClient.LegacyCollector.FindList(Me, key)

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.FindObjectError(), key, ex.Message)
        End Try

        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.DebugCategory(), ResourceStrings.GetListByNameCompleted(), DateTime.Now.ToString(ResourceStrings.TimestampFormat(), CultureInfo.InvariantCulture))

        Return listDefinition
    End Function

    'Returns the sub web with the given key
    Public Function GetWeb(ByVal key As String) As SharePointWeb
        Dim webCollection As SharePointWeb = Nothing

        Try

            ' From the 2010 family on, the modern collector searches sub webs of this web; older
            ' families use the legacy collector. An exception is logged and gives Nothing.
            If Version.VersionFamily >= SPVersionFamily.SharePoint2010 Then

                webCollection = _managementClient.ModernCollector.FindSubWeb(Me, key)

            Else

                webCollection = _managementClient.LegacyCollector.FindWeb(Me, key)

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.FindObjectError(), key, ex.Message)
        End Try

        Return webCollection
    End Function

    Public Function UpdateWeb(ByVal filePath As String, ByVal webURL As String, ByVal siteURL As String) As Boolean
        Dim isSuccess As Boolean = False

        Try
            ' The result is whatever the collector's DeleteList reports. The modern path passes
            ' this web, while the legacy path passes siteURL and does not use this web. An
            ' exception gives False.
            If Version.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                isSuccess = SiteHelper.ModernCollector.DeleteList(Me, webURL, filePath)
            Else
                isSuccess = SiteHelper.LegacyCollector.DeleteList(siteURL, webURL, filePath)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.UpdateWebError(), ex.Message)
            isSuccess = False
        End Try

        Return isSuccess

    End Function

    Public Function GetRemoteObject(ByVal key As String, ByRef objectType As RemoteObjectType) As Object

        ' The type is set to Unknown before anything can throw, so if the collector fails the
        ' caller sees Unknown along with a Nothing result.
        objectType = RemoteObjectType.Unknown

        Dim sq As ItemCollector
        Try
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TraceCategory(), ResourceStrings.TraceSource(), ResourceStrings.GetRemoteObjectLabel(), ResourceStrings.SearchStarted())
            sq = New ItemCollector(Me, key)
            ' Searches for any kind of object; the reported ItemType picks which Current property
            ' is returned.
            sq.Search(SearchType.Any)
            objectType = sq.ItemType
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TraceCategory(), ResourceStrings.TraceSource(), ResourceStrings.GetRemoteObjectLabel(), objectType.ToString())

            Select Case objectType
                Case RemoteObjectType.Unknown
                    Return Nothing
                Case RemoteObjectType.Web
                    ' A key that resolves to the web itself returns this instance rather than a
                    ' new object.
                    Return Me
                Case RemoteObjectType.File
                    Return sq.CurrentFile
                Case RemoteObjectType.ListItem
                    Return sq.CurrentListItem

                Case RemoteObjectType.Folder
                    Return sq.CurrentFolder
                Case RemoteObjectType.List
                    Return sq.CurrentContainer
            End Select

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.GetRemoteObjectError(), key, ex.Message)
        Finally
            sq = Nothing
        End Try

    End Function

    Public ReadOnly Property UserCount() As Integer
        Get
            Return Me._errorCount
        End Get
    End Property

    Public ReadOnly Property GroupCount() As Integer
        Get
            Return Me._groupCount
        End Get
    End Property

    Public ReadOnly Property ListCount() As Integer
        Get
            Return Me._batchSize
        End Get
    End Property

    Public Function ResolveUrl(ByVal url As String) As String
        ' Resolves the URL relative to this web's SiteUrl through the scope collector.
        Return SiteHelper.ScopeCollector.ResolveUrl(SiteUrl, url)
    End Function

    Public Function GetWebUrlById(ByVal id As Guid) As String
        ' Passes SiteUrl and the web id to the modern collector, with no version check and no
        ' error handling, so exceptions reach the caller.
        Return SiteHelper.ModernCollector.GetWebUrl(SiteUrl, id)
    End Function

    'Verifies the entitlement token with the license verification service
    Public Function VerifyEntitlement(ByVal token As String) As LicenseVerificationService.VerifyEntitlementTokenResponse
        Dim response As LicenseVerificationService.VerifyEntitlementTokenResponse = Nothing
        Try

            ' A new request, binding and client are built on every call, with the endpoint address
            ' taken from resources.
            Dim request As New LicenseVerificationService.VerifyEntitlementTokenRequest()
            request.EntitlementToken = token

            Dim binding As New ServiceModel.BasicHttpBinding()
            binding.Name = ResourceStrings.BindingName()
            ' Transport security requires an https address. A failure while creating the client or
            ' calling the service returns Nothing after logging.
            binding.Security.Mode = ServiceModel.BasicHttpSecurityMode.Transport

            Dim address As New ServiceModel.EndpointAddress(ResourceStrings.VerificationEndpoint())
            Dim client As New LicenseVerificationService.VerificationServiceClient(binding, address)
            response = client.VerifyEntitlementToken(request)
        Catch spException As Exception
            response = Nothing
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.VerifyEntitlementError(), spException.Message)
        End Try
        Return response
    End Function

    'Retrieves ID for UserName
    Public Function ResolveUserId(ByVal userName As String, ByVal type As UserIDQueryType, Optional ByRef displayName As String = "") As String
        Dim userId As String = ResourceStrings.UnknownUserId()
        Dim rows As DataRow() = Nothing

        ' Users are loaded before the Try, so an exception from LoadUsers reaches the caller
        ' instead of being logged here.
        LoadUsers(False)

        Try

            Dim d As New Dictionary(Of String, String)()

            ' Automatic tries several lookups in turn. The other listed types make one lookup and
            ' read the id entry only when a non-empty dictionary comes back. Any other type leaves
            ' the unknown-user marker.
            Select Case type

                Case UserIDQueryType.Automatic
                    userId = ResolveUserIdFromName(userName, displayName)
                Case UserIDQueryType.LoginName
                    d = ReadPropertiesByName(userName)
                    If d IsNot Nothing AndAlso d.Count > 0 Then
                        userId = d(ResourceStrings.UserIdKey())
                    End If
                Case UserIDQueryType.DisplayName
                    d = ReadPropertiesByTitle(userName)
                    If d IsNot Nothing AndAlso d.Count > 0 Then
                        userId = d(ResourceStrings.UserIdKey())
                    End If
                Case UserIDQueryType.Email
                    d = FindXmlEntry(userName)
                    If d IsNot Nothing AndAlso d.Count > 0 Then
                        userId = d(ResourceStrings.UserIdKey())
                    End If

            End Select

            'If still user not available then try using SharePoint webservice
            If userId = -1 AndAlso Not String.IsNullOrEmpty(userName) Then
                userId = Me.ResolveUserId(userName, "")
            End If

        Catch spEx As Exception
            ' Any exception, including a missing id key in the dictionary, resets the result to
            ' the unknown-user marker.
            userId = ResourceStrings.UnknownUserId()
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.ResolveUserIdError(), ResourceStrings.ResolveUserIdLabel(), type, spEx.Message)
        Finally
            rows = Nothing
        End Try

        Return userId
    End Function

    'Retrieves ID for UserName
    Private Function ResolveUserIdFromName(ByVal userName As String, ByRef displayName As String) As String
        Dim userId As String = ResourceStrings.UnknownUserId()

        Dim d As New Dictionary(Of String, String)()

        ' Users are reloaded here unless the operation was cancelled; the lookups below still run
        ' on whatever data is loaded.
        If Not Me._isCancelled Then
            LoadUsers(False)
        End If

        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.ResolveUserStarted(), userName, displayName)

        ' An empty or null name skips every lookup and leaves the unknown-user marker.
        If Not String.IsNullOrEmpty(userName) Then
            Try

                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.ReadByNameStarted(), userName, displayName)
                'First try with login name
                d = ReadPropertiesByName(userName)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.ReadByNameCompleted(), userName, d.Count)

                'If no item came yet then query against email id
                If d.Count = 0 Then

                    ' Email is tried only when the login-name lookup found nothing, and display
                    ' name only when email also found nothing.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.ReadByEmailStarted(), userName, d.Count)
                    d = FindXmlEntry(userName)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.ReadByEmailCompleted(), userName, d.Count)

                    'If no item still available then query against display name
                    If d.Count = 0 Then

                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.ReadByTitleStarted(), userName, d.Count)
                        d = ReadPropertiesByTitle(userName)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.ReadByTitleCompleted(), userName, d.Count)

                    End If

                End If

                'Validate result collection
                If d.Count > 1 Then
                    ' Only a dictionary with more than one entry is accepted; for example, one
                    ' holding both the id and display name keys passes. The ByRef displayName is
                    ' overwritten so the caller receives the resolved name.
                    userId = d(ResourceStrings.UserIdKey()).ToString()
                    displayName = d(ResourceStrings.DisplayNameKey())
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.UserResolvedMessage(), userName, d.Count, userId, displayName)
                End If

            Catch spEx As Exception
                ' A failed lookup, such as a dictionary without the expected keys, falls back to
                ' the unknown-user marker before the final check below.
                userId = ResourceStrings.UnknownUserId()
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.ResolveUserFromNameError(), ResourceStrings.ResolveUserFailedLabel(), spEx.Message, userName)
            Finally
            End Try

        End If

        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.ResolveUserResult(), userName, userId)
        If userId = -1 AndAlso Not String.IsNullOrEmpty(userName) Then

            userId = ResolveUserId(userName, displayName)

        End If

        Return userId
    End Function

    'Retrieves ID collection by UserName
    Public Function FindUsers(ByVal userName As String, ByVal type As UserIDQueryType, ByVal getAll As Boolean) As Dictionary(Of String, String)
        Dim userId As String = ResourceStrings.UnknownUserId()
        Dim d As New Dictionary(Of String, String)()

        ' Users are loaded before the name is checked; an empty or null name then returns an empty
        ' dictionary without any lookup.
        LoadUsers(False)

        If Not String.IsNullOrEmpty(userName) Then
            Try
                ' Automatic tries login name, email, display name and finally numeric id. CInt
                ' throws on a non-numeric name, and the Catch turns that into a Nothing result.
                If type = UserIDQueryType.Automatic Then
                    d = ReadPropertiesByName(userName)
                    If d.Count = 0 Then
                        d = FindXmlEntry(userName)
                        If d.Count = 0 Then
                            d = ReadPropertiesByTitle(userName)
                            If d.Count = 0 Then
                                d = ReadPropertiesById(CInt(userName))
                            End If
                        End If
                    End If

                    ' In automatic mode, any non-Nothing dictionary is returned, even an empty
                    ' one.
                    If d IsNot Nothing Then
                        Return d
                    End If
                ElseIf type = UserIDQueryType.ID Then
                    ' The ID path parses the name with Integer.Parse and returns only a non-empty
                    ' result. Otherwise it falls through with an empty dictionary rather than
                    ' Nothing.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.FindUsersMessage(), ResourceStrings.FindUsersByIdLabel(), userName, d.Count)
                    d = ReadPropertiesById(Integer.Parse(userName))
                    If d IsNot Nothing AndAlso d.Count > 0 Then
                        Return d
                    End If
                End If

                ' The web service fallback runs only when a lookup itself returned Nothing. Types
                ' other than Automatic and ID keep the initial empty dictionary and return it.
                If d Is Nothing Then
                    d = ResolveUsers(userName)
                End If

            Catch spException As Exception
                ' Any exception makes the whole result Nothing, so callers must handle both
                ' Nothing and empty.
                d = Nothing
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.FindUsersMessage(), ResourceStrings.ResolveUserFailedLabel(), spException.Message, userName)
            End Try
        End If

        Return d

    End Function

    'Retrieves ID collection by UserName using web service
    Friend Function ResolveUsers(ByVal userName As String) As Dictionary(Of String, String)
        Dim people As People = Nothing
        Dim d As New Dictionary(Of String, String)()
        Dim strNewUserName As String = String.Empty
        Dim userNamePattern As New System.Text.RegularExpressions.Regex(ResourceStrings.UserNamePattern())

        Try
            people = New People()
            ' The SOAP proxy points at this site's people service and uses the helper's
            ' credentials and authentication settings.
            people.Url = _siteUrl & ResourceStrings.PeopleServicePath()
            people.Credentials = SiteHelper.Credentials
            SiteHelper.ApplySoapAuthentication(people, _siteUrl)

            ' Resolves the single name across all principal types. The third argument asks the
            ' service to add resolved principals to the site's user info list.
            Dim principals As PrincipalInfo() = people.ResolvePrincipals(New String() {userName}, SPPrincipalType.All, True)
            If principals IsNot Nothing Then
                For Each principal As PrincipalInfo In principals
                    If principal.IsResolved Then
                        ' The first resolved principal whose properties come back non-empty
                        ' supplies the result. Another resolved principal after that is logged as
                        ' ambiguous and stops the loop, keeping the first result.
                        If d Is Nothing OrElse d.Count = 0 Then
                            d = ReadPropertiesById(principal.UserInfoID)
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorCategory(), ResourceStrings.ResolveUsersError(), ResourceStrings.MultipleUsersResolved())
                            Exit For
                        End If
                    End If
                Next
            End If
            principals = Nothing

        Catch spException As System.Web.Services.Protocols.SoapException
            ' SOAP faults log the server's detail text, and other exceptions log their message.
            ' Either way, the dictionary built so far is returned, which may be empty.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebServiceCategory(), ResourceStrings.ResolveUsersError(), userName, spException.Detail.InnerText)
        Catch spEx As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebServiceCategory(), ResourceStrings.ResolveUsersError(), userName, spEx.Message)
        Finally
            ' The proxy is disposed whether the call succeeded or failed.
            If people IsNot Nothing Then
                people.Dispose()
                people = Nothing
            End If
        End Try

        Return d

    End Function

End Class
End Namespace
