' Pulls list metadata, view definitions, list items and version history from SharePoint and hands
' each result to a caller-supplied sink through OnCollect. FetchLists, FetchVersions and the
' older-server branch of SyncViews use SOAP service proxies; each proxy gets its URL from
' SharePointConnection.BuildServiceUrl, the shared Credentials and the service context's SOAP
' authentication, and is disposed in a Finally block. For version family 15 and above, SyncViews
' uses the client object model instead. The StartSync overloads and StartCachedSync wrap a
' ListItemCollector and run it only when the service context is not already busy collecting. Most
' failures are logged rather than raised; SOAP faults in SyncViews and every failure while
' fetching versions reach the caller as CollectionException.
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Windows.Application.Logging

Namespace App.SharePointSync

Partial Public Class ListCollector

#Region "Fields"

#End Region

#Region "Ctor"

#End Region

#Region "Methods"

#Region "Shared"

    ''' <summary>
    ''' Gets the site's list collection, runs target.Query as XPath over it and passes each match to
    ''' target.OnCollect as a ListInfo. Every failure is logged and swallowed, so the caller sees
    ''' only fewer callbacks or none.
    ''' </summary>
    Friend Sub FetchLists(ByVal target As ListQuery)
        Dim lists As ListManagement.Lists = Nothing

        Try
            lists = New ListManagement.Lists()
            lists.Url = SharePointConnection.BuildServiceUrl(target.Url, SharePointConnection.ManagementType.List)
            lists.Credentials = Credentials

            ' Adds the service context's SOAP authentication for this site on top of the shared
            ' Credentials before any call is made.
            _serviceContext.ApplySoapAuthentication(lists, target.Url)

            ' Maps the SharePoint method prefix to the SharePoint namespace so target.Query can
            ' use that prefix; without the mapping, SelectNodes throws XPathException for a
            ' prefixed query.
            Dim nsmgr As Xml.XmlNamespaceManager = New Xml.XmlNamespaceManager(New Xml.NameTable())
            nsmgr.AddNamespace(DESConstants.SharePointMethodNamespacePrefix, DESConstants.SharePointNamespaceUrl)

            Dim node As Xml.XmlNode = lists.GetListCollection

            Dim nodeList As Xml.XmlNodeList = node.SelectNodes(target.Query, nsmgr)
            ' A query with no matches produces no callbacks and no log entry.
            If Not nodeList Is Nothing AndAlso nodeList.Count > 0 Then

                Dim list As Object = Nothing
                Dim enumerator As IEnumerator = nodeList.GetEnumerator

                Do While enumerator.MoveNext

                    list = enumerator.Current

                    ' A match that is not an element fails the cast; the outer Catch logs it, and
                    ' the remaining matches are not delivered.
                    target.OnCollect(New ListInfo(CType(list, Xml.XmlElement)))

                Loop
            End If

        Catch soapEx As Web.Services.Protocols.SoapException
            ' Detail can be Nothing on a SOAP fault, so an empty string is logged in its place.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_LIST, New String() {soapEx.Message, If(soapEx.Detail Is Nothing, String.Empty, soapEx.Detail.InnerText)})

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_LIST, ex.Message)

        Finally
            ' Runs on success and on failure, so the proxy is released on every path.
            If Not lists Is Nothing Then
                lists.Dispose()
                lists = Nothing
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Sends the views of list target.ListGuid to target. With returnAll, every view element is
    ''' wrapped in a ListResult. Otherwise, views whose ViewAttributeRecycleName attribute is absent
    ''' or false become a ListItemResult carrying the ID, the display name, the hidden flag and the
    ''' default flag.
    ''' </summary>
    Friend Sub SyncViews(ByVal target As IListCollectSink, ByVal spVer As SPVersionFamily, Optional ByVal returnAll As Boolean = False)
        Dim views As ViewManagement.Views = Nothing
        Dim node As Xml.XmlNode = Nothing

        ' Compares enum values, so the choice depends on how SPVersionFamily is ordered; families
        ' below 15 take the Views SOAP service path.
        If spVer >= SPVersionFamily.SPVersionFamily15 Then
            ' Exceptions from creating the context or running queries in this branch are not
            ' caught here and reach the caller; Using disposes the context either way.
            Using context As Microsoft.SharePoint.Client.ClientContext = _serviceContext.GetClientContext(target.Url)
                Dim list As Microsoft.SharePoint.Client.List = context.Web.Lists.GetById(target.ListGuid)
                context.Load(list)
                context.Load(list.Views)
                ' Loads the list and its view collection in one round trip before they are
                ' enumerated.
                context.ExecuteQuery()

                Dim viewCollection As Microsoft.SharePoint.Client.ViewCollection = list.Views

                For Each view As Microsoft.SharePoint.Client.View In viewCollection
                    context.Load(view)
                    ' Loads each view and runs a query for it, one round trip per view, before
                    ' Hidden and HtmlSchemaXml are read.
                    context.ExecuteQuery()

                    ' Only this branch drops hidden views. The SOAP branch keeps them and reports
                    ' the hidden attribute to ListItemResult instead.
                    If view.Hidden = True Then
                        Continue For
                    End If

                    Dim docView As New Xml.XmlDocument
                    ' Parses the view schema so both branches build their results from the same
                    ' kind of XmlElement.
                    docView.LoadXml(view.HtmlSchemaXml)
                    Dim elView As Xml.XmlElement = docView.DocumentElement

                    ' Each view has its own Try, so one bad view is logged and the loop goes on to
                    ' the next.
                    If returnAll Then
                        Try
                            target.OnCollect(New ListResult(elView))
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_VIEW, New String() {DESConstants.TargetManagement_CAPTION_MESSAGE, ex.Message})
                        End Try
                    Else

                        Try
                            ' CBool converts the attribute text. A value it cannot convert throws,
                            ' and the Catch logs it, skipping that view.
                            If (Not elView.HasAttribute(DESConstants.ViewAttributeRecycleName) OrElse Not CBool(elView.Attributes(DESConstants.ViewAttributeRecycleName).Value)) Then
                                Dim isDefaultView As Boolean = False
                                If elView.HasAttribute(DESConstants.ViewAttributeDefaultView) Then
                                    ' A value that begins with ViewAttributeDefaultViewTrueValue,
                                    ' in any casing, marks the default view. A missing attribute
                                    ' leaves False.
                                    isDefaultView = elView.Attributes(DESConstants.ViewAttributeDefaultView).Value.StartsWith(DESConstants.ViewAttributeDefaultViewTrueValue, StringComparison.InvariantCultureIgnoreCase)
                                End If

                                ' The hidden argument is whether the attribute is present, not its
                                ' value. If ID or DisplayName is missing, reading Value throws,
                                ' and the view is logged and skipped.
                                target.OnCollect(New ListItemResult(elView.Attributes(DESConstants.ViewAttributeID).Value _
                                                         , elView.Attributes(DESConstants.ViewAttributeDisplayName).Value _
                                                         , elView.HasAttribute(DESConstants.ViewAttributeHidden) _
                                                         , isDefaultView))
                            End If

                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_VIEW, New String() {DESConstants.TargetManagement_COLLECT_VIEW_CONTEXT, ex.Message})
                        End Try
                    End If
                Next
            End Using
        Else


            Try
                views = New ViewManagement.Views
                views.Url = SharePointConnection.BuildServiceUrl(target.Url, SharePointConnection.ManagementType.View)
                views.Credentials = Credentials

                _serviceContext.ApplySoapAuthentication(views, target.Url)

                ' Takes the list GUID as a string; the children of the returned node are treated
                ' as view elements.
                node = views.GetViewCollection(target.ListGuid.ToString())

                If returnAll Then
                    Dim enumerator As IEnumerator = Nothing
                    Dim elView As Xml.XmlElement
                    Try
                        ' The cast of each child sits outside the per-view Try. A child that is
                        ' not an element therefore ends the enumeration in the outer Catch, which
                        ' logs and returns.
                        enumerator = node.GetEnumerator

                        Do While enumerator.MoveNext
                            elView = CType(enumerator.Current, Xml.XmlElement)

                            Try
                                target.OnCollect(New ListResult(elView))
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_VIEW_ERROR, New String() {DESConstants.TargetManagement_CAPTION_MESSAGE, ex.Message})
                            End Try
                        Loop
                    Finally
                        ' TypeOf on Nothing is False, so a failure in GetEnumerator does not raise
                        ' a second exception here.
                        If TypeOf enumerator Is IDisposable Then
                            TryCast(enumerator, IDisposable).Dispose()
                        End If
                    End Try


                Else

                    Dim elView As Xml.XmlElement
                    Dim enumerator As IEnumerator = Nothing

                    Try
                        enumerator = node.GetEnumerator

                        Do While enumerator.MoveNext
                            elView = CType(enumerator.Current, Xml.XmlElement)

                            Try

                                ' Uses the same recycle filter and default-view test as the client
                                ' object model branch.
                                If (Not elView.HasAttribute(DESConstants.ViewAttributeRecycleName) OrElse Not CBool(elView.Attributes(DESConstants.ViewAttributeRecycleName).Value)) Then

                                    Dim isDefaultView As Boolean = False
                                    If elView.HasAttribute(DESConstants.ViewAttributeDefaultView) Then
                                        isDefaultView = elView.Attributes(DESConstants.ViewAttributeDefaultView).Value.StartsWith(DESConstants.ViewAttributeDefaultViewTrueValue, StringComparison.InvariantCultureIgnoreCase)
                                    End If

                                    target.OnCollect(New ListItemResult(elView.Attributes(DESConstants.ViewAttributeID).Value _
                                                            , elView.Attributes(DESConstants.ViewAttributeDisplayName).Value _
                                                            , elView.HasAttribute(DESConstants.ViewAttributeHidden) _
                                                            , isDefaultView))
                                End If

                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_VIEW_ERROR, New String() {DESConstants.TargetManagement_COLLECT_VIEW_CONTEXT, ex.Message})
                            End Try

                        Loop
                    Finally
                        If TypeOf enumerator Is IDisposable Then
                            TryCast(enumerator, IDisposable).Dispose()
                        End If
                    End Try
                End If

            Catch soapEx As Web.Services.Protocols.SoapException
                ' SOAP faults are the only failures in this branch that reach the caller; they are
                ' logged and then wrapped in CollectionException.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_VIEW_ERROR, New String() {soapEx.Message, soapEx.Detail.InnerText})
                Throw New SiteManagement.CollectionException(DESConstants.TargetManagement_ERR_COLLECT_VIEW, soapEx)

            Catch ex As Exception
                ' Any other failure is logged and swallowed. Return still runs the Finally that
                ' disposes the proxy.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_VIEW_ERROR, ex.Message)
                Return
            Finally
                If Not views Is Nothing Then
                    views.Dispose()
                    views = Nothing
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Creates a ListItemCollector with no cached settings, stores it in _activeContext and runs
    ''' ExecuteAndWait(True) unless a collection is already busy. When busy, the collector is
    ''' created and disposed without running.
    ''' </summary>
    Friend Sub StartSync(ByVal target As IListItemPaging)
        Dim fileEnumerator As ListItemCollector = Nothing

        Try
            fileEnumerator = New ListItemCollector(_serviceContext, target, True, Nothing)
            ' Stored before execution so the collector is reachable through _activeContext while
            ' ExecuteAndWait blocks.
            _activeContext = fileEnumerator

            If Not _serviceContext.IsCollectionBusy Then
                fileEnumerator.ExecuteAndWait(True)
            End If
        Catch ex As Exception
            ' Logs the message together with the inner exception's message and stack trace, using
            ' empty strings when there is no inner exception.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_XMLLIST_ERROR, New Object() {ex.Message, If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.Message), If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.StackTrace)})
        Finally
            If Not fileEnumerator Is Nothing Then
                ' If _activeJobs already holds this collector's OperationId, a log entry is
                ' written and disposal is skipped; otherwise the collector is disposed here.
                If _activeJobs.ContainsKey(fileEnumerator.OperationId) Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_XMLLIST_ERROR, New Object() {fileEnumerator.OperationId, DESConstants.ENTERPRISE_RESOURCE_WITH_SAME_ID_EXISTS})
                Else
                    fileEnumerator.Dispose()
                    fileEnumerator = Nothing
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the paging overload, except that the caller chooses async and ExecuteAndWait is
    ''' called without an argument.
    ''' </summary>
    Friend Sub StartSync(ByVal target As ICollectListener, Optional ByVal async As Boolean = True, Optional ByVal returnFiles As Boolean = False)
        Dim folderEnumerator As ListItemCollector = Nothing

        Try
            folderEnumerator = New ListItemCollector(_serviceContext, target, async, Nothing)
            _activeContext = folderEnumerator

            If Not _serviceContext.IsCollectionBusy Then
                folderEnumerator.ExecuteAndWait()
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_XMLLIST_ERROR, New Object() {ex.Message, If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.Message), If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.StackTrace)})

        Finally
            If Not folderEnumerator Is Nothing Then
                If _activeJobs.ContainsKey(folderEnumerator.OperationId) Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_XMLLIST_ERROR, New Object() {folderEnumerator.OperationId, DESConstants.ENTERPRISE_RESOURCE_WITH_SAME_ID_EXISTS})
                Else
                    folderEnumerator.Dispose()
                    folderEnumerator = Nothing
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates _settings as a ClientContext2 on the first call and reuses it on later calls,
    ''' passing it to the collector. Unlike StartSync, this collector is not stored in
    ''' _activeContext and is always disposed, whatever _activeJobs holds.
    ''' </summary>
    Friend Sub StartCachedSync(ByVal target As ICollectListener)
        Dim cachedEnumerator As ListItemCollector = Nothing

        Try
            If _settings Is Nothing Then
                _settings = New ClientContext2(_serviceContext)
            End If

            cachedEnumerator = New ListItemCollector(_serviceContext, target, True, _settings)

            If Not _serviceContext.IsCollectionBusy Then
                cachedEnumerator.ExecuteAndWait()
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_XMLLIST_ERROR, New Object() {ex.Message, If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.Message), If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.StackTrace)})

        Finally
            If Not cachedEnumerator Is Nothing Then
                cachedEnumerator.Dispose()
                cachedEnumerator = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs in two phases. It first fetches the version XML for target.RelativeUrl and rethrows any
    ''' failure as CollectionException. It then pairs each version element with a checked-out-file
    ''' entry, if one matches, and passes it to target.OnCollect.
    ''' </summary>
    Friend Sub FetchVersions(ByVal target As IItemCollection)
        Dim versions As VersionManagement.Versions = Nothing
        Dim node As Xml.XmlElement = Nothing

        Try
            versions = New VersionManagement.Versions
            versions.Url = SharePointConnection.BuildServiceUrl(target.Url, SharePointConnection.ManagementType.Version)
            versions.Credentials = Credentials

            _serviceContext.ApplySoapAuthentication(versions, target.Url)

            ' If the returned node is not an element, the cast throws; that is reported through
            ' the general Catch below.
            node = CType(versions.GetVersions(target.RelativeUrl), Xml.XmlElement)

        Catch soapEx As Web.Services.Protocols.SoapException
            ' Logs the URLs and the item ID along with the fault so the failing item can be
            ' identified.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_VERSION_ERROR, New Object() {soapEx.Message, soapEx.Detail.InnerText, target.Url, target.RelativeUrl, target.ServerRelativeUrl, target.ItemID})
            Throw New SiteManagement.CollectionException(DESConstants.TargetManagement_ERR_COLLECT_VERSION_ERROR, soapEx)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_VERSION_ERROR, New Object() {ex.Message, target.Url, target.RelativeUrl, target.ServerRelativeUrl, target.ItemID})
            Throw New SiteManagement.CollectionException(DESConstants.TargetManagement_ERR_COLLECT_VERSION_ERROR, ex)

        Finally
            If Not versions Is Nothing Then
                versions.Dispose()
                versions = Nothing
            End If
        End Try

        ' This phase runs only when the fetch returned a node. A failure above is rethrown as
        ' CollectionException, so it never reaches this point.
        Try
            If Not node Is Nothing Then

                ' Strips ServerRelativeUrl (compared without case) and then one leading character
                ' if it is PathSeparationChar. If RelativeUrl is ServerRelativeUrl, then
                ' PathSeparationChar, then "Docs", relUrl becomes "Docs".
                Dim relUrl As String = target.RelativeUrl
                If relUrl.StartsWith(target.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                    relUrl = relUrl.Substring(target.ServerRelativeUrl.Length)
                End If
                If relUrl.StartsWith(DESConstants.PathSeparationChar, StringComparison.InvariantCultureIgnoreCase) Then
                    relUrl = relUrl.Substring(1)
                End If


                ' Fetched once per call, before the loop; keys are paths, which are matched below
                ' against PathSeparationChar plus each version's file reference.
                Dim checkedOutFiles As Dictionary(Of String, Hashtable) = _serviceContext.RequestClient.GetCheckedOutFiles(target.Url, relUrl, target.ListGuid.ToString(), target.ItemID)

                Dim elVersions As Xml.XmlNodeList = node.GetElementsByTagName(DESConstants.VERSION_NODE)

                Dim useFileReference As Boolean = True
                Dim index As Integer = 0
                Dim enumertor As IEnumerator = Nothing
                Dim elVersion As Xml.XmlElement
                Dim fileRef As String
                Dim format As Hashtable = Nothing

                'Creates a new object for each version
                Try
                    enumertor = elVersions.GetEnumerator
                    Do While enumertor.MoveNext
                        elVersion = CType(enumertor.Current, Xml.XmlElement)
                        ' Reset on every pass so one version's format never carries over to the
                        ' next.
                        format = Nothing

                        Try
                            If elVersion.HasAttribute(DESConstants.EF_ATTRIBUTE_FILEREF) Then
                                fileRef = elVersion.Attributes(DESConstants.EF_ATTRIBUTE_FILEREF).Value
                                ' Versions whose file reference starts with the no-file value,
                                ' versions without the attribute and versions with no matching key
                                ' all get a Nothing format.
                                If fileRef.StartsWith(DESConstants.EF_ATTRIBUTE_FILEREFNOFILEVALUE) Then
                                    format = Nothing
                                Else
                                    If checkedOutFiles.ContainsKey(DESConstants.PathSeparationChar & fileRef) Then
                                        format = checkedOutFiles.Item(DESConstants.PathSeparationChar & fileRef)
                                    End If
                                End If
                            End If
                            ' Every version is delivered, with or without a format. A failure for
                            ' one version is logged and the loop continues.
                            target.OnCollect(New CollectResult(elVersion, format))
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_VERSION_ERROR, New String() {DESConstants.TargetManagement_ERR_VERSION_RETRIEVE_FILE_RELATIVE_PATH, target.Url, target.ServerRelativeUrl, target.RelativeUrl, ex.Message})
                        End Try
                    Loop
                Finally
                    If TypeOf enumertor Is IDisposable Then
                        TryCast(enumertor, IDisposable).Dispose()
                    End If
                End Try
                elVersions = Nothing
            End If
        Catch ex As Exception
            ' Failures in this phase, such as in GetCheckedOutFiles, are logged and not rethrown,
            ' unlike the fetch phase.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(DESConstants.WriteLogCategoryException, DESConstants.TargetManagement_ERR_COLLECT_VERSION_ERROR, New String() {target.Url, target.ServerRelativeUrl, target.RelativeUrl, ex.Message})
        End Try
    End Sub

    ''' <summary>
    ''' Returns the text that starts two characters after the first Ampersand_X and ends before the
    ''' next SemiColonChar. Null or whitespace input gives String.Empty; with no marker or no
    ''' terminator, the input comes back unchanged. For a marker at index 4, the search starts at 6,
    ''' and a terminator at 10 yields the four characters from 6 to 9.
    ''' </summary>
    Public Function ExtractSegment(ByVal colDispName As String) As String
        Dim colInternalName As String = String.Empty
        If Not String.IsNullOrWhiteSpace(colDispName) Then
            colInternalName = colDispName
            Dim dotIndex As Int32 = colDispName.IndexOf(DESConstants.Ampersand_X)
            If dotIndex > -1 Then
                dotIndex += 2
                Dim endIndex As Int32 = colDispName.IndexOf(DESConstants.SemiColonChar, dotIndex)
                ' Requiring endIndex > dotIndex rejects an empty segment, so a terminator right at
                ' the start leaves the input unchanged.
                If endIndex > -1 And endIndex > dotIndex Then
                    colInternalName = colDispName.Substring(dotIndex, endIndex - dotIndex)
                End If
            End If
        End If
        Return colInternalName
    End Function

#End Region

#Region "Private"

#End Region

#End Region

End Class

End Namespace
