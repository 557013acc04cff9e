' Extends SPWeb with helpers that resolve a web's parent and its portal area, pull item IDs out of
' URLs, connect a search service and build copy schemas. They choose SOAP or CSOM calls by the
' web's version family. The nested ObjectSearchHandler takes an absolute URL and finds the list it
' falls under. For URLs below a list, it builds a CAML query and sends it through the
' RequestManager with itself as the callback, and OnCollect then records whether each hit is a
' folder, file or list item. MemberSearchHandler looks up a member by numeric ID in the parent
' web's site user and group table, loading that table on first use, and then dispatches the
' result. Many methods here log exceptions through the active error log writer and return Nothing
' or False, or leave values unchanged, instead of throwing; Option Compare Text makes the Like
' operator case-insensitive.
Option Compare Text

Imports System.Globalization
Imports System.Text
Imports System.Web
Imports System.Xml
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.ServiceManagement
Imports Pelvera.SharePoint.Remoting.ROMDefinitionManagement
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.SharePoint.Remoting.Schema


Namespace Pelvera.SharePoint.Remoting
#Region "SPWeb"
    Partial Public Class SPWeb
        Implements IDisposable
        Implements IRemoteObject
        Implements ICopyable(Of SPWeb, XWebCreate, XWebUpdate)

        ''' <summary>
        ''' Version record whose SiteType AssociateArea sets to PortalSite or Area.
        ''' </summary>
        Private _siteVersion As SPVersion
        ''' <summary>
        ''' Parent web resolved by LoadParentWeb, which sets it to Nothing when resolving throws.
        ''' </summary>
        Private _loadedParentWeb As SPWeb
        ''' <summary>
        ''' Portal area for this web, built by AssociateArea only for SharePoint 2003 webs inside a
        ''' portal site.
        ''' </summary>
        Private _associatedArea As Area
        Private _metadataWebId As Guid
        ''' <summary>
        ''' Set in AssociateArea's Finally block, so the area lookup runs at most once per instance
        ''' even when it fails.
        ''' </summary>
        Private _areaAssociated As Boolean
        Dim _definitionManager As SPDefinitionManager
        ''' <summary>
        ''' Search connection cached by ConnectSearchService; reused for version families up to 2
        ''' and overwritten on each call for later families.
        ''' </summary>
        Private _connectedSearchService As SearchService

        ''' <summary>
        ''' Opens the parent web through CSOM ConnectWeb for version families 2 and up, or through
        ''' SOAP GetRemoteWeb below that. Any exception clears _loadedParentWeb and is logged; this
        ''' includes a URL with no slash, where Remove receives -1.
        ''' </summary>
        Private Sub LoadParentWeb()
            Dim parentUrl As String = String.Empty
            Try
                If ((CType(Me.Version.Family, Integer) >= 2)) Then
                    parentUrl = Me.Url.Remove(Me.Url.LastIndexOfAny("/"))
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadParentWeb", "Mounting parent web", parentUrl, Me.Url)
                    ' A parent shorter than the top root URL would lie above the site collection,
                    ' so the top root web gets no parent here and _loadedParentWeb stays unchanged.
                    If ((parentUrl.Length >= Me.TopRoot.Url.Length)) Then
                        _loadedParentWeb = Me.RequestManager.CSOM.ConnectWeb(parentUrl)
                    End If
                Else
                    ' This branch has no top-root length check, so it requests the parent whatever
                    ' the URL length.
                    parentUrl = Me.Url.Remove(Me.Url.LastIndexOfAny("/"))
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadParentWeb", "Mounting parent web", parentUrl, Me.Url)
                    _loadedParentWeb = Me.RequestManager.Soap.GetRemoteWeb(parentUrl, Nothing)
                End If
            Catch ex As Exception
                _loadedParentWeb = Nothing
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadParentWeb", parentUrl, Me.Url, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' For a SharePoint 2003 web inside a portal site, reads the home area ID and this web's
        ''' area ID over SOAP and wraps the web's area in an Area object. It marks the site as the
        ''' portal site when both IDs match, or as an area otherwise. For other versions and
        ''' non-portal webs, it only sets the done flag.
        ''' </summary>
        Private Sub AssociateArea()
            If ((Me._areaAssociated = False)) Then
                Try
                    Dim homeAreaID As Guid
                    Dim SiteAreaID As Guid
                    Try
                        If (((Me.Version.Family = SPVersionFamily.SharePoint2003) _
                                    AndAlso SPSite.InPortalSite(Me.Url, Me.RequestManager))) Then
                            homeAreaID = Guid.Empty
                            SiteAreaID = Guid.Empty
                            homeAreaID = Me.RequestManager.Soap.GetHomeAreaID(Me.Url)
                            SiteAreaID = Me.RequestManager.Soap.GetAreaID(Me.Url)
                            ' An empty area ID leaves _associatedArea and the site type untouched.
                            If (Not SiteAreaID.Equals(Guid.Empty)) Then
                                Me._associatedArea = New Area(Me.RequestManager, Me, SiteAreaID, Me.Title, Me.Url)
                                ' Object.Equals boxes both Guids and compares their values, so
                                ' matching IDs mean this web's area is the home area.
                                If Object.Equals(SiteAreaID, homeAreaID) Then
                                    Me._siteVersion.SiteType = SPSiteType.PortalSite
                                Else
                                    Me._siteVersion.SiteType = SPSiteType.Area
                                End If
                            End If
                        End If
                    Catch f As Exception
                        ' A failure drops any area built so far, yet Finally still marks the
                        ' lookup done, so it is not retried.
                        Me._associatedArea = Nothing
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "AssociateArea", Me.Url, f.Message)
                    End Try
                Finally
                    Me._areaAssociated = True
                End Try
            End If
        End Sub


        ''' <summary>
        ''' Acts only on SharePoint 2003 URLs ending in _.000: it takes the last path segment and
        ''' strips the suffix, e.g. .../Lists/Tasks/12_.000 gives 12. Any other URL leaves itemID as
        ''' passed in. OnSearch uses the result to build an ID query.
        ''' </summary>
        Friend Sub ExtractItemIDFromUrl(ByVal url As String, ByRef itemID As String)
            Try
                If (((Me.Version.Family = SPVersionFamily.SharePoint2003) _
                            AndAlso url.EndsWith("_.000", StringComparison.InvariantCultureIgnoreCase))) Then
                    Dim fileName As String = url.Substring((url.LastIndexOf("/") + 1))
                    ' Replace removes every _.000 in the segment, not only the trailing one.
                    itemID = fileName.Replace("_.000", "")
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "ExtractItemIDFromUrl", url, itemID, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Used by OnSearch for URLs carrying ?ID=; a missing marker is logged rather than thrown.
        ''' </summary>
        Friend Sub ExtractItemIDFromSearchUrl(ByVal url As String, ByRef itemID As String)
            Try
                ' Takes the text after the last "?ID=", up to the next "&". For example,
                ' ".../DispForm.aspx?ID=7&Source=x" gives "7". Without a match, itemID is left
                ' unchanged.
                Dim p As Integer = url.LastIndexOf("?ID=")
                If ((p > -1)) Then
                    ' Skips the four characters of the ?ID= marker itself.
                    Dim idValue As String = url.Substring((p + 4))
                    Dim q As Integer = idValue.IndexOf("&")
                    If ((q > -1)) Then
                        idValue = idValue.Substring(0, q)
                    End If
                    itemID = idValue
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "ExtractItemIDFromSearchUrl", url, "Could not find correct ID")
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "ExtractItemIDFromUrl", url, itemID, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' True only when a definition manager exists and reports that it can define SharePoint
        ''' objects; false whenever _definitionManager is Nothing.
        ''' </summary>
        Private ReadOnly Property CanDefineObjects() As Boolean
            Get
                ' An empty _metadataWebId means the web metadata has not been loaded yet, so it is loaded on
                ' first use.
                If Me._metadataWebId.Equals(Guid.Empty) Then
                    LoadWebMetadata()
                End If
                Return ((Not Me._definitionManager Is Nothing) _
                            AndAlso _definitionManager.CanDefineSharePointObjects)
            End Get
        End Property

        ''' <summary>
        ''' Returns False only when creating or connecting a connector throws. Version families up
        ''' to 2 use SingleSiteSearchHandler and keep an existing connection. Later families build a
        ''' new EnterpriseSearchServiceRequest on every call, since the local searchConnector2010 is
        ''' still Nothing at its check, and overwrite _connectedSearchService.
        ''' </summary>
        Private Function ConnectSearchService() As Boolean
            Dim rslt As Boolean = True
            Dim searchConnector2010 As EnterpriseSearchServiceRequest = Nothing
            Dim searchConnector2007 As SingleSiteSearchHandler = Nothing
            If ((CType(Me.RequestManager.VersionFamily, Integer) <= 2)) Then
                If (Me._connectedSearchService Is Nothing) Then
                    Try
                        searchConnector2007 = New SingleSiteSearchHandler(Me)
                        ' CType requires ConnectService's result to be a SearchService; otherwise
                        ' the cast throws and is handled like a connection failure.
                        Me._connectedSearchService = CType(searchConnector2007.ConnectService, SearchService)
                    Catch ex2007 As Exception
                        rslt = False
                        Me._connectedSearchService = Nothing
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "ConnectSearchService", ex2007.Message)
                    End Try
                End If
            Else
                If (searchConnector2010 Is Nothing) Then
                    Try
                        searchConnector2010 = New EnterpriseSearchServiceRequest(Me)
                        Me._connectedSearchService = CType(searchConnector2010.ConnectService, SearchService)
                    Catch ex2010 As Exception
                        rslt = False
                        Me._connectedSearchService = Nothing
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "ConnectSearchService", ex2010.Message)
                    End Try
                End If
            End If
            Return rslt
        End Function


        ''' <summary>
        ''' Builds a creation schema from this web's own title, description, template and language,
        ''' with unique permissions always off. If a property read throws, the partly filled schema
        ''' is still returned after logging. The result is Nothing only if constructing XWebCreate
        ''' itself fails.
        ''' </summary>
        Public Function GetCreateSchema() As XWebCreate Implements ICopyable(Of SPWeb, XWebCreate, XWebUpdate).GetCreateSchema
            Dim xwcResult As XWebCreate = Nothing
            Try
                xwcResult = New XWebCreate
                xwcResult.Title = Me.Title
                xwcResult.Description = Me.Description
                xwcResult.Template = Me.WebTemplate
                xwcResult.Language = CType(Me.Language, UInteger)
                xwcResult.UseUniquePermissions = False
            Catch e As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetCreateSchema", e.Message)
            End Try
            Return xwcResult
        End Function

        ''' <summary>
        ''' Copies settings from source, not from this web. UpdateType gets the time-zone and
        ''' sort-order flags only when source's definition manager can define SharePoint objects;
        ''' otherwise it keeps XWebUpdate's default. If source has no definition manager, the
        ''' resulting exception is logged and the schema filled up to that point is returned.
        ''' </summary>
        Public Function GetUpdateSchema(source As SPWeb, _
                                               copy As RemoteObjectCopyType) _
                            As XWebUpdate Implements ICopyable(Of SPWeb, XWebCreate, XWebUpdate).GetUpdateSchema
            Dim xwuResult As XWebUpdate = Nothing
            Try
                xwuResult = New XWebUpdate
                xwuResult.Title = source.Title
                xwuResult.Description = source.Description
                xwuResult.CalendarType = source.CalendarType
                xwuResult.LocaleID = CType(source.LCID, UInteger)
                xwuResult.TimeZone = source.TimeZone
                xwuResult.TimeFormat = CType(source.TimeFormat, Boolean)
                xwuResult.SortOrder = source.SortOrder
                If (source._definitionManager.CanDefineSharePointObjects) Then
                    xwuResult.UpdateType = (WebUpdateType.UpdateTimeZone _
                                    Or WebUpdateType.UpdateSortOrder)
                End If
            Catch e As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetUpdateSchema", e.Message)
            End Try
            Return xwuResult
        End Function

#Region "Helper classes"

        ''' <summary>
        ''' Resolves an absolute URL to the SharePoint object it names. Search looks for a list
        ''' whose decoded absolute URL equals the URL, which makes it a list, or is a prefix of it.
        ''' In the prefix case, Search sends a list-item request with this object as the callback.
        ''' OnCollect then fills the file, folder or list-item field and sets SourceUrlType.
        ''' </summary>
        Friend Class ObjectSearchHandler
            Implements ISearchRequest
            Implements IListItemCollectRequest

            Dim searchedFile As SPFile
            Dim searchedFolder As SPFolder
            Dim searchedListItem As SPListItem
            Dim searchedList As SPList
            ''' <summary>
            ''' Stays Unknown when no list matches, or when a below-list URL leads to no request.
            ''' </summary>
            Dim sourceType As RemoteObjectType = RemoteObjectType.Unknown
            Dim listId As Guid
            Dim query As SPQuery
            Dim web As SPWeb
            ''' <summary>
            ''' Folder path relative to the web, exposed through RelativeUrl; empty unless OnSearch
            ''' builds a query.
            ''' </summary>
            Dim relUrl As String = String.Empty
            Dim searchUrl As String

            ''' <summary>
            ''' Set by Search before OnSearch runs; a numeric value below 1 stops OnSearch before
            ''' any item query is sent.
            ''' </summary>
            Dim level As SearchType = SearchType.Any

            ''' <summary>
            ''' Searches every list of web for the URL.
            ''' </summary>
            Friend Sub New(ByVal web As SPWeb, _
                           ByVal sSearchUrl As String)
                Me.web = web
                Me.searchUrl = sSearchUrl
                Me.searchedFile = Nothing
                Me.searchedFolder = Nothing
                Me.searchedList = Nothing
            End Sub

            ''' <summary>
            ''' Restricts the search to list, so OnSearch compares only this list's URL instead of
            ''' enumerating web.Lists.
            ''' </summary>
            Friend Sub New(ByVal list As SPList, _
                                ByVal subItemUrl As String)
                Me.searchedList = list
                Me.web = list.ParentWeb
                Me.searchUrl = subItemUrl
                Me.searchedFile = Nothing
                Me.searchedFolder = Nothing
            End Sub

            Friend ReadOnly Property SearchedFileResult() As SPFile
                Get
                    Return Me.searchedFile
                End Get
            End Property
            Friend ReadOnly Property SearchedFolderResult() As SPFolder
                Get
                    Return Me.searchedFolder
                End Get
            End Property
            Friend ReadOnly Property SearchedListItemResult() As SPListItem
                Get
                    Return Me.searchedListItem
                End Get
            End Property
            Friend ReadOnly Property SearchedListResult() As SPList
                Get
                    Return Me.searchedList
                End Get
            End Property
            Public ReadOnly Property SourceUrlType() As RemoteObjectType Implements ISearchRequest.SourceUrlType
                Get
                    Return Me.sourceType
                End Get
            End Property

#Region "IListItemCollectRequest Implementation"

            Public Sub OnPrepareCollect() Implements IListItemCollectRequest.OnPrepareCollect
            End Sub

            ''' <summary>
            ''' For version families above 1, the result is a typed ListItemRequestResult and its
            ''' IsFolder flag decides. Otherwise the result is raw XML, and the ows_FSObjType
            ''' attribute decides, with values ending in #1 taken as folders. Non-folders become
            ''' files in document libraries and list items elsewhere.
            ''' </summary>
            Public Sub OnCollect(ByVal result As RequestResult) Implements IListItemCollectRequest.OnCollect
                If ((CType(Me.web.Version.Family, Integer) > 1)) Then
                    Dim listItemResult As ListItemRequestResult = CType(result, ListItemRequestResult)
                    If (listItemResult.IsFolder) Then
                        Me.sourceType = RemoteObjectType.Folder
                        Me.searchedFolder = New SPFolder(listItemResult.ItemName, listItemResult.ItemUrl, _
                                    listItemResult.ListItemAllFieldsText, listItemResult.ListItemAllFields, CType(Nothing, SPFolder), Me.searchedList)
                    ElseIf (Me.searchedList.BaseType = SPBaseType.DocumentLibrary) Then
                        Me.sourceType = RemoteObjectType.File
                        Me.searchedFile = New SPFile(listItemResult.ItemName, listItemResult.ItemUrl, _
                                    listItemResult.ListItemAllFieldsText, listItemResult.ListItemAllFields, CType(Nothing, SPFolder), Me.searchedList)

                    Else
                        Me.sourceType = RemoteObjectType.ListItem
                        Me.searchedListItem = New SPListItem(listItemResult.ItemName, listItemResult.ItemUrl, _
                                    CType(listItemResult.ItemID, Integer), _
                                     listItemResult.ListItemAllFieldsText, listItemResult.ListItemAllFields, _
                                     CType(Nothing, SPFolder), Me.searchedList)
                    End If
                Else
                    Dim listItemResult As ListItemRequestResultEx = CType(result, ListItemRequestResultEx)
                    Dim node As XmlElement = listItemResult.ListItemNode
                    Dim objType As String = ""
                    ' Without ows_FSObjType, a DocIcon attribute marks a non-folder. With neither
                    ' attribute the item counts as a folder, except on SharePoint 2003, where it
                    ' counts as a non-folder.
                    If (node.HasAttribute("ows_FSObjType")) Then
                        objType = node.Attributes("ows_FSObjType").Value
                    ElseIf (node.HasAttribute("ows_DocIcon")) Then
                        objType = ";#0"
                    Else
                        objType = ";#1"
                        If ((Me.web.Version.Family = SPVersionFamily.SharePoint2003)) Then
                            objType = ";#0"
                        End If
                    End If
                    If (objType.EndsWith("#1")) Then
                        Me.sourceType = RemoteObjectType.Folder
                        Me.searchedFolder = New SPFolder(node, Nothing, Me.searchedList)
                    Else
                        If (Me.searchedList.BaseType = SPBaseType.DocumentLibrary) Then
                            Me.sourceType = RemoteObjectType.File
                            Me.searchedFile = New SPFile(node, Nothing, Me.searchedList)
                        Else
                            Me.sourceType = RemoteObjectType.ListItem
                            Me.searchedListItem = New SPListItem(node, Nothing, Me.searchedList)
                        End If
                    End If
                End If
            End Sub

            Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements IListItemCollectRequest.OnEndCollect
            End Sub

            Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements IListItemCollectRequest.OnNotify

            End Sub

#End Region

            Public ReadOnly Property RelativeUrl() As String Implements IListItemCollectRequest.RelativeUrl
                Get
                    Return Me.relUrl
                End Get
            End Property

            Public ReadOnly Property ViewGuid() As Guid Implements IListItemCollectRequest.ViewGuid
                Get
                    ' Nothing here converts to Guid.Empty.
                    Return Nothing
                End Get
            End Property

            Public ReadOnly Property ViewQuery() As SPQuery Implements IListItemCollectRequest.ViewQuery
                Get
                    Return Me.query
                End Get
            End Property

            ''' <summary>
            ''' Set by OnSearch from the matched list; Guid.Empty before a match.
            ''' </summary>
            Public ReadOnly Property ListGuid() As Guid Implements IViewCollectRequest.ListGuid
                Get
                    Return Me.listId
                End Get
            End Property

            ''' <summary>
            ''' Returns the web's URL, not the searched URL.
            ''' </summary>
            Public ReadOnly Property Url() As String Implements ISearchRequest.Url
                Get
                    Return Me.web.Url
                End Get
            End Property

            Public ReadOnly Property CollectFolderOnly As Boolean Implements IListItemCollectRequest.CollectFolderOnly
                Get
                    Return False
                End Get
            End Property

            Public ReadOnly Property CollectResultType As RequestResultType Implements IListItemCollectRequest.CollectResultType
                Get
                    Return RequestResultType.RawXml
                End Get
            End Property

            ''' <summary>
            ''' Equal URLs give a List. Below-list URLs with a level of at least 1 get an item
            ''' query, and OnCollect classifies its results. Anything else leaves state unchanged.
            ''' The two Try blocks are separate, so a failed list scan still lets the second stage
            ''' compare whatever list was reached.
            ''' </summary>
            Private Sub OnSearch()
                Dim solist As SPList = Nothing
                Dim srcAbsUrl As String = String.Empty
                Dim absUrl As String = String.Empty

                Dim rSolist As SPList = Nothing
                Try
                    If Me.searchedList Is Nothing Then
                        Dim lists As SPListCollection = Me.web.Lists
                        If (Not lists Is Nothing) Then
                            ' Stops at the first list whose decoded URL equals the search URL, or
                            ' is a case-insensitive prefix followed by a slash. Without a match,
                            ' solist and srcAbsUrl are left from the last list tried, which the
                            ' second stage compares again and does not match.
                            For Each rSolist In lists
                                Try
                                    solist = rSolist
                                    ' Decoding turns escapes such as %20 back into characters so
                                    ' the list URL compares against searchUrl in decoded form.
                                    srcAbsUrl = HttpUtility.UrlDecode(solist.AbsoluteUrl)
                                    If (String.Compare(srcAbsUrl, Me.searchUrl, True, CultureInfo.InvariantCulture) = 0) Then
                                        Me.sourceType = RemoteObjectType.List
                                        Exit For
                                    ElseIf ((Me.searchUrl Like (srcAbsUrl + "/*"))) Then
                                        Me.sourceType = RemoteObjectType.Folder
                                        Exit For
                                    End If
                                Catch lex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb-ObjectSearchHandler", "OnSearch", "Enumerating all lists", lex.Message)
                                End Try
                            Next
                        End If
                    Else
                        solist = Me.searchedList
                        srcAbsUrl = HttpUtility.UrlDecode(solist.AbsoluteUrl)
                    End If
                Catch e As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb-ObjectSearchHandler", "OnSearch", "Generating absolute url", e.Message)
                End Try
                Try
                    ' Repeats the match on the chosen list so both constructors share one path;
                    ' the prefix case resets sourceType to Unknown until OnCollect classifies the
                    ' item.
                    If (String.Compare(srcAbsUrl, Me.searchUrl, True, CultureInfo.InvariantCulture) = 0) Then
                        Me.sourceType = RemoteObjectType.List
                        Me.searchedList = solist
                        Me.listId = solist.ID
                    ElseIf (StringFormat.IsLike(Me.searchUrl.ToLowerInvariant, srcAbsUrl.ToLowerInvariant + "/*")) Then
                        Me.sourceType = RemoteObjectType.Unknown
                        Me.searchedList = solist
                        Me.listId = searchedList.ID
                        If CType(level, Integer) >= 1 Then
                            Dim remainUrl As String = Me.searchUrl.Substring((Me.web.Url.Length + 1))
                            Me.relUrl = remainUrl.Substring(0, remainUrl.LastIndexOf("/"))
                            Dim sNewIDUrl As String = remainUrl.Substring((Me.relUrl.Length + 1))
                            Dim sFieldRefList As New StringBuilder
                            Dim fld As SPField
                            ' Names every field of the list in ViewFields so the returned rows
                            ' carry all columns.
                            For Each fld In Me.searchedList.Fields
                                sFieldRefList.Append(("<FieldRef Name=" + StringFormat.Quotes(fld.InternalName) + "/>"))
                            Next
                            Me.query = New SPQuery()
                            Me.query.ViewFields = sFieldRefList.ToString
                            ' SharePoint 2003 item URLs ending in _.000 are looked up by the ID
                            ' parsed from the URL when the list has no FileLeafRef field to match
                            ' a name against.
                            If (((Me.web.Version.Family = SPVersionFamily.SharePoint2003) _
                                        AndAlso Me.searchUrl.EndsWith("_.000", StringComparison.InvariantCultureIgnoreCase) _
                                        AndAlso Me.searchedList.Fields("FileLeafRef") Is Nothing)) Then
                                ' Assigning -1 stores the string "-1", which remains the queried
                                ' ID if ExtractItemIDFromUrl changes nothing.
                                Dim itemId As String = -1
                                Me.web.ExtractItemIDFromUrl(Me.searchUrl, itemId)
                                ' HtmlEncode escapes the ID so it can sit inside the CAML XML
                                ' text.
                                Me.query.Query = "<Where><Eq><FieldRef Name='ID'/><Value Type='Text'>" & HttpUtility.HtmlEncode(itemId) & "</Value></Eq></Where>"
                                Me.query.ViewAttributes = "Scope='Default'"
                            Else
                                ' A display-form URL such as .../DispForm.aspx?ID=7 carries the
                                ' item ID, so the folder part is dropped. The ID query then runs
                                ' with RecursiveAll scope to reach items in any subfolder.
                                If (sNewIDUrl.Contains("?ID=")) Then
                                    Dim itemId As String = -1
                                    Try
                                        ' The second assignment, the list's path relative to the
                                        ' web, overrides the first; if it throws, relUrl keeps
                                        ' whichever value was last assigned.
                                        Me.relUrl = Me.searchedList.ServerRelativeUrl
                                        Me.relUrl = srcAbsUrl.Substring((Me.web.Url.Length + 1))
                                    Catch exRelUrl As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb-ObjectSearchHandler", "OnSearch", "Determining relative url ", exRelUrl.Message)
                                    End Try
                                    Me.web.ExtractItemIDFromSearchUrl(Me.searchUrl, itemId)
                                    ' For families 2 and up, the query also overrides ordering,
                                    ' sorting by ID descending.
                                    If (CType(Me.web.Version.Family, Integer) >= 2) Then
                                        Me.query.Query = "<OrderBy Override='TRUE'><FieldRef Name='ID' Ascending='FALSE' /></OrderBy><Where><Eq><FieldRef Name='ID'/><Value Type='Text'>" & HttpUtility.HtmlEncode(itemId) & "</Value></Eq></Where>"
                                    Else
                                        Me.query.Query = "<Where><Eq><FieldRef Name='ID'/><Value Type='Text'>" & HttpUtility.HtmlEncode(itemId) & "</Value></Eq></Where>"
                                    End If
                                    Me.query.ViewAttributes = "Scope='RecursiveAll'"
                                Else
                                    ' Otherwise the last segment is treated as a name and matched
                                    ' against FileLeafRef inside the relUrl folder, with Default
                                    ' scope so subfolders are not searched.
                                    If (CType(Me.web.Version.Family, Integer) >= 2) Then
                                        Me.query.Query = "<OrderBy Override='TRUE' ><FieldRef Name='FileLeafRef' /></OrderBy><Where><Eq><FieldRef Name='FileLeafRef'/><Value Type='Text'>" & HttpUtility.HtmlEncode(sNewIDUrl) & "</Value></Eq></Where>"
                                    Else
                                        Me.query.Query = "<Where><Eq><FieldRef Name='FileLeafRef'/><Value Type='Text'>" & HttpUtility.HtmlEncode(sNewIDUrl) & "</Value></Eq></Where>"
                                    End If
                                    Me.query.ViewAttributes = "Scope='Default'"
                                End If
                            End If
                            ' Sends the collect request with this handler as its description and
                            ' callback; results arrive through OnCollect.
                            web.RequestManager.SendRequest(RequestType.CollectListItemWithXmlResult, Me, False, "")
                        End If
                    End If
                Catch outex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb-ObjectSearchHandler", "OnSearch", "Determining source url object", outex.Message)
                End Try
            End Sub

            ''' <summary>
            ''' Level must be set before OnSearch, because it gates the item query.
            ''' </summary>
            Public Sub Search(Optional searchLevel As SearchType = SearchType.Any) Implements ISearchRequest.Search
                Me.level = searchLevel
                Me.OnSearch()
            End Sub

            Public Sub OnIgnore(result As RequestResult) Implements IListItemCollectRequest.OnIgnore

            End Sub
        End Class

        Partial Friend Class MemberSearchHandler
            ''' <summary>
            ''' Replaced by the argument of Search before QueryUserName runs.
            ''' </summary>
            Dim level As MemberSearchType = CType(8, MemberSearchType)

            ''' <summary>
            ''' Stores the web whose user and group table is searched and the member ID to find.
            ''' </summary>
            Friend Sub New(ByVal web As SPWeb, ByVal ID As Integer)
                MyBase.New()
                Me._parentWeb = web
                Me._idx = ID
            End Sub

            Public Sub Search(Optional searchLevel As MemberSearchType = MemberSearchType.Any) Implements IMemberSearchRequest.Search
                Me.level = searchLevel
                Me.QueryUserName()
            End Sub

            ''' <summary>
            ''' Finds the row for _idx in the parent web's site user and group table, initializing
            ''' and loading that table first when it is Nothing. _userRow is set only when exactly
            ''' one row matches; no match, several matches or a failed Select leave it Nothing.
            ''' DispatchMemberObject is still called for any positive ID.
            ''' </summary>
            Private Sub QueryUserName()
                Dim rows() As DataRow = Nothing
                Me._userRow = Nothing
                ' An ID of zero or below skips the lookup and the DispatchMemberObject call.
                If Me._idx > 0 Then
                    If Me._parentWeb.SiteUserGroupTable Is Nothing Then
                        ' Initialization comes before loading; if the table is still Nothing
                        ' afterwards, _userRow stays Nothing.
                        Me._parentWeb.InitializeSiteUserGroupTable()
                        Me._parentWeb.LoadSiteUserGroupTable(False)
                    End If
                    Try
                        If (Not Me._parentWeb.SiteUserGroupTable Is Nothing) Then
                            ' The filter compares the ID column with the quoted ID value.
                            rows = Me._parentWeb.SiteUserGroupTable.Select(("ID=" + StringFormat.Quotes(Me._idx)))
                            If rows IsNot Nothing AndAlso rows.Length = 1 Then
                                Me._userRow = CType(rows(0), Schema.SiteUserGroup.UserGroupRow)
                            End If
                        End If
                    Catch uex As Exception
                        Me._userRow = Nothing
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", _
                            "QueryUserName", "User name not found", Me._idx, uex.Message)
                    Finally
                        rows = Nothing
                    End Try

                    Me.DispatchMemberObject()
                End If
            End Sub
        End Class

#End Region

    End Class
#End Region

End Namespace
