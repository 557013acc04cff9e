' Resolves a web-relative URL to the list, folder, file or list item it names, acting both as the
' query description a collect request reads and as the listener that receives its results. Search
' records the search level and calls ResolveSearchTarget, which finds the list definition (given
' to the constructor or looked up on the web) and compares the URL with the list root. For deeper
' URLs it builds a field list and filter in ViewQuery and dispatches a request with this object as
' listener. Each result arrives in OnCollect, which classifies it and stores it in ItemType and
' the matching Current property, where a later result overwrites an earlier one.
Option Compare Text

Imports System.Globalization
Imports System.Text
Imports System.Web
Imports System.Xml

Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports App.SharePointSync

Namespace SiteManagement
Partial Public Class SharePointWeb
#Region "Api Collect"

#Region "Collect list items's children"

    ''' <summary>
    ''' Holds one search. The connection reads RelativeUrl, ListGuid, ViewQuery and Url from this
    ''' object while collecting, so ResolveSearchTarget must set them before it dispatches the
    ''' request.
    ''' </summary>
    Friend Class ItemCollector
        Implements ISearchableByLevel, ICollectListener

        '<Summary>
        'All those web's subfiles
        '</Summary>
        Private _fileItem As ResourceLinkRewriter

        '<Summary>
        'All those web's sub folders
        '</Summary>
        Private _folderItem As RemoteListItem

        ''' <summary>
        ''' Set by OnCollect when a result from a list whose BaseType is not 1 is not a folder.
        ''' </summary>
        Private _listItem As ItemNode

        ''' <summary>
        ''' List that holds the target. It is Nothing until ResolveSearchTarget resolves it when the
        ''' object is built from a web, and OnCollect hands it to every object it builds, so it must
        ''' be set before results arrive.
        ''' </summary>
        Private _container As Global.SiteManagement.ListDefinition

        ''' <summary>
        ''' Field list and filter for the collect request; only the descendant path of
        ''' ResolveSearchTarget creates it, otherwise it stays Nothing.
        ''' </summary>
        Private _queryDescriptor As ConnectionSettings

        Private _webSite As SharePointWeb

        ''' <summary>
        ''' Stays Unknown until the URL is matched to a list or a collected result is classified.
        ''' </summary>
        Private _itemKind As RequestManagement.RemoteObjectType = RequestManagement.RemoteObjectType.Unknown
        ''' <summary>
        ''' GUID of the resolved list, handed to the request through ListGuid.
        ''' </summary>
        Private _listGuid As Guid

        ''' <summary>
        ''' Folder path below the web that the request searches in; it stays empty unless the
        ''' descendant path sets it.
        ''' </summary>
        Private _relativeUrl As String = String.Empty

        ''' <summary>
        ''' Only levels at or above Descendant make ResolveSearchTarget send a query.
        ''' </summary>
        Private _searchLevel As SearchType = SearchType.Any

        ''' <summary>
        ''' Full URL being resolved; it is compared with the unescaped list root URL, ignoring case.
        ''' </summary>
        Private _searchUrl As String

        ''' <summary>
        ''' Starts without a list, so ResolveSearchTarget has to look one up on the web by the
        ''' search URL.
        ''' </summary>
        Friend Sub New(ByVal web As SharePointWeb, ByVal searchUrl As String)

            _webSite = web
            _searchUrl = searchUrl
            _fileItem = Nothing
            _folderItem = Nothing
            _container = Nothing
        End Sub


        ''' <summary>
        ''' Starts from a known list, so the lookup by URL is skipped; the web is taken from the
        ''' list's Context.
        ''' </summary>
        Friend Sub New(ByVal sourceList As Global.SiteManagement.ListDefinition, ByVal searchUrl As String)

            _container = sourceList
            _webSite = sourceList.Context

            _searchUrl = searchUrl
            _fileItem = Nothing
            _folderItem = Nothing

        End Sub

        ''' <summary>
        ''' Only the property matching ItemType holds the latest result; the fields are never
        ''' cleared, so the other properties keep whatever an earlier result left there.
        ''' </summary>
        Friend ReadOnly Property CurrentFile() As ResourceLinkRewriter
            Get
                Return _fileItem
            End Get
        End Property

        Friend ReadOnly Property CurrentFolder() As RemoteListItem
            Get
                Return _folderItem
            End Get
        End Property

        Friend ReadOnly Property CurrentListItem() As ItemNode
            Get
                Return _listItem
            End Get
        End Property

        Friend ReadOnly Property CurrentContainer() As Global.SiteManagement.ListDefinition
            Get
                Return _container
            End Get
        End Property

        Public ReadOnly Property ItemType() As RequestManagement.RemoteObjectType
            Get
                Return _itemKind
            End Get
        End Property

        ''' <summary>
        ''' Every lifecycle callback other than OnCollect is empty; this collector reacts only to
        ''' the results themselves.
        ''' </summary>
        Public Overloads Sub OnEndCollect() Implements ICollectListener.OnEndCollect
        End Sub

        Public Overloads Sub OnPrepareCollect(ByVal index As Integer) Implements ICollectListener.OnPrepareCollect
        End Sub

        Public Overloads Sub OnPrepareCollect() Implements ICollectListener.OnPrepareCollect
        End Sub

        ''' <summary>
        ''' Turns one collect result into a folder, file or list item. Servers of the 2010 family or
        ''' later deliver a typed CollectResultData with an IsFolder flag, while older ones deliver
        ''' an XML row whose attributes decide the kind. On both paths a non-folder becomes a file
        ''' when the list's BaseType is 1 and a list item otherwise, and the container is passed to
        ''' each new object.
        ''' </summary>
        Public Overloads Sub OnCollect(ByVal result As CollectResult2) Implements ICollectListener.OnCollect

            If _webSite.Version.VersionFamily >= SPVersionFamily.SharePoint2010 Then

                ' DirectCast throws if the result is not of this type, so the version check must
                ' agree with the form of result the connection produces.
                Dim comparableResult As CollectResultData = DirectCast(result, CollectResultData)

                If comparableResult.IsFolder Then

                    _itemKind = RequestManagement.RemoteObjectType.Folder
                    _folderItem = New RemoteListItem(comparableResult.Name, comparableResult.Url, comparableResult.FieldValues, comparableResult.Attributes, Nothing, _container)

                Else

                    If _container.BaseType = 1 Then
                        'File
                        _itemKind = RequestManagement.RemoteObjectType.File
                        _fileItem = New ResourceLinkRewriter(comparableResult.Name, comparableResult.Url, comparableResult.FieldValues, comparableResult.Attributes, Nothing, _container)
                    Else
                        _itemKind = RequestManagement.RemoteObjectType.ListItem
                        ' ItemIdValue goes through CInt, so an id that cannot be converted throws
                        ' out of this callback.
                        _listItem = New ItemNode(comparableResult.Name, comparableResult.Url, CInt(comparableResult.ItemIdValue), comparableResult.FieldValues, comparableResult.Attributes, Nothing, _container)
                    End If

                End If

            Else

                Dim r As CollectedNode = DirectCast(result, CollectedNode)
                Dim rowNode As XmlElement = r.RowElement


                ' The kind comes from the object-type attribute when it is present. Otherwise a
                ' folder attribute marks a folder, and a row with neither attribute counts as an
                ' item, except on the 2003 family, where it is treated as a folder.
                Dim entityType As String = ""
                If rowNode.HasAttribute(Resources2.MessageStrings.ObjectTypeAttribute) Then
                    entityType = rowNode.Attributes(Resources2.MessageStrings.ObjectTypeAttribute).Value
                ElseIf rowNode.HasAttribute(Resources2.MessageStrings.FolderAttribute) Then
                    entityType = Resources2.MessageStrings.FolderTypeValue
                Else
                    entityType = Resources2.MessageStrings.ItemTypeValue
                    If _webSite.Version.VersionFamily = SPVersionFamily.SharePoint2003 Then
                        entityType = Resources2.MessageStrings.FolderTypeValue
                    End If
                End If


                ' EndsWith here is a case-sensitive, culture-aware string comparison; Option
                ' Compare Text does not affect it.
                If entityType.EndsWith(Resources2.MessageStrings.FolderTypeSuffix) Then
                    _itemKind = RequestManagement.RemoteObjectType.Folder
                    _folderItem = New RemoteListItem(rowNode, Nothing, _container)
                Else
                    If _container.BaseType = 1 Then
                        _itemKind = RequestManagement.RemoteObjectType.File
                        _fileItem = New ResourceLinkRewriter(rowNode, Nothing, _container)
                    Else
                        _itemKind = RequestManagement.RemoteObjectType.ListItem
                        _listItem = New ItemNode(rowNode, Nothing, _container)
                    End If
                End If

            End If

        End Sub

        Public Overloads Sub OnEndCollect(ByVal state As ListItemCollectState) Implements ICollectListener.OnEndCollect
            'Do nothing
        End Sub

        Public Overloads Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements ICollectListener.OnNotify
        End Sub

        Public ReadOnly Property RelativeUrl() As String Implements ISearchableByLevel.RelativeUrl
            Get
                Return _relativeUrl
            End Get
        End Property

        ''' <summary>
        ''' Fixed answers to the request: no view GUID, no folders-only collection, and results
        ''' returned as raw XML.
        ''' </summary>
        Public ReadOnly Property ViewGuid() As Guid Implements ISearchableByLevel.ViewGuid
            Get
                Return Guid.Empty
            End Get
        End Property

        Public ReadOnly Property ViewQuery() As ConnectionSettings Implements ISearchableByLevel.ViewQuery
            Get
                Return _queryDescriptor
            End Get
        End Property

        Public ReadOnly Property ListGuid() As Guid Implements ISearchableByLevel.ListGuid
            Get
                Return _listGuid
            End Get
        End Property

        ''' <summary>
        ''' Returns the web's URL, not the URL being searched.
        ''' </summary>
        Public ReadOnly Property Url() As String Implements ISearchableByLevel.Url
            Get
                Return _webSite.SiteUrl
            End Get
        End Property

        Public ReadOnly Property CollectFolderOnly() As Boolean Implements ISearchableByLevel.CollectFolderOnly
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property CollectResultType() As RequestResultType Implements ISearchableByLevel.CollectResultType
            Get
                Return RequestResultType.RawXml
            End Get
        End Property

        ''' <summary>
        ''' Matches the search URL against a list root in two blocks. The first block finds the list
        ''' definition and its unescaped root URL; the second compares again and stores the
        ''' container and the list GUID. An equal URL names the list itself, and a URL below the
        ''' root starts a descendant query when the level allows it. Each block logs its own
        ''' failures, so after a lookup error searchScopeUrl stays empty and the second block still
        ''' runs.
        ''' </summary>
        Private Sub ResolveSearchTarget()

            Dim webListItem As Global.SiteManagement.ListDefinition = Nothing

            Dim searchScopeUrl As String = String.Empty

            Try
                If _container Is Nothing Then
                    Try
                        webListItem = _webSite.FindListDefinition(_searchUrl)
                        If Not webListItem Is Nothing Then
                            ' The root URL is unescaped so that it can be compared with the plain
                            ' search URL.
                            searchScopeUrl = SharePointConnection.SafeUnescapeUrl(webListItem.RootUrl)
                        End If

                        If String.Compare(searchScopeUrl, _searchUrl, True, CultureInfo.InvariantCulture) = 0 Then
                            _itemKind = RequestManagement.RemoteObjectType.List
                        Else
                            ' Because Option Compare Text is in effect, Like ignores case here.
                            If _searchUrl Like String.Concat(searchScopeUrl, Resources2.MessageStrings.WildcardSuffix) Then
                                _itemKind = RequestManagement.RemoteObjectType.Folder
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.CollectorLogSource, Resources2.MessageStrings.CollectorLogFormat, Resources2.MessageStrings.ListLookupError, ex.Message)
                    End Try
                Else
                    ' A list given to the constructor is used as it is; the second block decides
                    ' the kind.
                    webListItem = _container
                    searchScopeUrl = SharePointConnection.SafeUnescapeUrl(webListItem.RootUrl)
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.CollectorLogSource, Resources2.MessageStrings.CollectorLogFormat, Resources2.MessageStrings.ContainerResolveError, ex.Message)
            End Try

            Try
                If String.Compare(searchScopeUrl, _searchUrl, True, CultureInfo.InvariantCulture) = 0 Then
                    _itemKind = RequestManagement.RemoteObjectType.List
                    _container = webListItem
                    _listGuid = webListItem.ListId
                Else
                    ' Both sides are lowercased before the IsLike test, so the match ignores case
                    ' whatever the helper's own rules are.
                    If StringFormat.IsLike(_searchUrl.ToLowerInvariant, String.Concat(searchScopeUrl.ToLowerInvariant, Resources2.MessageStrings.WildcardSuffix)) Then

                        ' Reset to Unknown so that OnCollect decides the kind from the collected
                        ' result; this replaces the Folder value the first block may have set.
                        _itemKind = RequestManagement.RemoteObjectType.Unknown

                        _container = webListItem
                        _listGuid = _container.ListId

                        ' Below Descendant, the container and GUID are recorded but no query is
                        ' sent. The view URL drops the web URL and the separator that follows it.
                        If _searchLevel >= SearchType.Descendant Then
                            'Search scope is the current list's top view(Relative to current web). For instance, current web is sub1/sub11
                            'and list is list1. The matching relative url form is Lists/list1/A1/B1/document.docx
                            Dim viewUrl As String = _searchUrl.Substring(_webSite.SiteUrl.Length + 1)
                            'A1/B1/document.docx
                            _relativeUrl = viewUrl.Substring(0, viewUrl.LastIndexOf(Resources2.MessageStrings.PathSeparators))
                            'A1/B1
                            Dim fileName As String = viewUrl.Substring(_relativeUrl.Length + 1)
                            'document.docx

                            Dim internalListColumns As New StringBuilder()

                            ' Every field of the list is added as a quoted field reference, and
                            ' the joined text becomes the request's Domain.
                            For Each lc As FieldDefinition In _container.Fields
                                internalListColumns.Append(String.Concat(Resources2.MessageStrings.FieldRefPrefix, StringFormat.Quotes(lc.Name), Resources2.MessageStrings.FieldRefSuffix))
                            Next

                            _queryDescriptor = New ConnectionSettings()
                            _queryDescriptor.Domain = internalListColumns.ToString()

                            ' One of three filters is chosen. A 2003-family page URL in a list
                            ' without the page field filters on the page name; a file name
                            ' containing the suffix marker filters on the text after that marker;
                            ' any other name filters on the file name. Each value is HTML-encoded
                            ' before it goes into the filter text, and LogFileName names the field
                            ' being filtered.
                            If _webSite.Version.VersionFamily = SPVersionFamily.SharePoint2003 AndAlso _searchUrl.EndsWith(Resources2.MessageStrings.PageSuffix, StringComparison.InvariantCultureIgnoreCase) AndAlso _container.Fields(Resources2.MessageStrings.PageFieldName) Is Nothing Then

                                Dim command As String = -1
                                _webSite.ExtractPageName(_searchUrl, command)
                                _queryDescriptor.SiteUrl = String.Concat(Resources2.MessageStrings.FilterPrefix, HttpUtility.HtmlEncode(command), Resources2.MessageStrings.FilterSuffix)

                                _queryDescriptor.LogFileName = Resources2.MessageStrings.FileLeafFilterField

                            ElseIf fileName.Contains(Resources2.MessageStrings.SuffixMarker) Then

                                Dim groupName As String = -1
                                Try
                                    ' The search folder becomes the list root relative to the web,
                                    ' which replaces the ParentFolder value at once; a failure
                                    ' here is logged and leaves the earlier value in place.
                                    _relativeUrl = _container.ParentFolder
                                    _relativeUrl = searchScopeUrl.Substring(_webSite.SiteUrl.Length + 1)
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.CollectorLogSource, Resources2.MessageStrings.CollectorLogFormat, Resources2.MessageStrings.RootFolderError, ex.Message)
                                End Try

                                _webSite.ExtractSuffix(_searchUrl, groupName)

                                ' Servers of the 2010 family and later use their own filter
                                ' prefixes; the closing suffix is the same for both.
                                If _webSite.Version.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                                    _queryDescriptor.SiteUrl = String.Concat(Resources2.MessageStrings.ModernSuffixFilterPrefix, HttpUtility.HtmlEncode(groupName), Resources2.MessageStrings.FilterSuffix)
                                Else
                                    _queryDescriptor.SiteUrl = String.Concat(Resources2.MessageStrings.FilterPrefix, HttpUtility.HtmlEncode(groupName), Resources2.MessageStrings.FilterSuffix)
                                End If

                                _queryDescriptor.LogFileName = Resources2.MessageStrings.SuffixFilterField

                            Else

                                If _webSite.Version.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                                    _queryDescriptor.SiteUrl = String.Concat(Resources2.MessageStrings.ModernFileFilterPrefix, HttpUtility.HtmlEncode(fileName), Resources2.MessageStrings.FilterSuffix)
                                Else
                                    _queryDescriptor.SiteUrl = String.Concat(Resources2.MessageStrings.FileFilterPrefix, HttpUtility.HtmlEncode(fileName), Resources2.MessageStrings.FilterSuffix)
                                End If

                                _queryDescriptor.LogFileName = Resources2.MessageStrings.FileLeafFilterField
                            End If


                            ' Sends the request with this object as its listener, so results come
                            ' back through OnCollect, which needs the _container set above.
                            _webSite.Connection.DispatchCollectRequest(RequestManagement.RequestType.CollectListItemWithXmlResult, Me, False, "")
                        End If
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.CollectorLogSource, Resources2.MessageStrings.CollectorLogFormat, Resources2.MessageStrings.SearchTargetError, ex.Message)
            End Try


        End Sub

        ''' <summary>
        ''' The level is stored first because ResolveSearchTarget reads it to decide whether to send
        ''' a query.
        ''' </summary>
        Public Sub Search(Optional ByVal searchLevel As SearchType = SearchType.Any) Implements ISearchableByLevel.Search
            _searchLevel = searchLevel
            ResolveSearchTarget()
        End Sub

        Public Sub OnIgnore(ByVal result As CollectResult2) Implements ICollectListener.OnIgnore
        End Sub

    End Class

    ''' <summary>
    ''' Asks the legacy collector to detect a search service for a web, identified by the web URL
    ''' this object exposes as Url.
    ''' </summary>
    Friend Class SearchUrlRequest
        Implements SearchQueries.ISearchRequest

        Private _site As SharePointWeb = Nothing

        Friend Sub New(ByVal parentWeb As SharePointWeb)
            _site = parentWeb
        End Sub

        Public ReadOnly Property Url() As String Implements SearchQueries.ISearchRequest.Url
            Get
                Return _site.SiteUrl
            End Get
        End Property

        ''' <summary>
        ''' Failures are logged and rethrown as a SharePointException whose message is a fixed
        ''' prefix followed by the original message, so callers see a single exception type.
        ''' </summary>
        Public Function ExecuteSearch() As ISearchResult
            Try
                Return _site.Connection.LegacyCollector.DetectSearchService(Me)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.SearchLogSource, Resources2.MessageStrings.SearchRequestError, ex.Message)
                Throw New SharePointException(String.Concat(Resources2.MessageStrings.SearchFailedPrefix, ex.Message))
            End Try
        End Function
    End Class

#End Region

    ''' <summary>
    ''' Creates an enterprise search client for a web directly, without detecting a service first.
    ''' </summary>
    Friend Class EnterpriseSearchRequest
        Implements SearchQueries.ISearchRequest

        Private _site As SharePointWeb = Nothing

        Friend Sub New(ByVal parentWeb As SharePointWeb)
            _site = parentWeb
        End Sub

        Public ReadOnly Property Url() As String Implements SearchQueries.ISearchRequest.Url
            Get
                Return _site.SiteUrl
            End Get
        End Property

        Public Function CreateEnterpriseSearch() As ISearchResult
            Try
                ' The client is built on the web's connection and URL; a failure is logged and
                ' rethrown in the same way as in SearchUrlRequest.
                Return New SearchQueries.SearchServiceClient(_site.Connection, _site.SiteUrl, Pelvera.SharePoint.Remoting.Search.SearchServiceType.EnterpriseSearch, True, Nothing)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.SearchLogSource, Resources2.MessageStrings.SearchRequestError, ex.Message)
                Throw New SharePointException(String.Concat(Resources2.MessageStrings.SearchFailedPrefix, ex.Message))
            End Try
        End Function
    End Class

    Partial Friend Class ListDefinition
        Implements IDefinitionSource

        Private _serverContext As PrincipalCollection

        Private _owner As SharePointWeb
        Private _definitionName As String

        Private _definitionType As ListCollector.DefinitionType

    End Class

#End Region

End Class
End Namespace
