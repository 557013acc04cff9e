' Fills and exposes per-web state: role definitions, field lookups, storage figures, role
' assignments, and user or group records cached in a file. LoadSubsites fills _childWebs in one of
' two ways: from FeatureXml, keeping entries whose names the root web defines, or from the legacy
' subsite reply that LoadChildNodes parses. Both initialisers copy basic values, reset _groupCache
' and _childWebs so they get rebuilt, and call LoadSettings last. Several properties fill their
' backing field on first read. The ReadPropertiesBy methods stream the XML fragment at
' CacheFilePath and return the first matching record as a ten-key dictionary. Option Compare Text
' makes = on strings case-insensitive, but String.Equals is unaffected.
Option Compare Text

Imports System.Xml
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports App.SharePointSync
Imports SiteManagement.Resources2

Namespace SiteManagement

    Partial Public Class SharePointWeb

#Region "Fields"

#End Region

#Region "Functions"

        ''' <summary>
        ''' Loads the role definitions of this web.
        ''' </summary>
        Public Sub LoadSubsites()
            ' Any exception in either branch is logged below and swallowed. If it happens partway
            ' through the feature loop, _childWebs keeps the items added so far. Because it is
            ' then non-Nothing, later calls do not rebuild it.
            Try
                ' Loads at most once per reset. ClearState, InitializeFromXml and
                ' InitializeFromWeb set _childWebs back to Nothing, which makes the next call
                ' rebuild it.
                If Me._childWebs Is Nothing Then
                    ' A web with its own permissions builds its definitions from FeatureXml,
                    ' keeping only entries whose names the root web already defines. Otherwise the
                    ' list comes from the legacy subsite XML service.
                    If Me.HasUniquePermissions Then
                        ' If FindRoot yields Nothing, nothing is built and _childWebs stays
                        ' Nothing, so the next call tries again.
                        Dim root As SharePointWeb = FindRoot(Me)
                        Dim definition As RoleDefinitionItem = Nothing
                        If root IsNot Nothing Then
                            Dim rootDefinitions As RoleDefinitionCollection2 = root.WebInfo
                            ' The collection is created before the loop. An empty feature
                            ' document, or one with no name matches, therefore leaves an empty,
                            ' non-Nothing collection rather than Nothing.
                            Me._childWebs = New RoleDefinitionCollection2(Me)
                            Dim featureDocument As XmlDocument = Me.FeatureXml

                            ' Every element with the role-definition tag is visited, at any depth.
                            ' A node is skipped whenever the excluded attribute is present,
                            ' whatever its value.
                            For Each roleNode As XmlNode In featureDocument.GetElementsByTagName(MessageStrings.RoleDefinitionTag())
                                If roleNode.Attributes(MessageStrings.ExcludedAttribute()) Is Nothing Then
                                    ' The node's name is compared with each root definition in
                                    ' turn. A name defined twice in the root yields two items
                                    ' here, and a name the root lacks yields none.
                                    For Each existing As RoleDefinitionItem In rootDefinitions
                                        ' String.Equals is ordinal and case-sensitive even under
                                        ' Option Compare Text, so names that differ only in case
                                        ' do not match. A node with no name attribute throws a
                                        ' NullReferenceException on .Value, which ends the whole
                                        ' load through the outer catch.
                                        If String.Equals(existing.Name, roleNode.Attributes(MessageStrings.NameAttribute()).Value) Then
                                            ' The id and rights come from the feature node, not
                                            ' from the matched root definition. Non-numeric text
                                            ' makes CLng or CInt throw, which stops the whole
                                            ' load.
                                            Dim id As Long = CLng(roleNode.Attributes(MessageStrings.IdAttribute()).Value)
                                            ' The integer is cast straight to SPRights with no
                                            ' check that it names defined flags.
                                            ' PermissionConverter then derives the base permission
                                            ' from that value.
                                            Dim rights As SPRights = CType(CInt(roleNode.Attributes(MessageStrings.RightsAttribute()).Value), SPRights)
                                            Dim basePermission As SPBasePermission = PermissionConverter.ToBasePermission(rights)
                                            Dim info As New RoleAssignmentInfo(id, roleNode.Attributes(MessageStrings.NameAttribute()).Value, "", SPRoleType.None, basePermission, rights)
                                            info.Rights = rights
                                            info.BasePermission = basePermission
                                            ' Items are owned by this web, not the root, even
                                            ' though the match was made against the root's
                                            ' definitions.
                                            definition = New RoleDefinitionItem(Me, info)
                                            Me._childWebs.AddRoleDefinition(definition)
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Else
                        ' LoadChildNodes assigns _childWebs only when this node is non-Nothing. A
                        ' Nothing reply therefore leaves it Nothing, and the next call asks again.
                        Dim subsitesNode As XmlNode = SiteHelper.LegacyService.GetSubsitesXml(Me.SiteUrl, Me)
                        LoadChildNodes(subsitesNode)
                    End If
                End If
            Catch ex As Exception
                ' Only the exception message is logged. Callers get no signal of failure and must
                ' inspect the collection themselves.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogCategory(), MessageStrings.LoadSubsitesSource(), MessageStrings.LoadSubsitesMessage(), ex.Message)
            End Try
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Gets the Parent web if any.
        ''' </summary>
        ''' <value></value>
        ''' <returns>A Sharepoint Web Object</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ParentWeb() As SharePointWeb
            Get
                ' Cached after the first non-Nothing result from FindRootWeb. While that returns
                ' Nothing, every read calls it again.
                If Me._cachedParentWeb Is Nothing Then
                    Me._cachedParentWeb = FindRootWeb(Me)
                End If

                Return Me._cachedParentWeb
            End Get
        End Property

        ''' <summary>
        ''' Gets the Top most parent web.
        ''' </summary>
        ''' <value></value>
        ''' <returns>A Sharepoint Web Object</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property RootWeb() As SharePointWeb
            Get
                If Me._cachedRootWeb Is Nothing Then
                    ' Relies on LoadParent to set _cachedRootWeb and returns whatever it leaves
                    ' there. A Nothing result makes each later read call LoadParent again.
                    Call LoadParent()
                End If

                Return Me._cachedRootWeb
            End Get
        End Property

        Public ReadOnly Property Url() As String
            Get
                ' Backed by _siteUrl2, a separate field from the _siteUrl that ClearState and
                ' InitializeFromXml write.
                Return Me._siteUrl2
            End Get
        End Property

        Public ReadOnly Property QueryValues() As Dictionary(Of String, String)
            Get
                ' Filled by InitSiteFieldMap on first read. Later reads return the same dictionary
                ' instance, so changes a caller makes to it persist.
                If Me._groupProperties Is Nothing Then
                    InitSiteFieldMap()
                End If
                Return Me._groupProperties
            End Get
        End Property

        Public ReadOnly Property ListTitles() As List(Of String)
            Get
                ' ListTitles and ListUrls both load through LoadActivatedFeatures, but each guards
                ' only its own field. The loader runs again for whichever one still has a Nothing
                ' field.
                If Me._activatedFeatures Is Nothing Then
                    LoadActivatedFeatures()
                End If
                Return Me._activatedFeatures
            End Get
        End Property

        Public ReadOnly Property ListUrls() As List(Of String)
            Get
                If Me._extraFeatures Is Nothing Then
                    LoadActivatedFeatures()
                End If
                Return Me._extraFeatures
            End Get
        End Property

        Public ReadOnly Property UserProperties() As Dictionary(Of String, String)
            Get
                ' Filled by InitWebFieldMap on first read and returned unchanged afterwards.
                If Me._roleProperties Is Nothing Then
                    InitWebFieldMap()
                End If
                Return Me._roleProperties
            End Get
        End Property

#End Region

#Region "Re-Initialisation"

        ''' <summary>
        '''  Re-init any settings to their default values.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ClearState()
            ' Puts the basic values back to their defaults. It does not touch _siteUrl2,
            ' _languageId, _allowEdit or the cached parent, root and role-assignment fields, which
            ' keep whatever they held.
            Me._groupName = String.Empty
            Me._siteUrl = String.Empty
            Me._description = String.Empty
            ' 1033 is the default here. Both initialisers overwrite it with the web's language
            ' value.
            Me._lastErrorCode = 1033
            Me._groupCache = Nothing
            ' Dropping _childWebs re-arms the guard in LoadSubsites. _groupCache is rebuilt
            ' whenever LoadLookups next runs with a non-Nothing argument.
            Me._childWebs = Nothing
        End Sub

#End Region

#Region "Intialization"

        ''' <summary>
        ''' Initialise the web object from an xml package.
        ''' </summary>
        ''' <param name="XmlPackage"></param>
        ''' <remarks></remarks>
        Private Sub InitializeFromXml(ByVal XmlPackage As XmlElement)
            ' Each attribute must exist, or .Value throws a NullReferenceException that nothing
            ' here catches. In that case fields set on earlier lines stay overwritten while later
            ' ones keep their old values.
            Me._groupName = XmlPackage.Attributes(MessageStrings.TitleAttribute()).Value
            Me._siteUrl = XmlPackage.Attributes(MessageStrings.UrlAttribute()).Value
            Me._description = XmlPackage.Attributes(MessageStrings.DescriptionKey()).Value
            ' Convert.ToInt32 throws FormatException for non-numeric language text, which again
            ' leaves the object partly updated.
            Me._lastErrorCode = Convert.ToInt32(XmlPackage.Attributes(MessageStrings.LanguageAttribute()).Value)
            Me._groupCache = Nothing
            Me._childWebs = Nothing
            ' LoadSettings runs last so that it sees the new title, URL, description and language,
            ' along with the emptied caches.
            Me.LoadSettings()
        End Sub 'Init

        ''' <summary>
        ''' Initialise the details for this web instance.
        ''' </summary>
        ''' <param name="xWeb"></param>
        ''' <remarks></remarks>
        Private Sub InitializeFromWeb(ByVal xWeb As Microsoft.SharePoint.Client.Web)

            ' Reads Title, Description, Language, HasUniqueRoleAssignments and Id from the client
            ' object. Under the SharePoint client object model these must already have been loaded
            ' through its ClientContext, or reading them throws.
            Me._groupName = xWeb.Title
            Me._description = xWeb.Description
            Me._lastErrorCode = CType(xWeb.Language, Integer)
            Me._groupCache = Nothing
            Me._childWebs = Nothing

            ' _allowEdit is True when the web inherits its role assignments.
            ' RefreshUniquePermissions applies the same rule using a fresh service query.
            _allowEdit = Not xWeb.HasUniqueRoleAssignments

            Me._lastErrorCode = CType(xWeb.Language, Integer)
            ' The language is stored as both _lastErrorCode and _languageId, so both hold the same
            ' number after this call.
            Me._languageId = CType(xWeb.Language, Integer)
            Me._webId = xWeb.Id

            ' As in InitializeFromXml, settings load only after the fields and caches above are in
            ' place. This path does not set _siteUrl, so that field keeps its previous value.
            Me.LoadSettings()

            Try

            Catch ex As Exception
                Me._languageId = 1033
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogCategory(), MessageStrings.InitializeFromWebSource(), MessageStrings.InitializeFromWebMessage(), ex.Message)
            End Try

        End Sub 'Init

        ''' <summary>
        ''' Initialize the field details for this web instance.
        ''' </summary>
        ''' <param name="XmlWebListsCollection"></param>
        ''' <remarks></remarks>
        Private Sub LoadLookups(ByVal XmlWebListsCollection As XmlElement)
            Try
                If XmlWebListsCollection IsNot Nothing Then

                    ' Every non-Nothing call replaces any earlier collection with a new one. A
                    ' Nothing argument leaves the old _groupCache untouched.
                    Me._groupCache = New FieldCollection2(Me)
                    Dim field As FieldDefinition = Nothing

                    ' Children are iterated as XmlElement. A text or comment child fails that cast
                    ' outside the per-field Try, so the outer catch logs it and the remaining
                    ' children are not processed.
                    For Each ListNode As XmlElement In XmlWebListsCollection.ChildNodes
                        ' A node that FieldDefinition rejects is logged with its OuterXml and
                        ' skipped, and the loop moves on to the next child.
                        Try
                            field = New FieldDefinition(Me, ListNode)
                            Me._groupCache.AddField(field)
                            ' Under Option Compare Text this = comparison is case-insensitive,
                            ' unlike the String.Equals calls elsewhere in the file.
                            If field.Name = MessageStrings.ViewsFieldName() Then
                                ' The map is recreated for each views field encountered, so when
                                ' several occur only the last one's entries remain.
                                _idToNameMap = New Dictionary(Of Integer, String)

                                Dim colName As String
                                Dim colKey As String
                                Dim colid As Integer
                                Try
                                    ' Indexing ListNode by name returns its first child element
                                    ' with that name. If there is none, the loop gets Nothing and
                                    ' throws; the views catch logs this, and the field itself
                                    ' stays added.
                                    For Each ListView As XmlElement In ListNode(MessageStrings.ViewsElement())
                                        colName = ListView.InnerText.Trim()
                                        ' The id is the text before the first separator. For a
                                        ' view text of 12, then the separator, then a label,
                                        ' Substring(0, 2) gives 12. With no separator, IndexOf
                                        ' returns -1, Substring throws, and the remaining views
                                        ' are skipped.
                                        colid = Convert.ToInt32(colName.Substring(0, colName.IndexOf(MessageStrings.ViewSeparator())))
                                        ' The key is computed from the whole trimmed text by
                                        ' ResourceLinkRewriter.StripPrefix, independently of the
                                        ' id split above.
                                        colKey = ResourceLinkRewriter.StripPrefix(colName)
                                        ' Dictionary.Add throws on a repeated id, ending this
                                        ' views loop. Pairs added before that point remain in the
                                        ' map.
                                        _idToNameMap.Add(colid, colKey)
                                    Next
                                Catch viewEx As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LookupLogCategory(), MessageStrings.XmlParseSource(), MessageStrings.LookupViewsMessage(), viewEx.Message)
                                End Try
                            End If

                        Catch fieldEx As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LookupLogCategory(), MessageStrings.XmlParseSource(), MessageStrings.LookupFieldsMessage(), fieldEx.Message, ListNode.OuterXml)
                        End Try
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LookupLogCategory(), MessageStrings.XmlParseSource(), MessageStrings.LookupFieldsMessage(), ex.Message)
            Finally
                XmlWebListsCollection = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Builds _childWebs from every role-definition element under the given node. LoadSubsites
        ''' passes in the reply from LegacyService.GetSubsitesXml.
        ''' </summary>
        Private Sub LoadChildNodes(ByVal XmlWebListsCollection As XmlNode)

            Try
                If XmlWebListsCollection IsNot Nothing Then

                    ' Created only for a non-Nothing node. The collection is replaced on every
                    ' such call and left as it was otherwise.
                    Me._childWebs = New RoleDefinitionCollection2(Me)

                    Dim definition As RoleDefinitionItem = Nothing

                    Dim xDocDefinitions As Xml.XmlDocument = New Xml.XmlDocument()
                    ' The node is re-parsed into its own XmlDocument because XmlNode has no
                    ' GetElementsByTagName. The search then covers the whole copied subtree at any
                    ' depth.
                    xDocDefinitions.LoadXml(XmlWebListsCollection.OuterXml)

                    For Each DefinitionNode As XmlElement In xDocDefinitions.GetElementsByTagName(MessageStrings.RoleDefinitionElement())

                        Try
                            ' For the SharePoint2003 family, each definition is fetched again by
                            ' title through LegacyService, one call per element. Newer families
                            ' build the item directly from the element.
                            If Me.Version.Family = SPVersionFamily.SharePoint2003 Then
                                ' A missing title attribute or a failing service call is caught
                                ' per node and logged with the element's XML. Only that element is
                                ' skipped.
                                Dim info As RoleAssignmentInfo = SiteHelper.LegacyService.GetRoleDefinition(Me.SiteUrl, DefinitionNode.Attributes(MessageStrings.TitleKey()).Value, Me)
                                definition = New RoleDefinitionItem(Me, info)
                                Me._childWebs.AddRoleDefinition(definition)
                            Else
                                definition = New RoleDefinitionItem(Me, DirectCast(DefinitionNode, XmlNode), False)
                                Me._childWebs.AddRoleDefinition(definition)
                            End If
                        Catch nodeEx As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogCategory(), MessageStrings.XmlParseSource(), MessageStrings.ChildNodeMessage(), nodeEx.Message, DefinitionNode.OuterXml)
                        End Try
                    Next
                End If
            Catch ex As Exception
                ' Reached for failures outside the per-node Try, such as malformed XML in LoadXml.
                ' Since _childWebs was created first, it is then left empty or partly filled.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogCategory(), MessageStrings.XmlParseSource(), MessageStrings.ChildNodesMessage(), ex.Message)
            Finally
                XmlWebListsCollection = Nothing
            End Try
        End Sub

