' Reads one list definition from a cached XML fragment, loads and caches site columns and
' subsites, looks up content types, checks and activates features, enables browser form templates,
' associates workflow markup and resolves URLs for a SharePoint web. Two remote paths run side by
' side: SOAP proxies (Webs, FormsServices, WebPartPages), which are built per call and configured
' through BuildServiceUrl, Credentials and ApplySoapAuthentication, and the ModernCollector or a
' ClientContext. Which path runs is chosen by Version.Level or Connection.SharePointVersion. Most
' methods log failures through ErrorLog and return Nothing, False or an error string instead of
' throwing. Columns, child webs and the resolved URL are held in fields such as _groupCache,
' _childWebs and _description2, which are filled on demand.
Imports System.IO
Imports System.Xml
Imports System.Globalization
Imports System.Web.Services.Protocols
Imports App.SharePointSync
Imports SearchQueries
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.Windows.Application.Logging
Imports MessageStrings = SiteManagement.Resources2.MessageStrings

Namespace SiteManagement

    Partial Public Class SharePointWeb
        Implements IDisposable
        Implements IRemoteObject
        Implements ICopyable(Of SharePointWeb, XWebCreate, XWebUpdate)

        ''' <summary>
        ''' Opens CacheFolder as an XML fragment and processes only the first element whose name is
        ''' not the XmlHeader string. It derives a list URL and builds a ListDefinition from either
        ''' the cached element or the live list schema. It returns Nothing when no such element
        ''' exists or when the outer Try catches a failure.
        ''' </summary>
        Public Function ReadSourceElement() As ListDefinition
            Dim iLists As ListDefinition = Nothing
            Dim iReader As XmlReader
            Dim rdrSettings As XmlReaderSettings = New XmlReaderSettings()
            iReader = Nothing

            Try
                ' Fragment conformance lets the cache file hold several top-level elements or text
                ' without a single document root.
                rdrSettings.ConformanceLevel = ConformanceLevel.Fragment

                iReader = XmlReader.Create(CacheFolder, rdrSettings)

                iReader.MoveToElement()

                While iReader.Read()
                    ' The element-name comparison ignores case, so a header element is skipped
                    ' whatever its casing; the loop ends at the Exit While after the first other
                    ' element.
                    If iReader.NodeType = XmlNodeType.Element AndAlso Not [String].Equals(MessageStrings.XmlHeader(), iReader.Name, StringComparison.InvariantCultureIgnoreCase) Then

                        Dim strListDefaultViewURL As String = iReader.GetAttribute(MessageStrings.ListDefaultViewUrlAttribute())
                        Dim strListBaseType As String = iReader.GetAttribute(MessageStrings.BaseTypeAttribute())
                        Dim strListFullURL As String = String.Empty
                        Dim strListURL As String = String.Empty
                        ' When the element carries a default view URL, the list URL is cut down
                        ' from it. Otherwise the list is fetched by its Id attribute through the
                        ' legacy collector and that list's default view URL is taken.
                        If Not String.IsNullOrEmpty(strListDefaultViewURL) Then
                            Try
                                ' When the view URL ends with the default view page, everything
                                ' from the last Slash onward is cut, so a/b/page becomes a/b. If
                                ' no Slash is present, LastIndexOf gives -1, Substring throws, the
                                ' error is logged and strListURL stays empty.
                                If strListDefaultViewURL.EndsWith(MessageStrings.ListDefaultViewAspx(), StringComparison.InvariantCultureIgnoreCase) Then
                                    strListURL = strListDefaultViewURL.Substring(0, strListDefaultViewURL.LastIndexOf(MessageStrings.Slash(), StringComparison.InvariantCultureIgnoreCase)).Trim()
                                Else
                                    strListURL = strListDefaultViewURL
                                End If
                                ' This suffix check uses the plain EndsWith overload, which is
                                ' case-sensitive, unlike the ignore-case check above. On a match,
                                ' the last segment is cut in the same way.
                                If strListURL.EndsWith(MessageStrings.FreshFormsPage()) Then
                                    strListURL = strListURL.Substring(0, strListURL.LastIndexOf(MessageStrings.Slash(), StringComparison.InvariantCultureIgnoreCase)).Trim()
                                End If

                                ' If SiteUrl ends with the base type text (ignoring case), that
                                ' trailing text is removed before the list URL is appended. For
                                ' example, SiteUrl host/site/X with base type X and list URL L
                                ' gives host/site/L. Otherwise SiteUrl and the list URL are joined
                                ' directly.
                                If SiteUrl.EndsWith(strListBaseType, True, CultureInfo.InvariantCulture) Then
                                    strListFullURL = [String].Concat(SiteUrl.Remove(SiteUrl.LastIndexOf(strListBaseType, StringComparison.InvariantCultureIgnoreCase)), strListURL)
                                Else
                                    strListFullURL = [String].Concat(SiteUrl, strListURL)
                                End If
                            Catch objException As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorConvertingListId(), objException.Message)
                            End Try
                        Else
                            Dim listElement As XmlElement
                            Try
                                ' A missing or malformed Id attribute makes the Guid constructor
                                ' throw. The inner Catch logs that error and any inner exception,
                                ' and the method continues with an empty list URL.
                                listElement = _managementClient.LegacyCollector.LoadList(SiteUrl, New Guid(iReader.GetAttribute(MessageStrings.IdAttribute())), CStr(False), False)
                                If listElement IsNot Nothing Then
                                    ' If LoadList returns Nothing, strListURL stays empty, and the
                                    ' full URL is built from SiteUrl alone.
                                    strListURL = listElement.Attributes(MessageStrings.DefaultViewUrlAttribute()).Value
                                End If
                                If SiteUrl.EndsWith(strListBaseType, True, CultureInfo.InvariantCulture) Then
                                    strListFullURL = [String].Concat(SiteUrl.Remove(SiteUrl.LastIndexOf(strListBaseType, StringComparison.InvariantCultureIgnoreCase)), strListURL)
                                Else
                                    strListFullURL = [String].Concat(SiteUrl, strListURL)
                                End If
                            Catch objException As Exception
                                listElement = Nothing
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ListClassName(), MessageStrings.ErrorMessage(), objException.Message)
                                If objException.InnerException IsNot Nothing Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ListClassName(), MessageStrings.InnerExceptionMessage(), objException.InnerException.Message)
                                End If
                            End Try
                        End If

                        ' ReadOuterXml returns the current element with all its children and moves
                        ' the reader past it. The loop therefore exits right after this element
                        ' instead of reading on.
                        Dim objListXmlDoc As XmlDocument = New XmlDocument()
                        objListXmlDoc.LoadXml(iReader.ReadOuterXml())
                        Dim listXmlElement As XmlElement = objListXmlDoc.DocumentElement
                        ' At version 1 or below, the cached element itself feeds the
                        ' ListDefinition. At later versions only its Id attribute is used: the
                        ' live list is found by that Id and its SchemaXml is parsed instead. A
                        ' Nothing result from FindList would throw on SchemaXml and end in the
                        ' outer Catch.
                        If Connection.SharePointVersion <= 1 Then
                            iLists = New ListDefinition(CType(listXmlElement, XmlElement), Me)
                        Else
                            Dim objList As Microsoft.SharePoint.Client.List = Connection.ModernCollector.FindList(Me, listXmlElement.Attributes(MessageStrings.IdAttribute()).Value)
                            Dim objListXmlDocOnline As XmlDocument = New XmlDocument()
                            objListXmlDocOnline.LoadXml(objList.SchemaXml)
                            Dim listXmlElementOnline As XmlElement = objListXmlDocOnline.DocumentElement
                            iLists = New ListDefinition(listXmlElementOnline, Me)
                        End If

                        ' The definition takes the current AppendType, so that property must be
                        ' set before this method is called.
                        iLists.FillInAppendMode = AppendType

                        Exit While

                    End If
                End While

            Catch objException As Exception

                ' Failures to open, read or parse the cache, and failures in the list lookup, land
                ' here and are logged. The method then returns whatever iLists holds, normally
                ' Nothing.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorReadingSource(), objException.Message)

            Finally

                ' If XmlReader.Create threw, iReader is still Nothing, hence this check before
                ' Close.
                If iReader IsNot Nothing Then
                    iReader.Close()
                End If

            End Try

            Return iLists

        End Function

        ''' <summary>
        ''' Columns are fetched and passed to LoadLookups only while _groupCache is Nothing. Unlike
        ''' Refresh, this getter does not catch exceptions, so fetch errors reach the caller.
        ''' </summary>
        Public ReadOnly Property Properties() As FieldCollection2
            Get
                If _groupCache Is Nothing Then
                    Dim adminElement As XmlElement
                    ' Version level 2 and above reads columns through the ModernCollector; lower
                    ' levels use the legacy GetColumns call for SiteUrl. Refresh makes the same
                    ' choice.
                    If Version.Level >= 2 Then
                        adminElement = CType(Connection.ModernCollector.LoadColumns(Me), XmlElement)
                    Else
                        adminElement = Connection.LegacyCollector.GetColumns(SiteUrl)
                    End If
                    LoadLookups(adminElement)
                End If

                Return _groupCache
            End Get
        End Property

        ''' <summary>
        ''' Refetches columns and reruns LoadLookups whether or not _groupCache is already filled.
        ''' Any failure is logged and swallowed, and if the fetch itself fails, LoadLookups is not
        ''' called.
        ''' </summary>
        Public Sub Refresh()
            Try
                Dim adminElement As XmlElement

                If Version.Level >= 2 Then
                    adminElement = CType(Connection.ModernCollector.LoadColumns(Me), XmlElement)
                Else
                    adminElement = Connection.LegacyCollector.GetColumns(SiteUrl)
                End If

                LoadLookups(adminElement)

            Catch ex As Exception

                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorRefreshingProperties(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Role definitions are read only through the ModernCollector, with no version check.
        ''' </summary>
        Public Function GetRoleDefinition(ByVal roleName As String) As RoleDefinitionItem
            Dim roleItem As RoleDefinitionItem = Nothing
            ' Any failure, including construction of the item, is logged, and the caller gets
            ' Nothing.
            Try
                Dim roleDefinition As Microsoft.SharePoint.Client.RoleDefinition = Connection.ModernCollector.GetRoleDefinition(Me, roleName)
                Dim newItem As RoleDefinitionItem = New RoleDefinitionItem(Me, roleDefinition)
                roleItem = newItem
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorMessage(), ex.Message)
            End Try
            Return roleItem
        End Function

        ''' <summary>
        ''' LoadSubsites is called on every access before _childWebs is returned.
        ''' </summary>
        Public ReadOnly Property WebInfo() As RoleDefinitionCollection2
            Get
                LoadSubsites()
                Return _childWebs
            End Get
        End Property

        Public Sub ClearCachedState()
            Try
                ' Clearing _childWebs before LoadSubsites forces the subsite list to be rebuilt
                ' instead of reused.
                _childWebs = Nothing
                LoadSubsites()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorClearingCachedState(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Version level 2 and above searches through the client object model; any lower level uses
        ''' the SOAP search by name below.
        ''' </summary>
        Public Function GetContentType(ByVal strContentTypeName As String) As ContentTypeInfo
            If Version.Level >= 2 Then
                Return FindContentTypeByClient(strContentTypeName)
            End If
            Return FindContentType(strContentTypeName)
        End Function

        ''' <summary>
        ''' Lists every content type of the web over SOAP and matches the requested name, ignoring
        ''' case. It fetches the full definition of the first match and wraps that definition,
        ''' together with the collection XML gathered so far, in a ContentTypeInfo. The result is
        ''' Nothing when nothing matches, when Version.Level is below 1, or when the listing fails.
        ''' </summary>
        Private Function FindContentType(ByVal strContentTypeName As String) As ContentTypeInfo
            Dim objContentType As ContentTypeInfo = Nothing
            Dim objWebContentTypeCollection As XmlElement
            Dim objContentTypeCollectionXML As XElement
            Dim strOldCTID As String
            Dim objWebs As Pelvera.SharePoint.Remoting.WebManagement.Webs
            Dim strContentypeID As String
            Dim strContentTypeId As String
            Dim objContentTypeXmlElement As XmlElement

            ' XNamespace.Get("") is the empty namespace, so the collection element is an
            ' unqualified ContentTypesElement name.
            Dim objCamlBuilder As XNamespace = XNamespace.Get("")
            Dim objCamlElement As XName = objCamlBuilder.GetName(MessageStrings.ContentTypesElement())
            objWebs = Nothing
            objContentTypeCollectionXML = New XElement(objCamlElement)
            objContentTypeCollectionXML.Add("")
            strOldCTID = ""
            Try

                If Version.Level >= 1 Then
                    objWebs = New Pelvera.SharePoint.Remoting.WebManagement.Webs()
                    objWebs.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.Web)
                    objWebs.Credentials = Connection.Credentials
                    Connection.ApplySoapAuthentication(objWebs, SiteUrl)

                    objWebContentTypeCollection = CType(objWebs.GetContentTypes(), XmlElement)

                    For Each ctypeElement As XmlElement In objWebContentTypeCollection
                        ' strContentTypeId holds the Name attribute and strContentypeID holds the
                        ' ID attribute; the comparison below uses the name.
                        strContentTypeId = ctypeElement.Attributes(MessageStrings.NameAttribute()).Value
                        strContentypeID = ctypeElement.Attributes(MessageStrings.IdAttribute()).Value
                        ' On a match, Exit For stops the walk, so later content types are never
                        ' added to the collection. If fetching the matching type fails, the error
                        ' is logged, the loop goes on and this element is added like any other.
                        If [String].Equals(strContentTypeId, strContentTypeName, StringComparison.InvariantCultureIgnoreCase) Then
                            Try
                                objContentTypeXmlElement = CType(objWebs.GetContentType(strContentypeID), XmlElement)
                                objContentType = New ContentTypeInfo(strContentTypeName, strContentypeID, objContentTypeXmlElement, objContentTypeCollectionXML, Me)
                                Exit For
                            Catch objException As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorGettingRefreshedContentType(), objException.Message)

                            End Try
                        End If
                        ' strOldCTID records the first ID seen since the last reset. An element
                        ' whose ID is at least that long is appended, as its OuterXml string,
                        ' which XElement.Add stores as a text node. A shorter ID resets the
                        ' collection without appending that element. For example, IDs of lengths
                        ' 4, 6 and 2 append the first two and then reset, and the next element
                        ' sets a new baseline.
                        If [String].IsNullOrEmpty(strOldCTID) Then
                            strOldCTID = strContentypeID
                        End If

                        If strContentypeID.Length >= strOldCTID.Length Then
                            objContentTypeCollectionXML.Add(ctypeElement.OuterXml)
                        Else
                            objContentTypeCollectionXML = New XElement(objCamlElement)
                            objContentTypeCollectionXML.Add("")
                            strOldCTID = [String].Empty
                        End If
                    Next
                End If

            Catch objException As Exception

                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorGettingContentTypes(), objException.Message)

            Finally
                ' The Webs proxy is disposed on every path, including the early Exit For and any
                ' failure.
                If objWebs IsNot Nothing Then
                    objWebs.Dispose()
                    objWebs = Nothing
                End If

            End Try

            Return objContentType
        End Function

        ''' <summary>
        ''' Hands each content type of the web, fully fetched and wrapped in a ContentTypeInfo tied
        ''' to RootWeb, to the handler's OnCreateUnavailable. A failed fetch or handler call for one
        ''' type is logged and the loop moves on to the next type. This overload always returns
        ''' Nothing.
        ''' </summary>
        Private Function FindContentType(ByVal objUnavailableHandler As IContentTypeUnavailableHandler) As Object
            Dim objWebContentTypeCollection As XmlElement
            Dim objContentTypeCollectionXML As XElement
            Dim strOldCTID As String
            Dim objWebs As Pelvera.SharePoint.Remoting.WebManagement.Webs
            Dim strContentypeID As String
            Dim strContentTypeId As String
            Dim objContentTypeXmlElement As XmlElement

            Dim objCamlBuilder As XNamespace = XNamespace.Get("")
            Dim objCamlElement As XName = objCamlBuilder.GetName(MessageStrings.ContentTypesElement())
            objWebs = Nothing
            objContentTypeCollectionXML = New XElement(objCamlElement)
            objContentTypeCollectionXML.Add("")
            strOldCTID = ""
            Try

                If Version.Level >= 1 Then
                    objWebs = New Pelvera.SharePoint.Remoting.WebManagement.Webs()
                    objWebs.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.Web)
                    objWebs.Credentials = Connection.Credentials
                    Connection.ApplySoapAuthentication(objWebs, SiteUrl)

                    objWebContentTypeCollection = CType(objWebs.GetContentTypes(), XmlElement)

                    For Each ctypeElement As XmlElement In objWebContentTypeCollection
                        strContentTypeId = ctypeElement.Attributes(MessageStrings.NameAttribute()).Value
                        strContentypeID = ctypeElement.Attributes(MessageStrings.IdAttribute()).Value
                        Try
                            objContentTypeXmlElement = CType(objWebs.GetContentType(strContentypeID), XmlElement)
                            Call objUnavailableHandler.OnCreateUnavailable(New ContentTypeInfo(strContentTypeId, strContentypeID, objContentTypeXmlElement, RootWeb))

                        Catch objException As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorGettingRefreshedContentType(), objException.Message)

                        End Try
                        If [String].IsNullOrEmpty(strOldCTID) Then
                            strOldCTID = strContentypeID
                        End If

                        ' The collection XML is gathered with the same length-based reset rule as
                        ' the lookup by name.
                        If strContentypeID.Length >= strOldCTID.Length Then
                            objContentTypeCollectionXML.Add(ctypeElement.OuterXml)
                        Else
                            objContentTypeCollectionXML = New XElement(objCamlElement)
                            objContentTypeCollectionXML.Add("")
                            strOldCTID = [String].Empty
                        End If
                    Next
                End If

            Catch objException As Exception

                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorGettingContentTypes(), objException.Message)

            Finally
                If objWebs IsNot Nothing Then
                    objWebs.Dispose()
                    objWebs = Nothing
                End If
            End Try

            Return Nothing
        End Function

        Public ReadOnly Property Owner() As SubArea
            Get
                Return _fieldSettings
            End Get
        End Property

        ''' <summary>
        ''' Checks the CanAccessFeature feature at ResolvedUrl, which may trigger URL resolution
        ''' first; exceptions from the check are not caught here.
        ''' </summary>
        Public Function CanAccess() As Boolean
            Dim featureName As String
            featureName = MessageStrings.CanAccessFeature()
            Return Connection.LegacyCollector.IsFeatureActivated(ResolvedUrl, featureName)
        End Function

        Public ReadOnly Property IsReadOnly() As Boolean
            Get
                Return _isConnected
            End Get
        End Property

        ''' <summary>
        ''' Both URL helpers delegate to the request client with SiteUrl as the base.
        ''' </summary>
        Public Function GetServerRelativeUrl() As String
            Return Connection.RequestClient.GetServerRelativeUrl(SiteUrl)
        End Function

        Public Function GetRelativeUrl(ByVal url As String) As String
            Return Connection.RequestClient.GetRelativeUrl(SiteUrl, url)
        End Function

        ''' <summary>
        ''' The upload goes through the ModernCollector to this web at strTargetListUrl. True is
        ''' returned whenever that call returns, and its exceptions reach the caller.
        ''' </summary>
        Public Function UploadFile(ByVal target As SharePointWeb, ByVal strTargetListUrl As String, ByVal objStream As Stream) As Boolean
            Dim sourceFieldsFileName As String = [String].Concat(target.SiteUrl.Trim().TrimEnd("/"c), MessageStrings.Slash(), strTargetListUrl)
            Dim destinationFieldsFileName As String = [String].Concat(SiteUrl.Trim().TrimEnd("/"c), MessageStrings.Slash(), strTargetListUrl)
            Connection.ModernCollector.UploadFile(Me, strTargetListUrl, objStream)

            Return True
        End Function

        ''' <summary>
        ''' Works against strSiteUrl, not this web's SiteUrl. The result is True when the
        ''' activated-features string contains the name as an ordinal, case-sensitive substring, so
        ''' a name found inside a longer entry also counts. Any failure is logged and gives False.
        ''' </summary>
        Public Function IsFeatureActivated(ByVal strActivatedFeatureName As String, ByVal strSiteUrl As String) As Boolean
            Dim featureActivated As Boolean = False
            Dim objWebs As Pelvera.SharePoint.Remoting.WebManagement.Webs = New Pelvera.SharePoint.Remoting.WebManagement.Webs()
            objWebs.Url = SharePointConnection.BuildServiceUrl(strSiteUrl, SharePointConnection.ManagementType.Web)
            objWebs.Credentials = Connection.Credentials
            Connection.ApplySoapAuthentication(objWebs, strSiteUrl)
            Try
                Dim activatedFeatures As String = objWebs.GetActivatedFeatures()
                If (activatedFeatures.Contains(strActivatedFeatureName)) Then
                    featureActivated = True
                End If
            Catch ex As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorIsFeatureActivatedSoap(), strActivatedFeatureName, ex.Detail.InnerText)
            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorIsFeatureActivated(), strActivatedFeatureName, exp.Message)
            Finally
                objWebs.Dispose()
            End Try
            Return featureActivated
        End Function

        ''' <summary>
        ''' The first ExecuteQuery loads the site-level feature collection; Add is only sent to the
        ''' server by the second ExecuteQuery. On failure, the message goes to strErrorMessage and
        ''' False is returned. On success, strErrorMessage is left unchanged.
        ''' </summary>
        Public Function ActivateSiteFeature(ByVal featureId As System.Guid, ByVal force As Boolean, ByRef strErrorMessage As String) As Boolean
            Try
                Using csomcontext As Microsoft.SharePoint.Client.ClientContext = _managementClient.GetClientContext(SiteUrl)
                    Dim spSiteFeatureCollection As Microsoft.SharePoint.Client.FeatureCollection = csomcontext.Site.Features
                    csomcontext.Load(spSiteFeatureCollection)
                    csomcontext.ExecuteQuery()
                    spSiteFeatureCollection.Add(featureId, force, Microsoft.SharePoint.Client.FeatureDefinitionScope.None)
                    csomcontext.ExecuteQuery()
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorActivatingSiteFeature(), featureId.ToString(), ex.Message)
                strErrorMessage = ex.Message
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Same pattern as the site-level method, but on the web's feature collection.
        ''' </summary>
        Public Function ActivateWebFeature(ByVal featureId As Guid, ByVal force As Boolean, ByRef strErrorMessage As String) As Boolean
            Try
                Using csomContext As Microsoft.SharePoint.Client.ClientContext = _managementClient.GetClientContext(SiteUrl)
                    Dim objWebFeatureCollection As Microsoft.SharePoint.Client.FeatureCollection = csomContext.Web.Features
                    csomContext.Load(objWebFeatureCollection)
                    csomContext.ExecuteQuery()
                    objWebFeatureCollection.Add(featureId, force, Microsoft.SharePoint.Client.FeatureDefinitionScope.None)
                    csomContext.ExecuteQuery()
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorActivatingWebFeature(), featureId.ToString(), ex.Message)
                strErrorMessage = ex.Message
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Queues the global publishing feature on the site and the web publishing feature on the
        ''' web, both forced and farm-scoped. Each is committed by its own ExecuteQuery in a
        ''' separate Try, so a failure at site level does not stop the web-level attempt. Errors
        ''' from getting the context itself are not caught.
        ''' </summary>
        Public Sub ActivateDefaultFeatures()
            Dim context As Microsoft.SharePoint.Client.ClientContext = Connection.GetClientContext(SiteUrl)
            Dim objSPSite As Microsoft.SharePoint.Client.Site = context.Site
            Dim objSPWeb As Microsoft.SharePoint.Client.Web = context.Web
            Try
                Dim objSPSiteFeatureCollection As Microsoft.SharePoint.Client.FeatureCollection = objSPSite.Features
                Dim globalPublishingFeatureId As Guid = New Guid(MessageStrings.GlobalPublishingFeatureId())
                objSPSiteFeatureCollection.Add(globalPublishingFeatureId, True, Microsoft.SharePoint.Client.FeatureDefinitionScope.Farm)
                context.Load(objSPSite)
                context.ExecuteQuery()
            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorActivatingFeature(), MessageStrings.GlobalPublishingFeatureId(), exp.Message)
            End Try

            Try
                Dim webPublishingFeatureFeatureId As Microsoft.SharePoint.Client.FeatureCollection = objSPWeb.Features
                Dim publishingFeature As Guid = New Guid(MessageStrings.WebPublishingFeatureId())
                webPublishingFeatureFeatureId.Add(publishingFeature, True, Microsoft.SharePoint.Client.FeatureDefinitionScope.Farm)
                context.Load(objSPWeb)
                context.ExecuteQuery()

            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorActivatingFeature(), MessageStrings.WebPublishingFeatureId(), exp.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds both feature lists from scratch, so after a failure they are empty rather than
        ''' stale. The service string is split on a tab: the first part holds core features and the
        ''' optional second part holds publishing features, each comma-separated. Empty entries and
        ''' duplicates are skipped. The core walk stops at the first entry that starts with
        ''' PublishingFeaturePrefix, and every later core entry is ignored. For example, a,b,,a then
        ''' a tab then c,d gives [a,b] and [c,d].
        ''' </summary>
        Private Sub LoadActivatedFeatures()
            _activatedFeatures = New List(Of String)()
            _extraFeatures = New List(Of String)()
            Dim objWebs As Pelvera.SharePoint.Remoting.WebManagement.Webs = New Pelvera.SharePoint.Remoting.WebManagement.Webs()
            objWebs.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.Web)
            objWebs.Credentials = Connection.Credentials
            Connection.ApplySoapAuthentication(objWebs, SiteUrl)
            Try

                Dim activatedFeatures As String = objWebs.GetActivatedFeatures()
                Dim portion() As String = activatedFeatures.Split(CType(vbTab, Char))
                Dim coreSharePoint As String = portion(0)
                Dim publishingFeatures As String = ""
                If portion.Length > 1 Then
                    publishingFeatures = portion(1)
                End If

                For Each coreFeature As String In coreSharePoint.Split(","c)
                    If (Not _activatedFeatures.Contains(coreFeature) AndAlso Not String.IsNullOrEmpty(coreFeature)) Then
                        If (coreFeature.StartsWith(MessageStrings.PublishingFeaturePrefix())) Then
                            Exit For
                        End If
                        _activatedFeatures.Add(coreFeature)
                    End If
                Next

                For Each publishingFeature As String In publishingFeatures.Split(","c)
                    If (Not _extraFeatures.Contains(publishingFeature) AndAlso Not String.IsNullOrEmpty(publishingFeature)) Then
                        _extraFeatures.Add(publishingFeature)
                    End If
                Next
            Catch ex As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorLoadingFeaturesSoap(), SiteUrl, ex.Detail.InnerText)
            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorLoadingFeatures(), SiteUrl, exp.Message)
            Finally
                objWebs.Dispose()
            End Try

        End Sub

        ''' <summary>
        ''' Failures from the forms service are logged and not rethrown, so callers get no signal
        ''' that the template was not enabled.
        ''' </summary>
        Public Sub EnableBrowserFormTemplate(ByVal targetLibraryName As String)
            Dim formsService As Pelvera.SharePoint.Remoting.FormServiceManagement.FormsServicesWebService

            Try
                formsService = New Pelvera.SharePoint.Remoting.FormServiceManagement.FormsServicesWebService()
                formsService.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.FormsService)
                formsService.Credentials = Connection.Credentials
                Connection.ApplySoapAuthentication(formsService, SiteUrl)
                formsService.BrowserEnableUserFormTemplate(targetLibraryName)

            Catch ex As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorEnablingBrowserFormTemplateSoap(), targetLibraryName, ex.Detail.InnerText)
            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorEnablingBrowserFormTemplate(), targetLibraryName, exp.Message)
            End Try
        End Sub

        ''' <summary>
        ''' _defaultDomain is updated only when the remote rename reports success; on False, the
        ''' local state is left as it was.
        ''' </summary>
        Public Function TryRename(ByVal newName As String, ByVal oldName As String) As Boolean
            If Connection.ModernCollector.TryRename(Me, newName, oldName) Then
                _defaultDomain = newName
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Calls two SOAP steps in order. The first validates the markup and creates its support
        ''' objects; its returned message is only logged. The second associates the markup file
        ''' under the display name with WorkflowNamePrefix added. Returns the association's message,
        ''' or the SOAP fault detail. For any other exception, it returns the value already held,
        ''' which is empty unless the association call had returned.
        ''' </summary>
        Public Function AssociateWorkflow(ByVal declarativeCode As String, ByVal configuration As String, ByVal conditionCode As String, ByVal markupFilePath As String, ByVal workflowDisplayName As String) As String
            Dim errorMessage As String = String.Empty
            Dim workflowAssociationErrorMessage As String
            Dim objWebPartPagesProxy As Pelvera.SharePoint.Remoting.WebPartPagesManagement.WebPartPagesWebService
            Try
                objWebPartPagesProxy = New Pelvera.SharePoint.Remoting.WebPartPagesManagement.WebPartPagesWebService()
                objWebPartPagesProxy.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.WebPart)
                objWebPartPagesProxy.Credentials = Connection.Credentials
                Connection.ApplySoapAuthentication(objWebPartPagesProxy, SiteUrl)
                ' When the path starts with MessageStrings.Slash(), exactly one leading character
                ' is dropped before the path is sent.
                If markupFilePath.StartsWith(MessageStrings.Slash()) Then
                    markupFilePath = markupFilePath.Substring(1)
                End If
                workflowAssociationErrorMessage = objWebPartPagesProxy.ValidateWorkflowMarkupAndCreateSupportObjects(declarativeCode, conditionCode, configuration, MessageStrings.WorkflowLcid())
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.WorkflowValidationMessage(), workflowAssociationErrorMessage)
                errorMessage = objWebPartPagesProxy.AssociateWorkflowMarkup(markupFilePath, [String].Concat(MessageStrings.WorkflowNamePrefix(), workflowDisplayName))
                If Not String.IsNullOrEmpty(errorMessage) Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorAssociatingWorkflow(), errorMessage)
                End If
            Catch ex As SoapException
                errorMessage = ex.Detail.InnerText
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorImportingWorkflowSoap(), markupFilePath, ex.Detail.InnerText)
            Catch objException As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ClassName(), MessageStrings.ErrorImportingWorkflow(), markupFilePath, objException.Message)
            End Try
            Return errorMessage
        End Function

        ''' <summary>
        ''' The resolved URL is cached in _description2. A null or whitespace result is not kept, so
        ''' the next access tries to resolve again.
        ''' </summary>
        Public ReadOnly Property ResolvedUrl() As String
            Get
                If String.IsNullOrWhiteSpace(_description2) Then
                    _description2 = SiteUrlResolver.GetSiteUrl(SiteUrl, Connection)
                End If
                Return _description2
            End Get
        End Property

        ''' <summary>
        ''' EnsureSearchService runs on every read before _connectionInfo is returned.
        ''' </summary>
        Public ReadOnly Property Configuration() As SearchServiceClient
            Get
                EnsureSearchService()
                Return _connectionInfo
            End Get
        End Property

        ''' <summary>
        ''' Read by ReadSourceElement and copied onto each ListDefinition it builds.
        ''' </summary>
        Public Property AppendType() As FillInFieldAppendType
            Get
                Return _appendType
            End Get
            Set(ByVal value As FillInFieldAppendType)
                _appendType = value
            End Set
        End Property

        ''' <summary>
        ''' Keyed on Connection.SharePointVersion, not Version.Level, which most methods in this
        ''' class use to pick a path.
        ''' </summary>
        Public ReadOnly Property HasExtendedApi() As Boolean
            Get
                Return Connection.SharePointVersion >= 2
            End Get
        End Property

    End Class

End Namespace
