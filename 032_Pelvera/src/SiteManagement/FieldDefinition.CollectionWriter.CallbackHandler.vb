' Two nested helpers of FieldDefinition live here. CollectCallbackHandler is a listener for item
' collection: it answers the collector with fixed settings (data-row results, an empty view guid,
' items not limited to folders) plus values from its own fields, and it clears the owning writer's
' _isCollected flag when a run ends other than by suspension. FieldSchemaReader resolves and
' creates managed metadata terms through the taxonomy SOAP service for the owner field's term set.
' It caches the GetTermSets reply in _termSetXml; the Try methods load that cache lazily, a failed
' load stops further automatic reloads, and Reset clears it. Lookups select label nodes by XPath,
' climb two levels to the enclosing term element, and pass its XML to ParseTermResult, which
' builds a FieldSetting of label, id and full path.
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports App.SharePointSync
Imports SharePointDefinition
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.TaxonomyManagement
Imports Pelvera.Windows.Application.Data
Imports Pelvera.Windows.Application.Logging

Namespace SiteManagement

    Partial Public Class FieldDefinition

        Partial Public Class CollectionWriter

            Partial Friend Class CollectCallbackHandler
                Implements ICollectListener

                ''' <summary>
                ''' Writer that owns this handler; OnEndCollect writes its _isCollected flag, so the
                ''' handler must hold a writer before collection ends.
                ''' </summary>
                Private _ownerScope As FieldDefinition.CollectionWriter
                ''' <summary>
                ''' Returned unchanged by RelativeUrl; none of the members here assign it.
                ''' </summary>
                Private _relativeUrl As String
                ''' <summary>
                ''' Returned unchanged by ViewQuery.
                ''' </summary>
                Private _viewQuery As ConnectionSettings
                ''' <summary>
                ''' Returned unchanged by ListGuid.
                ''' </summary>
                Private _listGuid As Guid
                ''' <summary>
                ''' Returned unchanged by Url.
                ''' </summary>
                Private _url As String

                ''' <summary>
                ''' Any end state other than EndBySuspend marks the owning writer as no longer
                ''' collected. A suspended run leaves the flag as it was, so the writer still sees
                ''' its earlier collected state.
                ''' </summary>
                Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements ICollectListener.OnEndCollect
                    If state <> ListItemCollectState.EndBySuspend Then
                        _ownerScope._isCollected = False
                    End If
                End Sub

                ''' <summary>
                ''' Takes no action; the total item count passed in is ignored.
                ''' </summary>
                Public Sub OnPrepareCollect(ByVal total As Integer) Implements ICollectListener.OnPrepareCollect

                End Sub

                ''' <summary>
                ''' This parameterless overload does nothing; only the overload that takes a state
                ''' touches the owner.
                ''' </summary>
                Public Sub OnEndCollect() Implements ICollectListener.OnEndCollect

                End Sub

                ''' <summary>
                ''' Notifications are accepted and ignored.
                ''' </summary>
                Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements ICollectListener.OnNotify

                End Sub

                ''' <summary>
                ''' Always False, so the collector is not restricted to folders.
                ''' </summary>
                Public ReadOnly Property CollectFolderOnly() As Boolean Implements ICollectListener.CollectFolderOnly
                    Get
                        Return False
                    End Get
                End Property

                ''' <summary>
                ''' Parameterless prepare hook; does nothing.
                ''' </summary>
                Public Sub OnPrepareCollect() Implements ICollectListener.OnPrepareCollect

                End Sub

                Public ReadOnly Property RelativeUrl() As String Implements ICollectListener.RelativeUrl
                    Get
                        Return _relativeUrl
                    End Get
                End Property

                ''' <summary>
                ''' Always Guid.Empty, so no view identifier is supplied with the collection
                ''' request.
                ''' </summary>
                Public ReadOnly Property ViewGuid() As System.Guid Implements ICollectListener.ViewGuid
                    Get
                        Return Guid.Empty
                    End Get
                End Property

                Public ReadOnly Property ViewQuery() As ConnectionSettings Implements ICollectListener.ViewQuery
                    Get
                        Return _viewQuery
                    End Get
                End Property

                Public ReadOnly Property ListGuid() As System.Guid Implements ICollectListener.ListGuid
                    Get
                        Return _listGuid
                    End Get
                End Property

                Public ReadOnly Property Url() As String Implements ICollectListener.Url
                    Get
                        Return _url
                    End Get
                End Property

                ''' <summary>
                ''' Always asks for results in data-row form.
                ''' </summary>
                Public ReadOnly Property CollectResultType() As RequestResultType Implements ICollectListener.CollectResultType
                    Get
                        Return RequestResultType.DataRow
                    End Get
                End Property

                ''' <summary>
                ''' Ignored results leave no trace: nothing is logged and no state changes.
                ''' </summary>
                Public Sub OnIgnore(ByVal result As CollectResult2) Implements ICollectListener.OnIgnore
                    'Do nothing here
                End Sub

            End Class

        End Class

        Partial Public Class FieldSchemaReader

#Region "Declare Local variables"

            ''' <summary>
            ''' Field whose Site, OwnerList, ParentFieldName (used as the term set id),
            ''' RelationshipName and TermStoreId drive every taxonomy query below.
            ''' </summary>
            Private _owner As FieldDefinition
            ''' <summary>
            ''' Owning list. It is Nothing for a site-level field, and then service URLs are built
            ''' from the owner's Site.Url instead of the list context URL.
            ''' </summary>
            Private _parentContext As ListDefinition
            ''' <summary>
            ''' Supplies credentials and SOAP authentication for every proxy; taken from the list
            ''' when there is one, otherwise from the site.
            ''' </summary>
            Private _serviceHelper As SharePointConnection
            ''' <summary>
            ''' Cached GetTermSets XML. It is empty until a load succeeds and again after Reset.
            ''' TryResolveTerm and TryLoadTermMatches reload it only when it is empty and _hasError
            ''' is False.
            ''' </summary>
            Private _termSetXml As String = String.Empty
            ''' <summary>
            ''' Set when LoadTermSets throws and cleared when a load succeeds. While it is True, the
            ''' Try methods stop calling LoadTermSets, and TryResolveTerm falls back to a per-label
            ''' service query.
            ''' </summary>
            Private _hasError As Boolean = False
            ''' <summary>
            ''' Term found by the latest TryResolveTerm call; it is Nothing when nothing matched or
            ''' the lookup failed.
            ''' </summary>
            Private _currentTerm As FieldSetting = Nothing
            ''' <summary>
            ''' Matches collected by TryLoadTermMatches. It becomes Nothing when there are no
            ''' matches, no cached XML, or an error.
            ''' </summary>
            Private _settings As List(Of FieldSetting)
            ''' <summary>
            ''' Set True at the start of TryResolveTerm; set False after a successful LoadTermSets
            ''' and after TryResolveTerm takes the service fallback.
            ''' </summary>
            Private _isLoaded As Boolean = True

#End Region

#Region "Instance Access Methods"

            ''' <summary>
            ''' Chooses the connection once: the list's connection for a list field, otherwise the
            ''' site's connection. When there is no list, _parentContext is left Nothing.
            ''' </summary>
            Friend Sub New(ByVal owner As FieldDefinition)

                _owner = owner

                If _owner.OwnerList IsNot Nothing Then

                    _parentContext = _owner.OwnerList
                    _serviceHelper = _parentContext.Connection

                Else

                    _serviceHelper = _owner.Site.Connection

                End If

            End Sub

#End Region

#Region "Methods"

            ''' <summary>
            ''' Fetches the owner's term set in one GetTermSets call. Shared-service ids come from
            ''' RelationshipName and term-set ids from ParentFieldName, with lcid 0 and no server
            ''' timestamps. Success replaces the cache and clears _hasError. Failure is logged, sets
            ''' _hasError and keeps the previous cache; nothing is rethrown.
            ''' </summary>
            Private Sub LoadTermSets()
                Dim service As Taxonomywebservice = Nothing
                Try
                    Dim clientVersions As String
                    Dim lcid As Integer
                    Dim clientTimeStamps As String = ResourceStrings.ClientTimeStamps()
                    clientVersions = ResourceStrings.ClientVersions()
                    Dim termSetIds As String
                    Dim sharedServiceIds As String = String.Format(ResourceStrings.SharedServiceIdsFormat(), _owner.RelationshipName)
                    termSetIds = String.Format(ResourceStrings.TermSetIdsFormat(), _owner.ParentFieldName)
                    lcid = 0
                    Dim serverTimeStamps As String = Nothing
                    service = New Taxonomywebservice()
                    Dim siteUrl As String = String.Empty
                    ' Without a list, the site URL is used both for the service endpoint and for
                    ' authentication; with a list, the list context URL is used for both.
                    If _parentContext Is Nothing Then
                        siteUrl = _owner.Site.Url
                        service.Url = SharePointConnection.BuildServiceUrl(_owner.Site.Url, SharePointConnection.ManagementType.TaxonomyService)
                    Else
                        siteUrl = _parentContext.Context.Url
                        service.Url = SharePointConnection.BuildServiceUrl(_parentContext.Context.Url, SharePointConnection.ManagementType.TaxonomyService)
                    End If
                    ' Credentials are set first and SOAP authentication is applied second, before
                    ' any service call is made.
                    service.Credentials = _serviceHelper.Credentials
                    _serviceHelper.ApplySoapAuthentication(service, siteUrl)
                    _termSetXml = service.GetTermSets(sharedServiceIds, termSetIds, lcid, clientTimeStamps, clientVersions, serverTimeStamps)
                    _hasError = False
                    _isLoaded = False
                Catch ex As Exception
                    _hasError = True
                    ' The exception is swallowed; callers see the failure only through _hasError
                    ' or an unchanged cache.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TaxonomyLogSource(), ResourceStrings.GetTermSetsFailed(), ex.Message)
                Finally
                    ' Finally disposes the proxy on both the success path and the failure path.
                    If service IsNot Nothing Then
                        service.Dispose()
                        service = Nothing
                    End If
                End Try
            End Sub

            ''' <summary>
            ''' Returns the name of the term whose id attribute equals termId, or an empty string.
            ''' It always calls LoadTermSets first, even when the cache is already filled. It then
            ''' scans only the direct children of the term-store element. The loop never breaks, so
            ''' the last matching child wins.
            ''' </summary>
            Public Function LookupTermValue(ByVal termId As String) As String
                Dim result As String
                Dim idName As XName = XName.Get(ResourceStrings.TermIdAttribute(), String.Empty)
                Dim valueName As XName = XName.Get(ResourceStrings.NameAttribute(), String.Empty)
                result = String.Empty
                LoadTermSets()
                Try
                    ' If the cache is still empty, for example after a failed load, XElement.Parse
                    ' throws. The Catch below logs the error with the field's DisplayName2, and an
                    ' empty string is returned.
                    Dim root As XElement = XElement.Parse(_termSetXml)
                    Dim termStore As XElement = root.Element(ResourceStrings.TermStoreElement())
                    If termStore IsNot Nothing Then
                        For Each element As XElement In termStore.Elements()
                            ' CStr of a missing attribute yields Nothing, so children without an
                            ' id attribute do not match a non-empty termId.
                            If CStr(element.Attribute(idName)) = termId Then
                                result = CStr(element.Attribute(valueName))
                            End If
                        Next
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TaxonomyLogSource(), ResourceStrings.LookupTermValueFailed(), _owner.DisplayName2, ex.Message)
                End Try
                Return result
            End Function

            ''' <summary>
            ''' Resolves free text to a single term and stores it in _currentTerm. The text can be a
            ''' bare label or a path; the last segment is the label and the rest becomes an encoded
            ''' parent path used to narrow the match. Returns True only when a FieldSetting was
            ''' produced.
            ''' </summary>
            Friend Function TryResolveTerm(ByVal termText As String, ByVal searchType As TaxonomyServiceSearchType) As Boolean
                Dim parentPath As String
                Dim trimmedText As String = String.Empty
                Dim encodedPath As String
                Dim termLabel As String = String.Empty
                parentPath = String.Empty
                encodedPath = String.Empty
                Try
                    _currentTerm = Nothing
                    _isLoaded = True
                    trimmedText = termText.Trim()
                    termLabel = trimmedText
                    ' The text is split whenever it contains the separator or an absolute path
                    ' search is requested. Writing the separator as <s>, "<s>Europe<s>France"
                    ' gives termLabel "France" and parentPath "<s>Europe". The leading character
                    ' is then dropped to leave "Europe", and encodedPath holds parentPath with
                    ' each separator replaced by the encoded form.
                    If trimmedText.IndexOf(ResourceStrings.PathSeparator()) >= 0 Or searchType = TaxonomyServiceSearchType.SearchByAbsoluteTermPath Then
                        Dim separatorIndex As Integer = trimmedText.LastIndexOf(ResourceStrings.PathSeparator())
                        ' With an absolute path search and no separator in the text, the whole
                        ' text stays the label and both paths stay empty.
                        If separatorIndex > -1 Then
                            termLabel = trimmedText.Substring(separatorIndex + 1)
                            parentPath = trimmedText.Substring(0, separatorIndex).Trim()
                            If parentPath.StartsWith(ResourceStrings.PathSeparator()) Then
                                parentPath = parentPath.Substring(1)
                            End If
                            encodedPath = parentPath.Replace(ResourceStrings.PathSeparator(), ResourceStrings.EncodedPathSeparator())
                        End If
                    End If
                    ' Loads lazily. The cache is refilled only when it is empty and no earlier
                    ' load failed, so repeated calls after a failure skip LoadTermSets.
                    If String.IsNullOrEmpty(_termSetXml) And Not _hasError Then
                        LoadTermSets()
                    End If
                    If Not String.IsNullOrEmpty(_termSetXml) Then
                        Using reader As New StringReader(_termSetXml)
                            Dim context As XPathXsltContext
                            Dim document As New XPathDocument(XmlReader.Create(reader))
                            Dim expression As XPathExpression
                            Dim nodes As XPathNodeIterator
                            Dim navigator As XPathNavigator = document.CreateNavigator()
                            ' termLabel is inserted directly into the label XPath format, with the
                            ' configured prefix bound to the namespace URI through the custom
                            ' context.
                            Dim query As String = String.Format(ResourceStrings.LabelXPathFormat(), termLabel)
                            context = New XPathXsltContext()
                            context.AddNamespace(ResourceStrings.NamespacePrefix(), ResourceStrings.NamespaceUri())
                            expression = navigator.Compile(query)
                            expression.SetContext(context)
                            nodes = navigator.Select(expression)
                            ' No label node in the cached set means no term; the service fallback
                            ' is not tried in this case.
                            If nodes.Count = 0 Then
                                _currentTerm = Nothing
                            Else
                                ' Stops at the first label node whose term element parses into a
                                ' FieldSetting. Later nodes are tried only while _currentTerm is
                                ' still Nothing.
                                While _currentTerm Is Nothing AndAlso nodes.MoveNext()
                                    Dim node As XPathNavigator = nodes.Current
                                    ' Two MoveToParent steps climb from the matched label node to
                                    ' its enclosing term element; that element's XML is what
                                    ' ParseTermResult queries, rooted at TermSetsXPathRoot.
                                    If node IsNot Nothing AndAlso node.MoveToParent() AndAlso node.MoveToParent() Then
                                        Dim termXml As String = node.OuterXml
                                        _currentTerm = ParseTermResult(termXml, ResourceStrings.TermSetsXPathRoot(), termLabel, encodedPath, searchType, _owner.ParentFieldName)
                                    End If
                                End While
                            End If
                        End Using
                    Else
                        ' Reached when no cached XML exists, because loading failed or returned
                        ' nothing. The term is then queried directly by exact label through the
                        ' service.
                        _currentTerm = FetchTermByLabel(termLabel, encodedPath, searchType, _owner.ParentFieldName)
                        _isLoaded = False
                    End If
                Catch ex As Exception
                    ' Any failure clears the result, so the method returns False instead of
                    ' throwing.
                    _currentTerm = Nothing
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TaxonomyLogSource(), ResourceStrings.ResolveTermFailed(), ex.Message)
                End Try
                Return Not (_currentTerm Is Nothing)
            End Function

            ''' <summary>
            ''' Queries the service for terms whose label exactly matches termLabel (lcid 0, page
            ''' size taken from the list) and parses the reply rooted at TermStoreXPathRoot. If the
            ''' call fails, termsXml stays empty and ParseTermResult returns Nothing.
            ''' </summary>
            Private Function FetchTermByLabel(ByVal termLabel As String, ByVal termPath As String, ByVal searchType As TaxonomyServiceSearchType, ByVal termSetId As String) As FieldSetting
                Dim termsXml As String
                Dim service As Taxonomywebservice = Nothing
                termsXml = String.Empty
                Try
                    service = New Taxonomywebservice()
                    Dim siteUrl As String = String.Empty
                    If _parentContext Is Nothing Then
                        siteUrl = _owner.Site.Url
                        service.Url = SharePointConnection.BuildServiceUrl(_owner.Site.Url, SharePointConnection.ManagementType.TaxonomyService)
                    Else
                        siteUrl = _parentContext.Context.Url
                        service.Url = SharePointConnection.BuildServiceUrl(_parentContext.Context.Url, SharePointConnection.ManagementType.TaxonomyService)
                    End If
                    service.Credentials = _serviceHelper.Credentials
                    _serviceHelper.ApplySoapAuthentication(service, siteUrl)
                    termsXml = service.GetTermsByLabel(termLabel, 0, StringMatchOption.ExactMatch, _parentContext.QueryPageSize, String.Empty, False)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TaxonomyLogSource(), ResourceStrings.GetTermsByLabelFailed(), ex.Message)
                Finally
                    If service IsNot Nothing Then
                        service.Dispose()
                        service = Nothing
                    End If
                End Try
                Return ParseTermResult(termsXml, ResourceStrings.TermStoreXPathRoot(), termLabel, termPath, searchType, termSetId)
            End Function

            ''' <summary>
            ''' Turns service XML into one FieldSetting. It selects a single node for termSetId,
            ''' filtered by termPath when a path applies. The Path attribute is read from the
            ''' matched node, and the id and label from the term element two levels up. Empty input,
            ''' no match, or any error returns Nothing; errors are logged together with every
            ''' argument.
            ''' </summary>
            Private Function ParseTermResult(ByVal termXml As String, ByVal rootPath As String, ByVal termLabel As String, ByVal termPath As String, ByVal searchType As TaxonomyServiceSearchType, ByVal termSetId As String) As FieldSetting
                Dim result As FieldSetting = Nothing
                Try
                    If Not String.IsNullOrEmpty(termXml) Then
                        ' A path filter applies when termPath is non-empty or an absolute path
                        ' search was asked for. A SearchByLabel call with an empty path uses the
                        ' plain term query, while SearchByAbsoluteTermPath uses the path query
                        ' even when the path is empty.
                        Dim usePath As Boolean = Not String.IsNullOrEmpty(termPath) Or searchType = TaxonomyServiceSearchType.SearchByAbsoluteTermPath
                        Using reader As New StringReader(termXml)
                            Dim context As XPathXsltContext
                            Dim document As New XPathDocument(XmlReader.Create(reader))
                            Dim expression As XPathExpression
                            Dim navigator As XPathNavigator = document.CreateNavigator()
                            Dim query As String = String.Format(ResourceStrings.TermXPathFormat(), rootPath, termSetId)
                            If usePath Then
                                query = String.Format(ResourceStrings.TermWithPathXPathFormat(), rootPath, termPath, termSetId)
                            End If
                            context = New XPathXsltContext()
                            context.AddNamespace(ResourceStrings.NamespacePrefix(), ResourceStrings.NamespaceUri())
                            expression = navigator.Compile(query)
                            expression.SetContext(context)
                            Dim node As XPathNavigator = navigator.SelectSingleNode(expression)
                            If node IsNot Nothing Then
                                ' The Path attribute belongs to the matched node itself, so it
                                ' must be read before the navigator climbs to the term element.
                                Dim nodePath As String = node.GetAttribute(ResourceStrings.PathAttribute(), "")
                                If node IsNot Nothing AndAlso node.MoveToParent() AndAlso node.MoveToParent() Then
                                    Dim fullPath As String
                                    Dim termId As String = node.GetAttribute(ResourceStrings.TermIdAttribute(), "")
                                    fullPath = String.Empty
                                    ' The label is taken from the term element's XML, so the
                                    ' setting carries the service's label rather than the caller's
                                    ' text.
                                    termLabel = ReadXmlAttribute(node.OuterXml, ResourceStrings.LabelAttribute())
                                    ' A term at the top of the set has no Path, so its full path
                                    ' is just its label.
                                    If String.IsNullOrEmpty(nodePath) Then
                                        fullPath = termLabel
                                    Else
                                        ' The encoded separators in Path are decoded and the label
                                        ' is appended. For example, a Path of "A<enc>B" and the
                                        ' label "C" become "A<s>B" joined with "C" through
                                        ' PathJoinFormat.
                                        fullPath = String.Format(ResourceStrings.PathJoinFormat(), nodePath.Replace(ResourceStrings.EncodedPathSeparator(), ResourceStrings.PathSeparator()), termLabel)
                                    End If
                                    result = New FieldSetting(termLabel, termId, fullPath)
                                End If
                            End If
                        End Using
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TaxonomyLogSource(), ResourceStrings.ParseTermFailed(), termXml, rootPath, termLabel, termPath, termSetId, ex.Message)
                End Try
                Return result
            End Function

            ''' <summary>
            ''' Collects every term in the cached set whose label matches termText, with no
            ''' parent-path filtering; each one is parsed as a label search. Unlike TryResolveTerm,
            ''' it makes no per-label service call when the cache is empty. Returns True only when
            ''' the list holds at least one entry.
            ''' </summary>
            Friend Function TryLoadTermMatches(ByVal termText As String) As Boolean
                Dim trimmedText As String = String.Empty
                Dim termLabel As String = String.Empty
                Try
                    _settings = New List(Of FieldSetting)()
                    trimmedText = termText.Trim()
                    termLabel = trimmedText
                    ' Uses the same lazy-load rule as TryResolveTerm: it loads only when the cache
                    ' is empty and no earlier load failed.
                    If String.IsNullOrEmpty(_termSetXml) And Not _hasError Then
                        LoadTermSets()
                    End If
                    If Not String.IsNullOrEmpty(_termSetXml) Then
                        Using reader As New StringReader(_termSetXml)
                            Dim context As XPathXsltContext
                            Dim document As New XPathDocument(XmlReader.Create(reader))
                            Dim expression As XPathExpression
                            Dim nodes As XPathNodeIterator
                            Dim navigator As XPathNavigator = document.CreateNavigator()
                            Dim query As String = String.Format(ResourceStrings.LabelMatchesXPathFormat(), termLabel)
                            context = New XPathXsltContext()
                            context.AddNamespace(ResourceStrings.NamespacePrefix(), ResourceStrings.NamespaceUri())
                            expression = navigator.Compile(query)
                            expression.SetContext(context)
                            nodes = navigator.Select(expression)
                            ' Zero matches sets the list to Nothing rather than leaving it empty,
                            ' and the final check treats both the same way.
                            If nodes.Count = 0 Then
                                _settings = Nothing
                            Else
                                ' Unlike TryResolveTerm, this loop visits every label node and
                                ' climbs to each term element.
                                While nodes.MoveNext()
                                    Dim node As XPathNavigator = nodes.Current
                                    If node IsNot Nothing AndAlso node.MoveToParent() AndAlso node.MoveToParent() Then
                                        Dim termXml As String = node.OuterXml
                                        Dim setting As FieldSetting = ParseTermResult(termXml, ResourceStrings.TermSetsXPathRoot(), termLabel, String.Empty, TaxonomyServiceSearchType.SearchByLabel, _owner.ParentFieldName)
                                        _settings.Add(setting)
                                    End If
                                End While
                            End If
                        End Using
                    Else
                        _settings = Nothing
                    End If
                Catch ex As Exception
                    _settings = Nothing
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TaxonomyLogSource(), ResourceStrings.LoadTermMatchesFailed(), ex.Message)
                End Try
                If _settings Is Nothing OrElse _settings.Count <= 0 Then
                    Return False
                End If
                Return True
            End Function

            ''' <summary>
            ''' Creates the segments of termPath as a chain of new terms under parentTermId in one
            ''' AddTerms call, then returns the setting for the deepest new term. A failure while
            ''' building or sending the request is rethrown as SharePointException after the proxy
            ''' is disposed. A failure while reading the reply is logged and yields Nothing.
            ''' </summary>
            Friend Function CreateTermsByPath(ByVal parentTermId As String, ByVal parentLabel As String, ByVal termPath As String) As FieldSetting
                Dim errorMessage, addedTermsXml As String
                Dim result As FieldSetting
                Dim service As Taxonomywebservice = Nothing
                result = Nothing
                addedTermsXml = String.Empty
                errorMessage = String.Empty
                Dim siteUrl As String = String.Empty
                Dim labelCount As Long
                Dim labels As String()
                Dim parentId As String
                Dim rootElement, currentElement As XmlElement
                Dim index As Integer
                Dim termsDocument As XmlDocument
                Dim position As Integer
                Try
                    service = New Taxonomywebservice()
                    If _parentContext Is Nothing Then
                        siteUrl = _owner.Site.Url
                        service.Url = SharePointConnection.BuildServiceUrl(_owner.Site.Url, SharePointConnection.ManagementType.TaxonomyService)
                    Else
                        siteUrl = _parentContext.Context.Url
                        service.Url = SharePointConnection.BuildServiceUrl(_parentContext.Context.Url, SharePointConnection.ManagementType.TaxonomyService)
                    End If
                    service.Credentials = _serviceHelper.Credentials
                    _serviceHelper.ApplySoapAuthentication(service, siteUrl)
                    ' RemoveEmptyEntries drops blank segments, so doubled or leading separators
                    ' never create unnamed terms. A path with no segments skips AddTerms, and the
                    ' method ends up returning Nothing.
                    labels = termPath.Split(New String() {ResourceStrings.PathSeparator()}, StringSplitOptions.RemoveEmptyEntries)
                    labelCount = labels.Length
                    If labelCount > 0L Then
                        termsDocument = New XmlDocument()
                        rootElement = termsDocument.CreateElement(ResourceStrings.NewTermsElement())
                        currentElement = rootElement
                        index = 0
                        ' The first new term hangs off the caller's parent id; each later term
                        ' points at the temporary id of the term created before it.
                        parentId = parentTermId
                        While index < labelCount
                            ' Temporary ids are 1-based positions. For "A<s>B" under parent P, A
                            ' gets id 1 with parent P, and B gets id 2 with parent 1, nested
                            ' inside A.
                            position = index + 1
                            Try
                                Dim termElement As XmlElement = termsDocument.CreateElement(ResourceStrings.NewTermElement())
                                Dim labelAttribute As XmlAttribute = termsDocument.CreateAttribute(ResourceStrings.NewTermLabelAttribute())
                                Dim idAttribute As XmlAttribute = termsDocument.CreateAttribute(ResourceStrings.NewTermIdAttribute())
                                Dim parentAttribute As XmlAttribute = termsDocument.CreateAttribute(ResourceStrings.NewTermParentIdAttribute())
                                labelAttribute.Value = labels(index)
                                idAttribute.Value = CStr(position)
                                parentAttribute.Value = parentId
                                termElement.Attributes.Append(labelAttribute)
                                termElement.Attributes.Append(idAttribute)
                                termElement.Attributes.Append(parentAttribute)
                                ' The new element becomes the current one, so the next segment is
                                ' appended inside it and the XML nests in the same order as the
                                ' path.
                                currentElement = DirectCast(currentElement.AppendChild(termElement), XmlElement)
                            Catch itemError As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TermCreationLogSource(), ResourceStrings.CreateTermsFailed(), itemError.Message)
                            Finally
                                parentId = CStr(position)
                                index += 1
                            End Try
                        End While
                        ' Both ids must parse as GUIDs. A bad string throws, lands in the outer
                        ' Catch, and is rethrown as SharePointException below.
                        Dim termStoreGuid As New Guid(_owner.TermStoreId)
                        Dim termSetGuid As New Guid(_owner._parentFieldName)
                        addedTermsXml = service.AddTerms(termStoreGuid, termSetGuid, 0, rootElement.OuterXml)
                    End If
                Catch ex As Exception
                    errorMessage = ex.Message
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TaxonomyLogSource(), ResourceStrings.CreateTermsFailed(), ex.Message)
                Finally
                    If service IsNot Nothing Then
                        service.Dispose()
                        service = Nothing
                    End If
                End Try
                ' Reply parsing runs only when the service step raised no exception.
                If String.IsNullOrWhiteSpace(errorMessage) Then
                    Try
                        Dim parentPath As String = String.Empty
                        Dim fullParentPath As String = String.Empty
                        ' The parent's path is looked up only when parentTermId differs (ordinal
                        ' comparison) from the string form of Guid.Empty; otherwise the new chain
                        ' starts at the top of the term set.
                        If Not String.Equals(Guid.Empty.ToString(), parentTermId) Then
                            parentPath = FindTermPath(parentTermId, parentLabel)
                        End If
                        ' Splits termPath into the new leaf label and its prefix. For "A<s>B", the
                        ' prefix is "A" and the label is "B". With no separator the index is -1,
                        ' so the prefix is empty and Substring(0) keeps the whole path as the
                        ' label.
                        Dim separatorIndex As Integer = termPath.LastIndexOf(ResourceStrings.PathSeparator())
                        Dim pathPrefix As String = String.Empty
                        If separatorIndex >= 0 Then
                            pathPrefix = termPath.Substring(0, separatorIndex)
                        End If
                        Dim termLabel As String = termPath.Substring(separatorIndex + 1)
                        ' The existing parent path and the new prefix are joined when both are
                        ' present, for example "Root" and "A" through PathJoinFormat; otherwise
                        ' whichever one is non-empty is used.
                        If String.IsNullOrWhiteSpace(parentPath) Then
                            fullParentPath = pathPrefix
                        ElseIf String.IsNullOrWhiteSpace(pathPrefix) Then
                            fullParentPath = parentPath
                        Else
                            fullParentPath = String.Format(ResourceStrings.PathJoinFormat(), parentPath, pathPrefix)
                        End If
                        ' When the term set id is the empty GUID string (compared ignoring case),
                        ' the reply is not searched by path. The TermId of the document element's
                        ' first child is used instead, and the setting gets an empty path.
                        If String.Equals(_owner.ParentFieldName, Guid.Empty.ToString(), StringComparison.InvariantCultureIgnoreCase) Then
                            Dim addedTerms As New XmlDocument()
                            ' Clearing XmlResolver stops LoadXml from resolving external resources
                            ' referenced by the reply.
                            addedTerms.XmlResolver = Nothing
                            addedTerms.LoadXml(addedTermsXml)
                            Dim termId As String = addedTerms.DocumentElement.FirstChild.Attributes(ResourceStrings.TermIdAttribute()).Value
                            result = New FieldSetting(termLabel, termId, "")
                        Else
                            ' The parent path is re-encoded because Path attributes in service XML
                            ' use the encoded separator, which ParseTermResult matches against.
                            result = ParseTermResult(addedTermsXml, ResourceStrings.TermStoreXPathRoot(), termLabel, fullParentPath.Replace(ResourceStrings.PathSeparator(), ResourceStrings.EncodedPathSeparator()), TaxonomyServiceSearchType.SearchByAbsoluteTermPath, _owner.ParentFieldName)
                        End If
                    Catch ex As Exception
                        result = Nothing
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TaxonomyLogSource(), ResourceStrings.CreateTermsFailed(), ex.Message)
                    End Try
                End If
                ' Only failures from the creation step raise an exception here; failures while
                ' reading the reply have already turned into a Nothing result.
                If Not String.IsNullOrWhiteSpace(errorMessage) Then
                    Throw New SharePointException(errorMessage)
                End If
                Return result
            End Function

            ''' <summary>
            ''' Clears the cached term sets and the current term so the next Try call reloads.
            ''' _hasError is not reset, so after a failed load the Try methods still skip
            ''' LoadTermSets.
            ''' </summary>
            Friend Sub Reset()
                _termSetXml = String.Empty
                _currentTerm = Nothing
            End Sub

            ''' <summary>
            ''' Returns the decoded path of the term with id termId, ending in its label, or an
            ''' empty string. It queries the service by exact label, restricted to that id, then
            ''' selects nodes belonging to the owner's term set. The first node whose enclosing term
            ''' id matches termId (trimmed, ignoring case) decides the result. Errors are logged and
            ''' give an empty string.
            ''' </summary>
            Friend Function FindTermPath(ByVal termId As String, ByVal termLabel As String) As String
                Dim termsXml As String
                Dim service As Taxonomywebservice
                Dim result As String = String.Empty
                Dim termSetId As String = _owner.ParentFieldName
                service = Nothing
                termsXml = String.Empty
                Dim siteUrl As String = String.Empty
                Try
                    service = New Taxonomywebservice()
                    If _parentContext Is Nothing Then
                        siteUrl = _owner.Site.Url
                        service.Url = SharePointConnection.BuildServiceUrl(_owner.Site.Url, SharePointConnection.ManagementType.TaxonomyService)
                    Else
                        siteUrl = _parentContext.Context.Url
                        service.Url = SharePointConnection.BuildServiceUrl(_parentContext.Context.Url, SharePointConnection.ManagementType.TaxonomyService)
                    End If
                    service.Credentials = _serviceHelper.Credentials
                    _serviceHelper.ApplySoapAuthentication(service, siteUrl)
                    Dim termIds As String = String.Format(ResourceStrings.TermIdsFormat(), termId.Trim())
                    termsXml = service.GetTermsByLabel(termLabel, 0, StringMatchOption.ExactMatch, _parentContext.QueryPageSize, termIds, False)
                    If Not String.IsNullOrEmpty(termsXml) Then
                        Using reader As New StringReader(termsXml)
                            Dim context As XPathXsltContext
                            Dim document As New XPathDocument(XmlReader.Create(reader))
                            Dim expression As XPathExpression
                            Dim nodes As XPathNodeIterator
                            Dim navigator As XPathNavigator = document.CreateNavigator()
                            Dim query As String = String.Format(ResourceStrings.TermSetXPathFormat(), termSetId)
                            context = New XPathXsltContext()
                            context.AddNamespace(ResourceStrings.NamespacePrefix(), ResourceStrings.NamespaceUri())
                            expression = navigator.Compile(query)
                            expression.SetContext(context)
                            nodes = navigator.Select(expression)
                            If nodes IsNot Nothing Then
                                If nodes.Count = 0 Then
                                    ' Returning from inside Using and Try still runs Finally, so
                                    ' the proxy is disposed on this early exit.
                                    Return String.Empty
                                End If
                                If nodes.Count >= 1 Then
                                    While nodes.MoveNext()
                                        Dim node As XPathNavigator = nodes.Current
                                        ' Path is read from the matched node before the navigator
                                        ' climbs two levels to the term element that holds the id
                                        ' and label.
                                        Dim nodePath As String = node.GetAttribute(ResourceStrings.PathAttribute(), "")
                                        If node.MoveToParent() AndAlso node.MoveToParent() Then
                                            Dim nodeTermId As String = node.GetAttribute(ResourceStrings.TermIdAttribute(), "")
                                            If String.Equals(termId.Trim(), nodeTermId.Trim(), StringComparison.InvariantCultureIgnoreCase) Then
                                                Dim label As String = ReadXmlAttribute(node.OuterXml, ResourceStrings.LabelAttribute())
                                                ' A term without a Path sits at the top of the set,
                                                ' so its label alone is the path.
                                                If String.IsNullOrEmpty(nodePath.Trim()) Then
                                                    result = label
                                                    Exit While
                                                End If
                                                result = String.Format(ResourceStrings.PathJoinFormat(), nodePath.Replace(ResourceStrings.EncodedPathSeparator(), ResourceStrings.PathSeparator()), label)
                                                Exit While
                                            End If
                                        End If
                                    End While
                                End If
                            End If
                        End Using
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TaxonomyLogSource(), ResourceStrings.GetTermsByLabelFailed(), ex.Message)
                Finally
                    If service IsNot Nothing Then
                        service.Dispose()
                        service = Nothing
                    End If
                End Try
                Return result
            End Function

            ''' <summary>
            ''' Builds a display path from the term set name, the term's parent path and termLabel,
            ''' but only when exactly one node of the owner's term set is returned. It always uses
            ''' the list context URL. Failures are logged and their message is copied to
            ''' errorMessage, which is left untouched on success. Zero matches, several matches, or
            ''' an empty reply return an empty string.
            ''' </summary>
            Friend Function BuildTermPath(ByVal termId As String, ByVal termLabel As String, ByRef errorMessage As String) As String
                Dim termSetName, parentPath As String
                Dim termsXml As String
                Dim service As Taxonomywebservice
                Dim result As String = String.Empty
                Dim termSetId As String = _owner.ParentFieldName
                service = Nothing
                termsXml = String.Empty
                Try
                    service = New Taxonomywebservice()
                    service.Url = SharePointConnection.BuildServiceUrl(_parentContext.Context.Url, SharePointConnection.ManagementType.TaxonomyService)
                    service.Credentials = _serviceHelper.Credentials
                    _serviceHelper.ApplySoapAuthentication(service, _parentContext.Context.Url)
                    Dim termIds As String = String.Format(ResourceStrings.TermIdsFormat(), termId.Trim())
                    termsXml = service.GetTermsByLabel(termLabel, 0, StringMatchOption.ExactMatch, _parentContext.QueryPageSize, termIds, False)
                    If Not String.IsNullOrEmpty(termsXml) Then
                        Using reader As New StringReader(termsXml)
                            Dim document As New XPathDocument(XmlReader.Create(reader))
                            Dim navigator As XPathNavigator = document.CreateNavigator()
                            Dim query As String = String.Format(ResourceStrings.TermSetXPathFormat(), termSetId)
                            Dim context As New XPathXsltContext()
                            context.AddNamespace(ResourceStrings.NamespacePrefix(), ResourceStrings.NamespaceUri())
                            Dim expression As XPathExpression = navigator.Compile(query)
                            expression.SetContext(context)
                            Dim nodes As XPathNodeIterator = navigator.Select(expression)
                            If nodes IsNot Nothing Then
                                If nodes.Count = 0 Then
                                    Return String.Empty
                                End If
                                ' More than one matching node produces no path at all, and the
                                ' empty result is returned below.
                                If nodes.Count = 1 AndAlso nodes.MoveNext() Then
                                    Dim node As XPathNavigator = nodes.Current
                                    If Not String.IsNullOrEmpty(node.GetAttribute(ResourceStrings.NameAttribute(), "")) Then
                                        termSetName = node.GetAttribute(ResourceStrings.NameAttribute(), "") & ResourceStrings.PathSeparator()
                                    End If
                                    ' The decoded parent path is added only when termLabel does
                                    ' not already contain it, so a label that already carries its
                                    ' path is not prefixed twice.
                                    If Not String.IsNullOrEmpty(node.GetAttribute(ResourceStrings.PathAttribute(), "")) AndAlso Not termLabel.Contains(node.GetAttribute(ResourceStrings.PathAttribute(), "").Replace(ResourceStrings.EncodedPathSeparator(), ResourceStrings.PathSeparator())) Then
                                        parentPath = node.GetAttribute(ResourceStrings.PathAttribute(), "").Replace(ResourceStrings.EncodedPathSeparator(), ResourceStrings.PathSeparator()) & ResourceStrings.PathSeparator()
                                    End If
                                    ' The separator is appended to the label, and the empty result
                                    ' is passed as the last format argument. Trailing '|'
                                    ' characters are then trimmed from the formatted path.
                                    termLabel &= ResourceStrings.PathSeparator()
                                    result = String.Format(ResourceStrings.TermPathFormat(), termSetName, parentPath, termLabel, result)
                                    Return result.TrimEnd("|"c)
                                End If
                            End If
                        End Using
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TaxonomyLogSource(), ResourceStrings.GetTermsByLabelFailed(), ex.Message)
                    ' The message is also handed back through the ByRef parameter, so callers can
                    ' tell a failure apart from an empty path.
                    errorMessage = ex.Message
                Finally
                    If service IsNot Nothing Then
                        service.Dispose()
                        service = Nothing
                    End If
                End Try
                Return result
            End Function

#End Region

        End Class

    End Class

End Namespace