#End Region

#Region "SharePoint 2013 Write Operations"

        Public ReadOnly Property HasAccess2() As Boolean
            Get
                ' Not cached: each read asks SiteUrlResolver.IsAreaSite again with the current
                ' SiteUrl.
                Return SiteUrlResolver.IsAreaSite(Me.SiteUrl, SiteHelper)
            End Get
        End Property

        ''' <summary>
        ''' Refreshes whether the web inherits its role assignments.
        ''' </summary>
        Public Sub RefreshUniquePermissions()
            ' Queries the service on each call and overwrites _allowEdit. True means the web
            ' inherits its role assignments.
            Me._allowEdit = Not SiteHelper.ClientService.HasUniqueRoleAssignments(Me)
        End Sub

        ''' <summary>
        ''' Updates the settings of the current web
        ''' </summary>
        Public Function UpdateWebSettings(ByVal webId As Guid, ByVal language As Integer, ByVal title As String, ByVal templateId As Integer, ByVal configId As Integer, ByVal webType As Integer, ByVal templateName As String, ByVal position As Integer, ByVal description As String, ByVal parentUrl As String, ByVal inheritPermissions As Boolean, ByVal quota As Integer) As String
            ' Only forwards to ClientService.UpdateWeb and returns its string. No field on this
            ' object is updated, so cached values such as the title keep their old contents until
            ' the web is re-initialised.
            Return SiteHelper.ClientService.UpdateWeb(Me, webId, language, title, templateId, webType, configId, templateName, position, parentUrl, inheritPermissions, quota)
        End Function

        ''' <summary>
        ''' Finds the group for the given name.
        ''' </summary>
        Public Function FindUser(ByVal UrlName As String, Optional ByVal UtncachingEnabled As Boolean = True) As SecurityGroup2
            Dim group As SecurityGroup2 = Nothing
            ' FindUsers is called with True as the last argument here and False in FindGroup. The
            ' type value in the reply decides what gets built.
            Dim results As Dictionary(Of String, String) = Me.FindUsers(UrlName, UserIDQueryType.Automatic, True)
            If results IsNot Nothing AndAlso results.Count > 0 Then
                ' The type string is converted with CDbl, which throws for non-numeric text; that
                ' error, like a missing key, escapes this method. Type 1 or 2 builds a group, and
                ' the final argument is True only for type 1. So a reply of 1 gives a group
                ' flagged True, 2 gives a group flagged False, and 3 gives Nothing.
                If CDbl(results(MessageStrings.TypeKey())) = 2 OrElse CDbl(results(MessageStrings.TypeKey())) = 1 Then
                    group = New SecurityGroup2(Me, results(MessageStrings.IdKey()).ToString(), results(MessageStrings.NameKey()).ToString(), results(MessageStrings.TitleKey()).ToString(), results(MessageStrings.SecurityIdKey()).ToString(), CBool(results(MessageStrings.IsSiteAdminKey())), UtncachingEnabled, CDbl(results(MessageStrings.TypeKey())) = 1)
                End If
            End If
            ' Nothing when FindUsers returns Nothing, an empty dictionary, or a type other than 1
            ' or 2.
            Return group
        End Function

        ''' <summary>
        ''' Finds the user for the given name.
        ''' </summary>
        Public Function FindGroup(ByVal UrlName As String) As SiteUser
            Dim results As Dictionary(Of String, String) = Me.FindUsers(UrlName, UserIDQueryType.Automatic, False)
            Dim user As SiteUser = Nothing
            ' Anything but type 2 becomes a SiteUser. So a type 1 reply, which FindUser treats as
            ' a group, also yields a user here, while type 2 or an empty reply gives Nothing.
            If results IsNot Nothing AndAlso results.Count > 0 AndAlso CDbl(results(MessageStrings.TypeKey())) <> 2 Then
                ' Needs the ID, title, name, hidden-flag, description and email keys, which the
                ' ReadPropertiesBy methods always include. A Nothing value makes ToString throw,
                ' and a hidden value that CBool cannot read also throws.
                user = New SiteUser(Me, results(MessageStrings.IdKey()).ToString(), results(MessageStrings.TitleKey()).ToString(), results(MessageStrings.NameKey()).ToString(), CBool(results(MessageStrings.IsHiddenKey()).ToString()), results(MessageStrings.DescriptionKey()).ToString(), results(MessageStrings.EmailKey()).ToString(), True)
            End If
            Return user
        End Function

