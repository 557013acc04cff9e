' Fetches webs, lists, areas and metadata from a SharePoint server through its SOAP services
' (Webs, Lists, AreaService, SiteData) and turns the replies into wrapper objects or collector
' callbacks. Every call builds a proxy, sets its Url to the service endpoint for the target url,
' sets Credentials and applies the shared service context's authentication. It then makes the call
' and disposes the proxy in Finally. CollectWebs and CollectLists drive their collector in the
' order prepare-with-count, one collect per entry, then end, and they log and skip a malformed
' entry rather than abort the pass. The lookups log failures and return Nothing or Guid.Empty,
' while GetWebByUrl, CollectWebs and CollectLists rethrow.
Imports System.Xml
Imports System.Web.Services.Protocols
Imports System.Globalization
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports SiteManagement
Imports WebMan = Pelvera.SharePoint.Remoting.WebManagement
Imports ListMan = Pelvera.SharePoint.Remoting.ListManagement
Imports AreaMan = Pelvera.SharePoint.Remoting.AreaManagement
Imports SiteDataMan = Pelvera.SharePoint.Remoting.SiteDataManagement
Imports Res = SharePointDefinition.ResourceStrings

Namespace App.SharePointSync
    Partial Public Class ListCollector

        ''' <summary>
        ''' Reads one web's description through the Webs service and wraps it in a SharePointWeb.
        ''' When oSiteInfo is Nothing, the site version is fetched afterwards with GetSiteInfo,
        ''' which is a second server call; passing it in avoids that call. IgnoreMaxListCountSetting
        ''' is passed unchanged to the SharePointWeb constructor.
        ''' </summary>
        Public Function GetWebByUrl(ByVal sWebUrl As String,
                            Optional ByVal oSiteInfo As SiteVersion = Nothing,
                            Optional ByVal IgnoreMaxListCountSetting As Boolean = False) As SharePointWeb

            'Namespace WebManagement
            '   Class Webs

            Dim oWebMgr As WebMan.Webs = Nothing
            ' Assigned only inside the Try; every failure there throws, so after End Try this
            ' always holds the service reply.
            Dim oWebCol As XmlNode

            Try
                oWebMgr = New WebMan.Webs
                oWebMgr.Url = SharePointConnection.BuildServiceUrl(sWebUrl, SharePointConnection.ManagementType.Web)
                oWebMgr.Credentials = Me.Credentials
                ' Context authentication is applied after Credentials and before the call, keyed
                ' by the web url rather than the built service url.
                _serviceContext.ApplySoapAuthentication(oWebMgr, sWebUrl)
                oWebCol = oWebMgr.GetWeb(Res.WebQuery())
            Catch ex As SoapException
                ' A SOAP fault carries the server's message in Detail, and that text becomes the
                ' ApplicationException message. This handler must stay above the general Exception
                ' handler, which would otherwise take SOAP faults too.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.GetWebFailed(), ex.Detail.InnerText)
                Throw New System.ApplicationException(ex.Detail.InnerText)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.GetWebFailed(), ex.Message)
                ' Other failures become a SharePointException whose message is built from the
                ' format resource, the url, the detail resource twice and the original message.
                Throw New SharePointException(String.Format(Res.WebErrorFormat(), sWebUrl, Res.WebErrorDetail(), Res.WebErrorDetail(), ex.Message))
            Finally
                ' The proxy is released on both the success and failure paths, before the reply is
                ' wrapped.
                If oWebMgr IsNot Nothing Then
                    oWebMgr.Dispose()
                    oWebMgr = Nothing
                End If
            End Try

            If Not oSiteInfo Is Nothing Then
                Return New SharePointWeb(CType(oWebCol, XmlElement), oSiteInfo, _serviceContext, IgnoreMaxListCountSetting)
            Else
                Return New SharePointWeb(CType(oWebCol, XmlElement), GetSiteInfo(sWebUrl), _serviceContext, IgnoreMaxListCountSetting)
            End If


        End Function

        ''' <summary>
        ''' Works out what a url points at: the web itself, or a list, folder, file or list item
        ''' inside it. It returns that object and reports its kind through objectType. objectType is
        ''' set to Unknown first, so after any failure the caller sees Unknown with Nothing
        ''' returned; errors are logged, never thrown.
        ''' </summary>
        Public Function ResolveObject(ByVal sUrl As String, ByRef objectType As RemoteObjectType) As IRemoteObject
            Dim oResult As IRemoteObject = Nothing
            Dim sRelativeUrl As String
            Dim oItemCollector As SharePointWeb.ItemCollector = Nothing
            Dim oWeb As SharePointWeb = Nothing
            sRelativeUrl = ""
            objectType = RemoteObjectType.Unknown
            Try
                oWeb = _serviceContext.FetchSiteData(sUrl, sRelativeUrl, Nothing)
                ' The url names the web itself when it matches the web's SiteUrl ignoring case, or
                ' when sRelativeUrl is still empty after the fetch. A url that differs from
                ' SiteUrl only in letter case therefore needs no item search.
                If String.Compare(sUrl, oWeb.SiteUrl, True, CultureInfo.InvariantCulture) = 0 OrElse sRelativeUrl = "" Then
                    objectType = RemoteObjectType.Web
                Else
                    ' Otherwise an ItemCollector searches the web for any kind of item at sUrl and
                    ' reports the kind it found through ItemType.
                    oItemCollector = New SharePointWeb.ItemCollector(oWeb, sUrl)
                    oItemCollector.Search(SearchType.Any)
                    objectType = oItemCollector.ItemType
                End If
                ' The Web case returns the web fetched above, where oItemCollector is still
                ' Nothing. The other cases read properties of the collector and are reached only
                ' after a search.
                Select Case objectType
                    Case RemoteObjectType.Unknown
                        oResult = Nothing
                    Case RemoteObjectType.Web
                        oResult = oWeb
                    Case RemoteObjectType.File
                        oResult = oItemCollector.CurrentFile
                    Case RemoteObjectType.Folder
                        oResult = oItemCollector.CurrentFolder
                    Case RemoteObjectType.List
                        oResult = oItemCollector.CurrentContainer
                    Case RemoteObjectType.ListItem
                        oResult = oItemCollector.CurrentListItem
                End Select
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ResolveObjectFailed(), sUrl, ex.Message)
            Finally
                ' The web is reset and disposed unless it is the returned object; when the web
                ' itself is returned, the caller owns it and must dispose it.
                If oWeb IsNot Nothing AndAlso oResult IsNot oWeb Then
                    oWeb.Reset()
                    oWeb.Dispose()
                    oWeb = Nothing
                End If
                oItemCollector = Nothing
            End Try

            Return oResult
        End Function

        ''' <summary>
        ''' Resolves a url inside an already known list. No web is fetched, and the search starts
        ''' from oList. A Web result returns the list's Context. Nothing is disposed here because
        ''' oList and its context belong to the caller.
        ''' </summary>
        Public Function ResolveObject(ByVal oList As ListDefinition, ByVal sUrl As String, ByRef objectType As RemoteObjectType) As IRemoteObject
            Dim oResult As IRemoteObject = Nothing
            objectType = RemoteObjectType.Unknown
            Dim oItemCollector As SharePointWeb.ItemCollector
            Try
                oItemCollector = New SharePointWeb.ItemCollector(oList, sUrl)
                oItemCollector.Search(SearchType.Any)
                objectType = oItemCollector.ItemType
                Select Case objectType
                    Case RemoteObjectType.Unknown
                        oResult = Nothing
                    Case RemoteObjectType.Web
                        oResult = oList.Context
                    Case RemoteObjectType.File
                        oResult = oItemCollector.CurrentFile
                    Case RemoteObjectType.Folder
                        oResult = oItemCollector.CurrentFolder
                    Case RemoteObjectType.List
                        oResult = oItemCollector.CurrentContainer
                    Case RemoteObjectType.ListItem
                        oResult = oItemCollector.CurrentListItem
                End Select
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ResolveListItemFailed(), sUrl, ex.Message)
            Finally
                oItemCollector = Nothing
            End Try

            Return oResult
        End Function

        ''' <summary>
        ''' Asks the AreaService at the given url for its home area id. Guid.Empty is the failure
        ''' value; GetAreaIdForUrl tests for it before making any further area calls.
        ''' </summary>
        Public Function GetHomeAreaId(ByVal sSharePointUrl As String) As Guid
            'Namespace AreaManagement
            '   Class AreaService

            Dim oAreaMgr As AreaMan.AreaService = Nothing
            Dim _guidAreaId As Guid = Guid.Empty
            Try
                oAreaMgr = New AreaMan.AreaService
                oAreaMgr.Url = SharePointConnection.BuildServiceUrl(sSharePointUrl, SharePointConnection.ManagementType.Area)
                oAreaMgr.Credentials = Me.Credentials
                _serviceContext.ApplySoapAuthentication(oAreaMgr, sSharePointUrl)
                _guidAreaId = oAreaMgr.GetHomeAreaID()
            Catch ex As Exception
                _guidAreaId = Guid.Empty
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.AreaIdFailed(), sSharePointUrl, ex.Message)
            Finally
                If Not oAreaMgr Is Nothing Then
                    oAreaMgr.Dispose()
                    oAreaMgr = Nothing
                End If
            End Try

            Return _guidAreaId
        End Function

        ''' <summary>
        ''' Finds the area that matches the web part of sFullPath. It resolves the site root and the
        ''' web url, and takes the web url's tail beyond the site root as the relative path. It then
        ''' gets the web's home area and searches from there with FindAreaIdByUrl. The result is
        ''' Guid.Empty when there is no home area or when any step fails.
        ''' </summary>
        Public Function GetAreaIdForUrl(ByVal sFullPath As String) As Guid
            'Namespace AreaManagement
            '   Class AreaService

            Dim oAreaMgr As AreaMan.AreaService = Nothing
            Dim _guidAreaId As Guid = Guid.Empty
            Dim _guidArea As Guid = Guid.Empty
            Dim sReleativepath As String = String.Empty
            Dim SpUrl As String = String.Empty
            Dim sTempUrl As String = String.Empty
            Try
                SpUrl = SiteUrlResolver.GetSiteUrl(sFullPath, _serviceContext)
                sTempUrl = SiteUrlResolver.ResolveWebUrl(sFullPath, _serviceContext)
                ' Only the lengths are compared, so the tail is taken by position: a 20-character
                ' site url and a 31-character web url leave the web url's last 11 characters. When
                ' the web url is not longer, the relative path stays empty.
                If (sTempUrl.Length > SpUrl.Length) Then
                    sReleativepath = sTempUrl.Substring(SpUrl.Length)
                End If

                ' The home area is requested at the resolved web url, not at the full path.
                _guidAreaId = GetHomeAreaId(sTempUrl)
                If Not _guidAreaId.Equals(Guid.Empty) Then
                    ' A new proxy is built here because GetHomeAreaId disposes its own.
                    oAreaMgr = New AreaMan.AreaService
                    oAreaMgr.Url = SharePointConnection.BuildServiceUrl(sTempUrl, SharePointConnection.ManagementType.Area)
                    oAreaMgr.Credentials = Me.Credentials
                    _serviceContext.ApplySoapAuthentication(oAreaMgr, sTempUrl)
                    _guidArea = Me.FindAreaIdByUrl(oAreaMgr, _guidAreaId, sReleativepath)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.AreaIdFailed(), sTempUrl, ex.Message)
            Finally
                If Not oAreaMgr Is Nothing Then
                    oAreaMgr.Dispose()
                    oAreaMgr = Nothing
                End If
            End Try

            ' Returns the found area, not the home area id; it stays Guid.Empty when no home area
            ' was found or the search failed.
            Return _guidArea
        End Function

        ''' <summary>
        ''' SiteData.GetWeb returns all of its results through arguments. Only the web metadata is
        ''' kept; the subweb, list, url and role results are dropped. On failure only the url is
        ''' logged and Nothing is returned.
        ''' </summary>
        Public Function GetSiteMetadata(ByVal sSiteUrl As String) As SiteDataMan._sWebMetadata
            Dim oSiteDataMgr As SiteDataMan.SiteData = Nothing
            Dim oWebMetadata As SiteDataMan._sWebMetadata = Nothing
            Try
                oSiteDataMgr = New SiteDataMan.SiteData
                oSiteDataMgr.Url = SharePointConnection.BuildServiceUrl(sSiteUrl, SharePointConnection.ManagementType.SiteData)
                oSiteDataMgr.Credentials = Me.Credentials
                _serviceContext.ApplySoapAuthentication(oSiteDataMgr, sSiteUrl)
                Dim oWebs As SiteDataMan._sWebWithTime() = Nothing
                Dim oLists As SiteDataMan._sListWithTime() = Nothing
                Dim oFPUrls As SiteDataMan._sFPUrl() = Nothing
                Dim sRoles As String = Nothing
                Dim sRoleUsers As String() = Nothing
                Dim sRoleGroups As String() = Nothing
                ' All seven arguments are required by the call, although only oWebMetadata is read
                ' afterwards.
                oSiteDataMgr.GetWeb(oWebMetadata, oWebs, oLists, oFPUrls, sRoles, sRoleUsers, sRoleGroups)
            Catch ex As Exception
                oWebMetadata = Nothing
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.SiteMetadataFailed(), sSiteUrl)
            Finally
                If oSiteDataMgr IsNot Nothing Then
                    oSiteDataMgr.Dispose()
                    oSiteDataMgr = Nothing
                End If
            End Try

            Return oWebMetadata
        End Function

        ''' <summary>
        ''' Reads one list's metadata through SiteData.GetList by the given list name. The property
        ''' array it also returns is dropped. On failure the message is logged and Nothing is
        ''' returned.
        ''' </summary>
        Public Function GetListMetadata(ByVal sSiteUrl As String, ByVal sListName As String) As SiteDataMan._sListMetadata
            Dim oListMetadata As SiteDataMan._sListMetadata
            Dim oSiteDataMgr As SiteDataMan.SiteData = Nothing
            oListMetadata = Nothing
            Try
                oSiteDataMgr = New SiteDataMan.SiteData
                oSiteDataMgr.Url = SharePointConnection.BuildServiceUrl(sSiteUrl, SharePointConnection.ManagementType.SiteData)
                oSiteDataMgr.Credentials = Me.Credentials
                _serviceContext.ApplySoapAuthentication(oSiteDataMgr, sSiteUrl)
                Dim oProperties As SiteDataMan._sProperty() = Nothing
                oSiteDataMgr.GetList(sListName, oListMetadata, oProperties)
            Catch ex As Exception
                oListMetadata = Nothing
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ListMetadataFailed(), ex.Message)
            Finally
                If oSiteDataMgr IsNot Nothing Then
                    oSiteDataMgr.Dispose()
                    oSiteDataMgr = Nothing
                End If
            End Try

            Return oListMetadata
        End Function

        ''' <summary>
        ''' Reports each direct sub area of the collector's area through OnCollect, with its id,
        ''' name and absolute url. Nothing is reported when AreaGuid is Guid.Empty. Each sub area
        ''' costs one extra GetAreaData call.
        ''' </summary>
        Friend Sub CollectSubAreas(ByVal oAreaCollector As IAreaCollector)
            'Namespace AreaManagement
            '   Class AreaService

            Dim oAreaMgr As AreaMan.AreaService = Nothing
            Try
                oAreaMgr = New AreaMan.AreaService
                oAreaMgr.Url = SharePointConnection.BuildServiceUrl(oAreaCollector.Url, SharePointConnection.ManagementType.Area)
                oAreaMgr.Credentials = Me.Credentials
                _serviceContext.ApplySoapAuthentication(oAreaMgr, oAreaCollector.Url)
                Dim sSiteUrl As String = SiteUrlResolver.GetSiteUrl(oAreaCollector.Url, _serviceContext)
                If Not oAreaCollector.AreaGuid.Equals(Guid.Empty) Then
                    For Each areaId As Guid In oAreaMgr.GetSubAreas(oAreaCollector.AreaGuid)
                        Dim oAreaData As AreaMan.AreaData = oAreaMgr.GetAreaData(areaId)
                        ' The area's WebUrl is appended to the site root from GetSiteUrl, so it is
                        ' treated as relative to that root.
                        Dim sAreaUrl As String = sSiteUrl & oAreaData.WebUrl
                        oAreaCollector.OnCollect(New AreaCollectArgs(areaId, oAreaData.AreaName, sAreaUrl))
                    Next
                End If
            Catch ex As SoapException
                ' SOAP faults are logged with the server detail and rethrown. Other errors are
                ' only logged, so the caller gets no signal and may have received only some of the
                ' sub areas.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.SubAreasFailed(), ex.Message, ex.Detail.InnerText, oAreaCollector.Url, oAreaCollector.AreaGuid)
                Throw New SharePointException(Res.SubAreasError(), ex)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.SubAreasFailed(), ex.Message, oAreaCollector.Url, oAreaCollector.AreaGuid)
            Finally
                If oAreaMgr IsNot Nothing Then
                    oAreaMgr.Dispose()
                    oAreaMgr = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Lists the subwebs under the collector's url through Webs.GetWebCollection and passes
        ''' each one's title and url to the collector.
        ''' </summary>
        Friend Sub CollectWebs(ByVal oWebCollectionMeta As ICollectProgress)
            'Namespace WebManagement
            '   Class Webs

            Dim oXMLWebs As XmlNode
            Dim oWebMgr As WebMan.Webs = Nothing
            oXMLWebs = Nothing
            Try
                oWebMgr = New WebMan.Webs
                oWebMgr.Url = SharePointConnection.BuildServiceUrl(oWebCollectionMeta.Url, SharePointConnection.ManagementType.Web)
                oWebMgr.Credentials = Me.Credentials
                _serviceContext.ApplySoapAuthentication(oWebMgr, oWebCollectionMeta.Url)
                oXMLWebs = oWebMgr.GetWebCollection()
                ' When the reply is Nothing, no prepare or collect call happens, but OnEndCollect
                ' still runs from the Finally.
                If oXMLWebs IsNot Nothing Then
                    oWebCollectionMeta.OnPrepareCollect(oXMLWebs.ChildNodes.Count)
                    For Each oWebRoot As XmlNode In oXMLWebs
                        Try
                            ' An entry without the title or url attribute throws here; it is
                            ' logged with its XML and skipped. In that case the count given to
                            ' OnPrepareCollect is larger than the number of OnCollect calls. The
                            ' third argument is always empty.
                            oWebCollectionMeta.OnCollect(New WebCollectArgs(oWebRoot.Attributes(Res.TitleAttribute()).Value, oWebRoot.Attributes(Res.WebUrlAttribute()).Value, ""))
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.WebEntryFailed(), ex.Message, oWebRoot.OuterXml)
                        End Try
                    Next
                End If
            Catch ex As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.WebCollectionFailed(), ex.Message, ex.Detail.InnerText, oWebCollectionMeta.Url)
                Throw New SharePointException(Res.WebCollectionError(), ex)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.WebCollectionFailed(), ex.Message, oWebCollectionMeta.Url)
                Throw New SharePointException(Res.WebCollectionError(), ex)
            Finally
                If oWebMgr IsNot Nothing Then
                    oWebMgr.Dispose()
                    oWebMgr = Nothing
                End If
                ' OnEndCollect runs in Finally, so the collector is closed even when the service
                ' call fails and the exception propagates.
                oWebCollectionMeta.OnEndCollect()
            End Try
        End Sub

        ''' <summary>
        ''' Reads the web's list collection through Lists.GetListCollection and handles it in one of
        ''' three modes. With IsSearchAll and a FolderPath, the raw reply is written to that file
        ''' and nothing is reported. With IsSearchAll alone, each entry is passed whole as a
        ''' ListInfo. Otherwise, each entry is parsed into a ListCollectArgs with its location,
        ''' folder url and the child values of its full definition, which LoadList loads.
        ''' </summary>
        Friend Sub CollectLists(ByVal oWebCollectionMeta As IListCollector, ByVal IsSearchAll As Boolean, Optional ByVal FolderPath As String = "")

            'Namespace ListManagement
            '   Class Lists

            Dim oXMLList As XmlNode = Nothing

            Dim oListMgr As ListMan.Lists = Nothing
            ' These locals hold the values of the current entry and are reused across iterations.
            ' _sLocation and bHiddenList are reset for each entry, and sFolderUrl is reassigned on
            ' both of its paths.
            Dim _sLocation As String = String.Empty
            Dim _sListServerRelativeUrl As String = String.Empty
            Dim sFolderUrl As String = String.Empty
            Dim iBaseType As Integer
            Dim bHiddenList As Boolean
            Dim bHidden As Boolean
            Dim _EntityId As Long
            Dim sListTitle As String = String.Empty
            Dim sListGuid As String = String.Empty
            Dim _intbasetype As Integer
            Try
                oListMgr = New ListMan.Lists
                oListMgr.Url = SharePointConnection.BuildServiceUrl(oWebCollectionMeta.Url, SharePointConnection.ManagementType.List)
                oListMgr.Credentials = Me.Credentials
                _serviceContext.ApplySoapAuthentication(oListMgr, oWebCollectionMeta.Url)
                oXMLList = oListMgr.GetListCollection()

                ' process returned XML

                If IsSearchAll Then

                    If (Not String.IsNullOrEmpty(FolderPath)) Then
                        Dim xDocument As XmlTextWriter = Nothing
                        ' FolderPath is used as a file path; the writer creates or overwrites that
                        ' file as indented UTF-8 XML.
                        xDocument = New XmlTextWriter(FolderPath, System.Text.Encoding.UTF8)
                        Try
                            xDocument.Formatting = Formatting.Indented
                            ' WriteContentTo writes the reply node's children, not the node
                            ' itself.
                            oXMLList.WriteContentTo(xDocument)

                            If Not xDocument Is Nothing Then
                                xDocument.Flush()
                                xDocument.Close()
                                ' This Return skips OnPrepareCollect and OnEndCollect, so the
                                ' collector is not notified in file mode. Both Finally blocks
                                ' still run on the way out.
                                Return
                            End If
                        Finally
                            xDocument.Close()
                        End Try
                    Else
                        ' In this mode there is no cancellation check and no filtering; every
                        ' readable entry is reported.
                        oWebCollectionMeta.OnPrepareCollect(oXMLList.ChildNodes.Count)
                        For Each oListRoot As XmlNode In oXMLList
                            Try
                                ' An entry whose template attribute is missing or not numeric
                                ' throws here, and it is logged and skipped before it reaches the
                                ' collector.
                                _intbasetype = CInt(oListRoot.Attributes(Res.ServerTemplateAttribute()).Value)
                                oWebCollectionMeta.OnCollect(New ListInfo(CType(oListRoot, XmlElement)))

                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ListEntryFailed(), Res.ListEntryPrefix(), ex.Message)
                            End Try

                        Next

                        oWebCollectionMeta.OnEndCollect()
                    End If
                    Return
                End If
                ' Main mode: prepare with the total entry count, then parse and report the entries
                ' one at a time.
                oWebCollectionMeta.OnPrepareCollect(oXMLList.ChildNodes.Count)
                For Each oListRoot As XmlNode In oXMLList
                    Try
                        ' When the shared context reports IsCollectionBusy, the loop stops and the
                        ' stop is logged. The remaining entries are not reported, and OnEndCollect
                        ' still runs after the loop.
                        If _serviceContext.IsCollectionBusy Then
                            '-- Cancels the collection
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.CollectListsFailed(), Res.CollectionCancelled())
                            Exit For
                        End If

                        bHiddenList = False
                        _sLocation = String.Empty
                        ' Each attribute read here is required. A missing one gives a
                        ' NullReferenceException and a bad value gives a conversion error; the
                        ' per-entry Catch below handles both, so one bad entry does not end the
                        ' pass.
                        _intbasetype = CInt(oListRoot.Attributes(Res.ServerTemplateAttribute()).Value)
                        iBaseType = CInt(oListRoot.Attributes(Res.BaseTypeAttribute()).Value)
                        bHidden = CBool(oListRoot.Attributes(Res.HiddenAttribute()).Value)
                        sListTitle = oListRoot.Attributes(Res.TitleAttribute()).Value

                        sListGuid = oListRoot.Attributes(Res.IdAttribute()).Value
                        _sListServerRelativeUrl = oListRoot.Attributes(Res.ListUrlAttribute()).Value
                        _EntityId = Long.Parse(oListRoot.Attributes(Res.EntityIdAttribute()).Value)
                        ' A folder url supplied by the reply is used as it is; otherwise it is
                        ' derived from the list's server relative url.
                        If (oListRoot.Attributes(Res.FolderUrlAttribute()) IsNot Nothing) Then
                            sFolderUrl = oListRoot.Attributes(Res.FolderUrlAttribute()).Value
                            'CR 38850 - code added for server relative URL 
                        Else
                            ' The last path segment is dropped first. For base type 1, one more
                            ' segment is dropped when the remainder ends with the folder suffix
                            ' resource. If a separator is absent, LastIndexOf gives -1, Substring
                            ' throws, and the per-entry Catch takes over.
                            Dim tempLoc As String = _sListServerRelativeUrl.Substring(0, _sListServerRelativeUrl.LastIndexOf(Res.PathSeparator(), StringComparison.InvariantCultureIgnoreCase)).Trim
                            If (iBaseType = 1 AndAlso tempLoc.EndsWith(Res.FolderSuffix())) Then
                                tempLoc = tempLoc.Substring(0, tempLoc.LastIndexOf(Res.PathSeparator(), StringComparison.InvariantCultureIgnoreCase)).Trim
                            End If
                            ' For base type 1 the folder url drops one further segment: for
                            ' segments a, b, c with no suffix match, tempLoc is a and b joined,
                            ' and the folder url is a.
                            If iBaseType = 1 Then
                                sFolderUrl = tempLoc.Substring(0, tempLoc.LastIndexOf(Res.PathSeparator(), StringComparison.InvariantCultureIgnoreCase)).Trim

                            Else
                                ' For other base types the folder url is the text before the last
                                ' occurrence of the list folder marker resource.
                                sFolderUrl = tempLoc.Substring(0, tempLoc.LastIndexOf(Res.ListFolderMarker(), StringComparison.InvariantCultureIgnoreCase)).Trim

                            End If
                            ' An empty result means the folder is the root, so it becomes the
                            ' separator alone.
                            If sFolderUrl = String.Empty Then
                                sFolderUrl = Res.PathSeparator()
                            End If

                        End If


                        ' In libraries-only mode, every entry whose base type is not 1 is skipped
                        ' without being reported.
                        If oWebCollectionMeta.CollectLibrariesOnly Then
                            If iBaseType <> 1 Then Continue For
                            Try
                                ' With no server relative url, the location comes from the
                                ' Location attribute of the definition loaded into the shared
                                ' _cachedElement field. A load failure sets that field to Nothing
                                ' and logs both the outer and the inner message.
                                If (String.IsNullOrEmpty(_sListServerRelativeUrl)) Then
                                    Try
                                        _cachedElement = LoadList(oWebCollectionMeta.Url, New Guid(oListRoot.Attributes(Res.IdAttribute()).Value), CStr(False), False)

                                        If Not _cachedElement Is Nothing Then
                                            _sLocation = _cachedElement.Attributes.ItemOf(Res.LocationAttribute()).Value
                                        End If
                                    Catch ex As Exception
                                        _cachedElement = Nothing
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ParentListLocationFailed(), ex.Message)
                                        If (ex.InnerException IsNot Nothing) Then
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ParentListLocationInnerFailed(), ex.InnerException.Message)
                                        End If
                                    End Try

                                Else
                                    ' The location is the server relative url without its last
                                    ' segment, and without one more segment when what remains ends
                                    ' with the folder suffix resource.
                                    _sLocation = _sListServerRelativeUrl.Substring(0, _sListServerRelativeUrl.LastIndexOf(Res.PathSeparator(), StringComparison.InvariantCultureIgnoreCase)).Trim
                                    If _sLocation.EndsWith(Res.FolderSuffix()) Then
                                        _sLocation = _sLocation.Substring(0, _sLocation.LastIndexOf(Res.PathSeparator(), StringComparison.InvariantCultureIgnoreCase)).Trim
                                    End If
                                    ' Entries with server template 101 are flagged through
                                    ' bHiddenList; the Hidden attribute read above plays no part
                                    ' in this flag.
                                    If _intbasetype = 101 Then
                                        bHiddenList = True
                                    End If
                                End If
                            Catch ex As Exception
                                ' A location failure is only logged. The entry is still reported
                                ' with whatever location had been reached, possibly empty.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ListLocationFailed(), Res.ListLocationPrefix(), ex.Message, oListRoot.OuterXml)
                            End Try

                            ' The full definition is loaded by guid and title for its child
                            ' values. A failure here or in CollectChildValues falls to the
                            ' per-entry Catch, and the list is not reported.
                            Dim _sList As XmlElement = LoadList(oWebCollectionMeta.Url, New Guid(sListGuid), sListTitle, False)
                            oWebCollectionMeta.OnCollect(New ListCollectArgs(sListTitle, sListGuid, "", _sLocation, sFolderUrl, bHiddenList, _intbasetype, iBaseType, CollectChildValues(_sList), _EntityId))
                            Continue For
                        Else
                            Try
                                _sLocation = _sListServerRelativeUrl.Substring(0, _sListServerRelativeUrl.LastIndexOf(Res.PathSeparator(), StringComparison.InvariantCultureIgnoreCase)).Trim
                                ' Same location rule as the libraries-only branch, with the folder
                                ' suffix trim limited to base type 1.
                                If (iBaseType = 1 AndAlso _sLocation.EndsWith(Res.FolderSuffix())) Then
                                    _sLocation = _sLocation.Substring(0, _sLocation.LastIndexOf(Res.PathSeparator(), StringComparison.InvariantCultureIgnoreCase)).Trim
                                End If
                                If _intbasetype = 101 Then
                                    bHiddenList = True
                                End If
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ListLocationFailed(), Res.ListLocationPrefix(), ex.Message, oListRoot.OuterXml)
                            End Try
                            Dim _sList As XmlElement = LoadList(oWebCollectionMeta.Url, New Guid(sListGuid), sListTitle, False)
                            oWebCollectionMeta.OnCollect(New ListCollectArgs(sListTitle, sListGuid, "", _sLocation, sFolderUrl, bHiddenList, _intbasetype, iBaseType, CollectChildValues(_sList), _EntityId))
                        End If

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.CollectListsFailed(), Res.ListProcessPrefix(), ex.Message, oListRoot.OuterXml)
                    End Try
                Next
                ' Reached after the loop, including after a cancellation. If the service call
                ' itself throws, OnEndCollect is not called here, unlike in CollectWebs.
                oWebCollectionMeta.OnEndCollect()
            Catch ex As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.CollectListsFailed(), ex.Message, ex.Detail.InnerText)
                ' SOAP faults become a SharePointException. Other errors are rethrown as a plain
                ' Exception with the same message, and the original exception is kept as the inner
                ' exception.
                Throw New SharePointException(Res.ListCollectionError(), ex)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.CollectListsFailed(), ex.Message)
                Throw New Exception(Res.ListCollectionError(), ex)
            Finally
                ' The proxy is disposed in every mode, including after the early Returns of the
                ' search-all paths.
                If (oListMgr IsNot Nothing) Then
                    oListMgr.Dispose()
                    oListMgr = Nothing
                End If
            End Try

        End Sub

    End Class
End Namespace