#End Region

#Region "Storage related functions"

        ''' <summary>
        ''' Gets the storage used for the site.
        ''' </summary>
        Public ReadOnly Property StorageTotal() As Double
            Get
                ' Returns the value last stored by RefreshStorageUsage. Reading it never triggers
                ' a refresh.
                Return Me._elapsedTime
            End Get
        End Property

        ''' <summary>
        ''' Gets the storage percentage used for the site.
        ''' </summary>
        Public ReadOnly Property StoragePercentUsed() As Double
            Get
                ' Also a stored value, updated by RefreshStorageUsage, which in this file runs
                ' only from HasStorageRoom.
                Return Me._scaleX
            End Get
        End Property

        ''' <summary>
        ''' Get the storage for web
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub RefreshStorageUsage()
            Try
                ' Only the SharePoint2010 family or later is queried. Earlier families log an
                ' entry with an empty message and keep both stored values.
                If SiteHelper.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                    Dim uinfo As UsageInfo = SiteHelper.ClientService.GetUsage(Me)
                    ' Both values come from one UsageInfo reply. A failed call leaves both at
                    ' their previous values.
                    Me._scaleX = uinfo.StoragePercentageUsed
                    Me._elapsedTime = uinfo.Storage
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogCategory(), MessageStrings.StorageUsageSource(), "")
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogCategory(), MessageStrings.StorageUsageSource(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Checks if the space is available for insertion.
        ''' </summary>
        Public Function HasStorageRoom(ByVal additionalstorage As Double, ByVal isforsingleinstallation As Boolean) As Boolean
            Dim result As Boolean = False

            Try
                Dim percentageused As Double
                Dim totalallocated As Double = 0.0
                percentageused = 0

                ' Only a True flag refreshes from the server. Otherwise the check uses whatever
                ' values were stored last, possibly from an earlier call.
                If isforsingleinstallation Then
                    Call RefreshStorageUsage()
                End If
                percentageused = Me._scaleX
                totalallocated = Me._elapsedTime

                ' A zero percentage counts as no room, and this check also avoids dividing by zero
                ' below.
                If percentageused <> 0 Then
                    ' Total divided by percentage gives the stored total per percentage unit.
                    ' Example: a total of 100 at 0.5 percent gives 200. Adding 50 makes 150, which
                    ' is below 200, so the result is False; adding 100 reaches 200 and returns
                    ' True.
                    Dim oneunitpercentage As Double = ((totalallocated) / percentageused)

                    If (totalallocated + additionalstorage) < oneunitpercentage Then
                        result = False
                    Else
                        result = True
                    End If

                Else
                    result = False
                End If
            Catch ex As Exception
                ' Any failure answers False, the same as a zero percentage.
                result = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogCategory(), MessageStrings.StorageRoomSource(), ex.Message)
            End Try
            Return result
        End Function

#End Region

#Region "Site Permissions"

        Public ReadOnly Property RoleAssignments() As List(Of Microsoft.SharePoint.Client.RoleAssignment)
            Get
                ' Loaded and cached only for the SharePoint2010 family or later. For earlier
                ' families the field is returned as it stands, without a load.
                If Me.Version.Family >= SPVersionFamily.SharePoint2010 AndAlso Me._roleAssignmentCache Is Nothing Then
                    Me._roleAssignmentCache = New List(Of Microsoft.SharePoint.Client.RoleAssignment)()
                    ' LoadRoleAssignments returns an empty list on failure, so a failed load is
                    ' cached and not retried. Only a Nothing result from the service leaves the
                    ' cache empty for another try.
                    Me._roleAssignmentCache = LoadRoleAssignments()
                End If
                Return Me._roleAssignmentCache
            End Get
        End Property

        ''' <summary>
        ''' Get's the role assignments for the given web object.
        ''' </summary>
        ''' <returns>List of role assignments.</returns>
        Public Function LoadRoleAssignments() As List(Of Microsoft.SharePoint.Client.RoleAssignment)
            Dim lstRoleAssignments As New List(Of Microsoft.SharePoint.Client.RoleAssignment)()
            Try
                ' Errors are logged and swallowed, so callers cannot tell a failed query from a
                ' web that has no assignments.
                lstRoleAssignments = SiteHelper.ClientService.GetRoleAssignments(Me)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogCategory(), MessageStrings.RoleAssignmentsSource(), MessageStrings.RoleAssignmentsMessage(), ex.Message)
            End Try
            Return lstRoleAssignments
        End Function

#End Region

#Region "UserID Retrieval functions"

        ''' <summary>
        ''' Get the cached properties for the given id.
        ''' </summary>
        ''' <param name="Eventypeid"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ReadPropertiesById(ByVal Eventypeid As Integer) As Dictionary(Of String, String)

            ' Returned empty when the file is missing, when no record matches, or when any error
            ' stops the scan.
            Dim statusReply As New Dictionary(Of String, String)()
            Dim settings As New XmlReaderSettings()
            Dim xReader As XmlReader = Nothing
            Try
                Dim loginName As String
                Dim description As String
                Dim isSiteAdmin As String
                Dim email As String
                Dim xEventTypeId As Integer
                Dim isHidden As String
                Dim name As String
                Dim title As String
                Dim securityId As String
                Dim typeValue As String

                ' Fragment conformance lets the cache file hold several top-level record elements
                ' instead of a single root.
                settings.ConformanceLevel = ConformanceLevel.Fragment
                xReader = XmlReader.Create(Me.CacheFilePath, settings)
                xReader.MoveToElement()

                While xReader.Read
                    ' Every element except the one named like the root element is treated as a
                    ' record, at any depth, and the name test ignores case.
                    If (xReader.NodeType = XmlNodeType.Element) AndAlso (Not String.Equals(MessageStrings.RootElement(), xReader.Name, StringComparison.InvariantCultureIgnoreCase)) Then
                        ' All attributes are read before the id test. A non-numeric id on any
                        ' record before the match throws into the catch and ends the scan with an
                        ' empty result.
                        xEventTypeId = CInt(xReader.GetAttribute(MessageStrings.IdKey()))
                        title = xReader.GetAttribute(MessageStrings.TitleKey())
                        name = xReader.GetAttribute(MessageStrings.NameKey())
                        email = xReader.GetAttribute(MessageStrings.EmailKey())
                        typeValue = xReader.GetAttribute(MessageStrings.TypeKey())
                        securityId = xReader.GetAttribute(MessageStrings.SecurityIdKey())
                        isHidden = xReader.GetAttribute(MessageStrings.IsHiddenKey())
                        description = xReader.GetAttribute(MessageStrings.DescriptionKey())
                        isSiteAdmin = xReader.GetAttribute(MessageStrings.IsSiteAdminKey())
                        loginName = xReader.GetAttribute(MessageStrings.LoginNameKey())

                        ' The first record with this id wins; the Exit While means later
                        ' duplicates are never read.
                        If xEventTypeId = Eventypeid Then

                            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogCategory(), MessageStrings.ReadByIdMessage(), Eventypeid, xEventTypeId)

                            ' All ten keys are added together. Attributes the record lacks are
                            ' stored as Nothing values.
                            statusReply.Add(MessageStrings.IdKey(), xEventTypeId.ToString())
                            statusReply.Add(MessageStrings.TitleKey(), title)
                            statusReply.Add(MessageStrings.NameKey(), name)
                            statusReply.Add(MessageStrings.EmailKey(), email)
                            statusReply.Add(MessageStrings.TypeKey(), typeValue)
                            statusReply.Add(MessageStrings.SecurityIdKey(), securityId)
                            statusReply.Add(MessageStrings.IsHiddenKey(), isHidden)
                            statusReply.Add(MessageStrings.DescriptionKey(), description)
                            statusReply.Add(MessageStrings.IsSiteAdminKey(), isSiteAdmin)
                            statusReply.Add(MessageStrings.LoginNameKey(), loginName)
                            Exit While

                        End If
                    End If
                End While

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogCategory(), MessageStrings.ReadPropertiesSource(), ex.Message)
            Finally
                ' The reader is closed on every path, releasing the cache file.
                If xReader IsNot Nothing Then xReader.Close()
            End Try

            Return statusReply
        End Function

        ''' <summary>
        ''' Get the cached properties for the given title.
        ''' </summary>
        ''' <param name="titleText"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ReadPropertiesByTitle(ByVal titleText As String) As Dictionary(Of String, String)

            ' Runs the same scan as ReadPropertiesById and differs only in the match test.
            Dim statusReply As New Dictionary(Of String, String)()
            Dim settings As New XmlReaderSettings()
            Dim xReader As XmlReader = Nothing
            Try
                Dim loginName As String
                Dim description As String
                Dim isSiteAdmin As String
                Dim email As String
                Dim xEventTypeId As Integer
                Dim isHidden As String
                Dim name As String
                Dim title As String
                Dim securityId As String
                Dim typeValue As String

                settings.ConformanceLevel = ConformanceLevel.Fragment
                xReader = XmlReader.Create(Me.CacheFilePath, settings)
                xReader.MoveToElement()

                While xReader.Read
                    If (xReader.NodeType = XmlNodeType.Element) AndAlso (Not String.Equals(MessageStrings.RootElement(), xReader.Name, StringComparison.InvariantCultureIgnoreCase)) Then
                        xEventTypeId = CInt(xReader.GetAttribute(MessageStrings.IdKey()))
                        title = xReader.GetAttribute(MessageStrings.TitleKey())
                        name = xReader.GetAttribute(MessageStrings.NameKey())
                        email = xReader.GetAttribute(MessageStrings.EmailKey())
                        typeValue = xReader.GetAttribute(MessageStrings.TypeKey())
                        securityId = xReader.GetAttribute(MessageStrings.SecurityIdKey())
                        isHidden = xReader.GetAttribute(MessageStrings.IsHiddenKey())
                        description = xReader.GetAttribute(MessageStrings.DescriptionKey())
                        isSiteAdmin = xReader.GetAttribute(MessageStrings.IsSiteAdminKey())
                        loginName = xReader.GetAttribute(MessageStrings.LoginNameKey())

                        ' Both sides are trimmed and compared case-insensitively under the
                        ' invariant culture. A record with no title attribute makes Trim throw,
                        ' which ends the scan with an empty dictionary, and a Nothing titleText
                        ' fails the same way.
                        If String.Equals(titleText.Trim(), title.Trim(), StringComparison.InvariantCultureIgnoreCase) Then

                            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogCategory(), MessageStrings.ReadByTitleMessage(), titleText, title)

                            statusReply.Add(MessageStrings.IdKey(), xEventTypeId.ToString())
                            statusReply.Add(MessageStrings.TitleKey(), title)
                            statusReply.Add(MessageStrings.NameKey(), name)
                            statusReply.Add(MessageStrings.EmailKey(), email)
                            statusReply.Add(MessageStrings.TypeKey(), typeValue)
                            statusReply.Add(MessageStrings.SecurityIdKey(), securityId)
                            statusReply.Add(MessageStrings.IsHiddenKey(), isHidden)
                            statusReply.Add(MessageStrings.DescriptionKey(), description)
                            statusReply.Add(MessageStrings.IsSiteAdminKey(), isSiteAdmin)
                            statusReply.Add(MessageStrings.LoginNameKey(), loginName)
                            Exit While
                        End If
                    End If
                End While

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogCategory(), MessageStrings.ReadPropertiesSource(), ex.Message)
            Finally
                If xReader IsNot Nothing Then xReader.Close()
            End Try

            Return statusReply
        End Function

        ''' <summary>
        ''' Get the cached properties for the given name or login name.
        ''' </summary>
        ''' <param name="userName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ReadPropertiesByName(ByVal userName As String) As Dictionary(Of String, String)
            ' Makes two passes over the file. The first looks for an exact match on name or login
            ' name; only if that finds nothing, the second matches the part of the name after the
            ' separator.
            Dim statusReply As New Dictionary(Of String, String)()
            Dim settings As New XmlReaderSettings()
            Dim xReader As XmlReader = Nothing
            Try
                settings.ConformanceLevel = ConformanceLevel.Fragment
                xReader = XmlReader.Create(Me.CacheFilePath, settings)
                xReader.MoveToElement()

                While xReader.Read
                    If (xReader.NodeType = XmlNodeType.Element) AndAlso (Not String.Equals(MessageStrings.RootElement(), xReader.Name, StringComparison.InvariantCultureIgnoreCase)) Then
                        Dim xEventTypeId As Integer = CInt(xReader.GetAttribute(MessageStrings.IdKey()))
                        Dim title As String = xReader.GetAttribute(MessageStrings.TitleKey())
                        Dim name As String = xReader.GetAttribute(MessageStrings.NameKey())
                        Dim email As String = xReader.GetAttribute(MessageStrings.EmailKey())
                        Dim typeValue As String = xReader.GetAttribute(MessageStrings.TypeKey())
                        Dim securityId As String = xReader.GetAttribute(MessageStrings.SecurityIdKey())
                        Dim isHidden As String = xReader.GetAttribute(MessageStrings.IsHiddenKey())
                        Dim description As String = xReader.GetAttribute(MessageStrings.DescriptionKey())
                        Dim isSiteAdmin As String = xReader.GetAttribute(MessageStrings.IsSiteAdminKey())
                        Dim loginName As String = xReader.GetAttribute(MessageStrings.LoginNameKey())

                        ' The comparison is trimmed and case-insensitive, and the name is tested
                        ' first. Login name is read only when the name differs, so a record
                        ' without a login attribute throws only then, ending the first pass.
                        If String.Equals(userName.Trim(), name.Trim(), StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(userName.Trim(), loginName.Trim(), StringComparison.InvariantCultureIgnoreCase) Then
                            statusReply.Add(MessageStrings.IdKey(), xEventTypeId.ToString())
                            statusReply.Add(MessageStrings.TitleKey(), title)
                            statusReply.Add(MessageStrings.NameKey(), name)
                            statusReply.Add(MessageStrings.EmailKey(), email)
                            statusReply.Add(MessageStrings.TypeKey(), typeValue)
                            statusReply.Add(MessageStrings.SecurityIdKey(), securityId)
                            statusReply.Add(MessageStrings.IsHiddenKey(), isHidden)
                            statusReply.Add(MessageStrings.DescriptionKey(), description)
                            statusReply.Add(MessageStrings.IsSiteAdminKey(), isSiteAdmin)
                            statusReply.Add(MessageStrings.LoginNameKey(), loginName)
                            Exit While
                        End If
                    End If
                End While

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogCategory(), MessageStrings.ReadPropertiesSource(), ex.Message)
            Finally
                If xReader IsNot Nothing Then xReader.Close()
            End Try

            ' An empty first pass, whether from no match or from an error, triggers the second
            ' pass, which reopens the file from the start.
            If statusReply.Count > 0 Then
                Return statusReply
            Else
                Dim statusReply1 As New Dictionary(Of String, String)()
                Dim settings1 As New XmlReaderSettings()
                Dim xReader1 As XmlReader = Nothing
                Try
                    settings1.ConformanceLevel = ConformanceLevel.Fragment
                    xReader1 = XmlReader.Create(Me.CacheFilePath, settings1)
                    xReader1.MoveToElement()

                    While xReader1.Read
                        If (xReader1.NodeType = XmlNodeType.Element) AndAlso (Not String.Equals(MessageStrings.RootElement(), xReader1.Name, StringComparison.InvariantCultureIgnoreCase)) Then
                            Dim xEventTypeId1 As Integer = CInt(xReader1.GetAttribute(MessageStrings.IdKey()))
                            Dim title1 As String = xReader1.GetAttribute(MessageStrings.TitleKey())
                            Dim name1 As String = xReader1.GetAttribute(MessageStrings.NameKey())
                            Dim email1 As String = xReader1.GetAttribute(MessageStrings.EmailKey())
                            Dim typeValue1 As String = xReader1.GetAttribute(MessageStrings.TypeKey())
                            Dim securityId1 As String = xReader1.GetAttribute(MessageStrings.SecurityIdKey())
                            Dim isHidden1 As String = xReader1.GetAttribute(MessageStrings.IsHiddenKey())
                            Dim description1 As String = xReader1.GetAttribute(MessageStrings.DescriptionKey())
                            Dim isSiteAdmin1 As String = xReader1.GetAttribute(MessageStrings.IsSiteAdminKey())
                            Dim loginName1 As String = xReader1.GetAttribute(MessageStrings.LoginNameKey())

                            ' The suffix is everything after the first separator. Example: a name
                            ' of ab, then the separator, then cd gives IndexOf 2 and the suffix
                            ' cd, so a userName of cd matches. With no separator, IndexOf is -1
                            ' and the whole trimmed name is compared.
                            Dim nameSuffix As String = name1.Trim().Substring(name1.IndexOf(MessageStrings.NameSeparator()) + 1)
                            If String.Equals(userName.Trim(), nameSuffix.Trim(), StringComparison.InvariantCultureIgnoreCase) Then
                                statusReply1.Add(MessageStrings.IdKey(), xEventTypeId1.ToString())
                                statusReply1.Add(MessageStrings.TitleKey(), title1)
                                statusReply1.Add(MessageStrings.NameKey(), name1)
                                statusReply1.Add(MessageStrings.EmailKey(), email1)
                                statusReply1.Add(MessageStrings.TypeKey(), typeValue1)
                                statusReply1.Add(MessageStrings.SecurityIdKey(), securityId1)
                                statusReply1.Add(MessageStrings.IsHiddenKey(), isHidden1)
                                statusReply1.Add(MessageStrings.DescriptionKey(), description1)
                                statusReply1.Add(MessageStrings.IsSiteAdminKey(), isSiteAdmin1)
                                statusReply1.Add(MessageStrings.LoginNameKey(), loginName1)
                                Exit While
                            End If
                        End If
                    End While

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogCategory(), MessageStrings.ReadPropertiesSource(), ex.Message)
                Finally
                    If xReader1 IsNot Nothing Then xReader1.Close()
                End Try

                ' Empty when neither pass found a match or the second pass failed.
                Return statusReply1

            End If

        End Function

        ''' <summary>
        ''' Get the cached properties for the given title and type.
        ''' </summary>
        ''' <param name="titleName"></param>
        ''' <param name="typeName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ReadPropertiesByNameAndType(ByVal titleName As String, ByVal typeName As String) As Dictionary(Of String, String)
            Dim statusReply As New Dictionary(Of String, String)()
            Dim settings As New XmlReaderSettings()
            Dim xReader As XmlReader = Nothing
            Try

                settings.ConformanceLevel = ConformanceLevel.Fragment
                xReader = XmlReader.Create(Me.CacheFilePath, settings)
                xReader.MoveToElement()

                While xReader.Read
                    If (xReader.NodeType = XmlNodeType.Element) AndAlso (Not String.Equals(MessageStrings.RootElement(), xReader.Name, StringComparison.InvariantCultureIgnoreCase)) Then
                        Dim xEventTypeId As Integer = CInt(xReader.GetAttribute(MessageStrings.IdKey()))
                        Dim title As String = xReader.GetAttribute(MessageStrings.TitleKey())
                        Dim name As String = xReader.GetAttribute(MessageStrings.NameKey())
                        Dim email As String = xReader.GetAttribute(MessageStrings.EmailKey())
                        Dim typeValue As String = xReader.GetAttribute(MessageStrings.TypeKey())
                        Dim securityId As String = xReader.GetAttribute(MessageStrings.SecurityIdKey())
                        Dim isHidden As String = xReader.GetAttribute(MessageStrings.IsHiddenKey())
                        Dim description As String = xReader.GetAttribute(MessageStrings.DescriptionKey())
                        Dim isSiteAdmin As String = xReader.GetAttribute(MessageStrings.IsSiteAdminKey())
                        Dim loginName As String = xReader.GetAttribute(MessageStrings.LoginNameKey())

                        ' Unlike the other lookups, this one uses = under Option Compare Text:
                        ' case-insensitive but without trimming. A missing attribute is Nothing,
                        ' which equals an empty string argument.
                        If title = titleName AndAlso typeValue = typeName Then
                            statusReply.Add(MessageStrings.IdKey(), xEventTypeId.ToString())
                            statusReply.Add(MessageStrings.TitleKey(), title)
                            statusReply.Add(MessageStrings.NameKey(), name)
                            statusReply.Add(MessageStrings.EmailKey(), email)
                            statusReply.Add(MessageStrings.TypeKey(), typeValue)
                            statusReply.Add(MessageStrings.SecurityIdKey(), securityId)
                            statusReply.Add(MessageStrings.IsHiddenKey(), isHidden)
                            statusReply.Add(MessageStrings.DescriptionKey(), description)
                            statusReply.Add(MessageStrings.IsSiteAdminKey(), isSiteAdmin)
                            statusReply.Add(MessageStrings.LoginNameKey(), loginName)
                            Exit While
                        End If

                    End If
                End While

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogCategory(), MessageStrings.ReadPropertiesSource(), ex.Message)
            Finally
                If xReader IsNot Nothing Then xReader.Close()
            End Try

            ' Returns the first record matching both values, or an empty dictionary.
            Return statusReply
        End Function

#End Region

    End Class 'SharePointWeb

End Namespace
