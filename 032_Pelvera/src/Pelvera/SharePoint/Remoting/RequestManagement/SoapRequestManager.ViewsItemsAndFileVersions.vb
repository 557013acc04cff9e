' Collects views, list items and file versions from a remote SharePoint site for request objects,
' and reports each item found through the request's OnCollect callback. View collection uses the
' client object model for SharePoint 2010 and later, and the Views web service for older versions;
' both branches read the same schema attributes. Version collection calls the Versions web service
' and can overwrite or add modification data on each result element, taken from the item's
' _UIVersionString field versions. List item collection hands the work to ListItemCollector
' instances: one-off collectors are recorded in _currentCollector, and shared ones reuse a lazily
' created cache. A failure on one item is logged and skipped, and a SOAP fault from a service call
' is logged and rethrown as RemotingException.
Imports System.Xml
Imports System.Web.Services.Protocols
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.VersionManagement
Imports Microsoft.SharePoint.Client

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Public Class SoapRequestManager

        ''' <summary>
        ''' Created on the first CollectListItemsShared call and then passed to every shared
        ''' collector, so each of them gets the same cache instance; CollectListItems never uses it.
        ''' </summary>
        Private _listSchemaCache As ListItemCollectorCache
        ''' <summary>
        ''' Assigned only by CollectListItems, before Collect runs, so during that call it refers to
        ''' the collector in progress.
        ''' </summary>
        Private _currentCollector As ListItemCollector

#Region "Request - View Collection"

        ''' <summary>
        ''' Reports every view of request.ListGuid through request.OnCollect. With extendedResult,
        ''' the whole schema element goes out in a ViewRequestResultEx, hidden views included.
        ''' Otherwise hidden views are skipped, and a ViewRequestResult carries the display name,
        ''' the internal name, whether a DefaultView attribute is present and whether Scope starts
        ''' with Recursive.
        ''' </summary>
        Friend Sub CollectViews(ByVal request As Pelvera.SharePoint.Remoting.RequestManagement.IViewCollectRequest, _
                                ByVal versionFamily As SPVersionFamily, _
                                Optional ByVal extendedResult As Boolean = False)
            Dim viewService As Pelvera.SharePoint.Remoting.ViewManagement.Views = Nothing
            Dim viewCollectionNode As XmlNode = Nothing

            ' SharePoint 2010 and later go through ClientContext; older version families fall back
            ' to the Views SOAP service in the Else branch.
            If versionFamily >= SPVersionFamily.SharePoint2010 Then

                Dim context As ClientContext = _
                    Me._manager.CreateClientContext(request.Url)

                ' Errors from the list lookup or the first ExecuteQuery are not caught in this
                ' branch and reach the caller; the Finally only disposes the context.
                Try
                    Dim spList As List = _
                        context.Web.Lists.GetById(request.ListGuid)

                    ' The list and its Views collection are loaded in one round trip, so the loop
                    ' below can enumerate the views before each one's schema is fetched.
                    context.Load(spList)
                    context.Load(spList.Views)
                    context.ExecuteQuery()

                    Dim viewCollection As ViewCollection = spList.Views

                    For Each spView As View In viewCollection
                        Try
                            ' Each view costs its own ExecuteQuery round trip to load
                            ' HtmlSchemaXml. A failure here is logged and skips
                            ' only that view.
                            context.Load(spView)
                            context.ExecuteQuery()

                            Dim schemaDocument As XmlDocument = New XmlDocument()
                            ' HtmlSchemaXml is parsed into its own document, and its root element
                            ' is read with the same attribute names as a view element from the
                            ' SOAP branch.
                            schemaDocument.LoadXml(spView.HtmlSchemaXml)
                            Dim viewSchema As XmlElement = schemaDocument.DocumentElement

                            If extendedResult Then
                                Try
                                    request.OnCollect(New ViewRequestResultEx(viewSchema))
                                Catch extendedError As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectView-CSOM", "Inner loop extended result", extendedError.Message)
                                End Try
                            Else
                                Try
                                    ' CBool accepts text such as TRUE or FALSE; for example
                                    ' Hidden="TRUE" skips the view. A Hidden value it cannot
                                    ' convert throws, and the catch below logs the error and skips
                                    ' only that view.
                                    If Not (viewSchema.HasAttribute("Hidden") AndAlso CBool(viewSchema.Attributes("Hidden").Value)) Then
                                        Dim isRecursive As Boolean = False
                                        If viewSchema.HasAttribute("Scope") Then
                                            ' Example: Scope="RecursiveAll" or "recursive" gives
                                            ' True, while Scope="FilesOnly" or no Scope attribute
                                            ' gives False.
                                            isRecursive = viewSchema.Attributes("Scope").Value.StartsWith("Recursive", StringComparison.InvariantCultureIgnoreCase)
                                        End If
                                        ' DefaultView only has to be present; its value is never
                                        ' read. A missing DisplayName or Name attribute throws
                                        ' here, and the view is logged and skipped.
                                        request.OnCollect(New ViewRequestResult(viewSchema.Attributes("DisplayName").Value, viewSchema.Attributes("Name").Value, viewSchema.HasAttribute("DefaultView"), isRecursive))
                                    End If
                                Catch viewError As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectView-CSOM", "Inner loop", viewError.Message)
                                End Try
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectView-CSOM", "Loading view", ex.Message)
                        End Try
                    Next
                Finally
                    If context IsNot Nothing Then
                        context.Dispose()
                    End If
                End Try

            Else

                Try
                    viewService = New Pelvera.SharePoint.Remoting.ViewManagement.Views()

                    Dim extendedViewElement As XmlElement = Nothing
                    Dim viewElement As XmlElement = Nothing

                    ' The service endpoint is built from the request's site URL. The default
                    ' Credentials are set first, and then the manager's configuration for that URL
                    ' is applied to the proxy.
                    viewService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.SPWebServiceManagementName.View)
                    viewService.Credentials = Credentials
                    Me._manager.AssociateCredentialConfiguration(viewService, request.Url)
                    viewCollectionNode = viewService.GetViewCollection(request.ListGuid.ToString())

                    ' In both loops below, each child of the returned node is assigned to an
                    ' XmlElement variable and handled like the CSOM schema root above.
                    If extendedResult Then
                        For Each extendedViewElement In viewCollectionNode
                            Try
                                request.OnCollect(New ViewRequestResultEx(extendedViewElement))
                            Catch extendedError As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectView", "Inner loop extended result", extendedError.Message)
                            End Try
                        Next
                    Else
                        For Each viewElement In viewCollectionNode
                            Try
                                If Not (viewElement.HasAttribute("Hidden") AndAlso CBool(viewElement.Attributes("Hidden").Value)) Then
                                    Dim isRecursive As Boolean = False
                                    If viewElement.HasAttribute("Scope") Then
                                        isRecursive = viewElement.Attributes("Scope").Value.StartsWith("Recursive", StringComparison.InvariantCultureIgnoreCase)
                                    End If
                                    request.OnCollect(New ViewRequestResult(viewElement.Attributes("DisplayName").Value, viewElement.Attributes("Name").Value, viewElement.HasAttribute("DefaultView"), isRecursive))
                                End If
                            Catch viewError As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectView", "Inner loop", viewError.Message)
                            End Try
                        Next
                    End If
                Catch ex As SoapException
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectView", ex.Message, If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message))
                    Throw New RemotingException("CollectView failed", ex)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectView", ex.Message)
                Finally
                    ' The proxy is disposed on every path, including the rethrow.
                    If viewService IsNot Nothing Then
                        viewService.Dispose()
                        viewService = Nothing
                    End If
                End Try

            End If
        End Sub

#End Region

#Region "Request - List Item Collection"

        ''' <summary>
        ''' Runs one item collection with its own collector, recorded in _currentCollector. Errors are logged
        ''' with the inner exception's message and stack trace, not rethrown.
        ''' </summary>
        Friend Sub CollectListItems(ByVal request As Pelvera.SharePoint.Remoting.RequestManagement.IListItemCollectRequest, _
                                    Optional ByVal includeDetails As Boolean = True, _
                                    Optional ByVal extendedResult As Boolean = False)
            Dim collector As ListItemCollector = Nothing
            Try
                ' includeDetails is passed through, and no shared cache is given, so this
                ' collector works alone.
                collector = New ListItemCollector(Me._manager, request, includeDetails, Nothing)
                ' The collector is recorded before Collect, so other members can reach it while it
                ' runs. If cancellation was already requested, it is still created and recorded,
                ' but Collect is skipped.
                Me._currentCollector = collector
                If Not Me._manager.CancelRequested Then
                    collector.Collect()
                End If
            Catch ex As Exception
                ' Besides ex.Message, only the inner exception's message and stack trace are
                ' logged; without an inner exception both are logged as empty strings.
                Dim innerMessage As String = String.Empty
                Dim innerStackTrace As String = String.Empty
                If ex.InnerException IsNot Nothing Then
                    innerMessage = ex.InnerException.Message
                    innerStackTrace = ex.InnerException.StackTrace
                End If
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItem", ex.Message, innerMessage, innerStackTrace)
            Finally
                If Not collector Is Nothing Then
                    ' A collector whose ID is in _suspendedCollectors is left undisposed and stays usable after this
                    ' method returns. Every other collector is disposed here.
                    If Me._suspendedCollectors.ContainsKey(collector.CollectorID) Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItem", collector.CollectorID, "Detected as suspended, then dispose is skipped")
                    Else
                        collector.Dispose()
                        collector = Nothing
                    End If
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Works like CollectListItems, but always with details and through the shared
        ''' _listSchemaCache. The collector is not recorded in _currentCollector, and it is always
        ''' disposed, whether or not it is suspended.
        ''' </summary>
        Friend Sub CollectListItemsShared(ByVal request As Pelvera.SharePoint.Remoting.RequestManagement.IListItemCollectRequest)
            Dim collector As ListItemCollector = Nothing

            Try
                ' The cache is built on first use with the same manager and then kept for later
                ' calls on this instance.
                If Me._listSchemaCache Is Nothing Then
                    Me._listSchemaCache = New ListItemCollectorCache(Me._manager)
                End If
                collector = New ListItemCollector(Me._manager, request, True, Me._listSchemaCache)
                If Not Me._manager.CancelRequested Then
                    collector.Collect()
                End If
            Catch ex As Exception
                Dim innerMessage As String = String.Empty
                Dim innerStackTrace As String = String.Empty
                If ex.InnerException IsNot Nothing Then
                    innerMessage = ex.InnerException.Message
                    innerStackTrace = ex.InnerException.StackTrace
                End If
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItem", ex.Message, innerMessage, innerStackTrace)
            Finally
                If Not collector Is Nothing Then
                    collector.Dispose()
                    collector = Nothing
                End If
            End Try
        End Sub

#End Region

#Region "Request - Version Collection"

        ''' <summary>
        ''' Returns the summed size attribute of every result element, divided by 1024 twice, and
        ''' sets versionCount to one less than the number of results. Example: three results with
        ''' sizes 1048576, 524288 and 524288 give 2.0 and versionCount 2.
        ''' </summary>
        Friend Function GetFileVersionsSize(ByVal webUrl As String, ByVal fileUrl As String, ByRef versionCount As Integer) As Double
            Dim versionService As Versions = Nothing
            Dim versionsElement As XmlElement = Nothing

            Dim resultNodes As XmlNodeList

            ' These zero defaults are what the caller gets when a non-SOAP error is logged and
            ' swallowed, because versionsElement then stays Nothing.
            GetFileVersionsSize = 0.0
            versionCount = 0

            Try
                versionService = New Versions()

                versionService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.Version)
                versionService.Credentials = Me.Credentials
                Me._manager.AssociateCredentialConfiguration(versionService, webUrl)
                versionsElement = versionService.GetVersions(fileUrl)
            Catch ex As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectFileVersions", ex.Message, If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message), webUrl, fileUrl)
                ' A SOAP fault is rethrown wrapped, so in that case versionCount keeps the zero
                ' set above and no size is returned.
                Throw New RemotingException("CollectFileVersions failed: ", ex)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectFileVersions", ex.Message, webUrl, fileUrl)
            Finally
                If versionService IsNot Nothing Then
                    versionService.Dispose()
                    versionService = Nothing
                End If
            End Try

            If versionsElement IsNot Nothing Then
                resultNodes = versionsElement.GetElementsByTagName("result")

                ' With no result elements, versionCount becomes -1; with one result, it is 0.
                versionCount = resultNodes.Count - 1

                For Each resultNode As XmlNode In resultNodes
                    ' 0.0 is passed as the fallback for a result without a size attribute.
                    GetFileVersionsSize += SPUtility.GetAttributeValueAsDouble("size", resultNode, 0.0) / 1024.0 / 1024.0
                Next
            End If

            Return GetFileVersionsSize

        End Function

        ''' <summary>
        ''' Fetches the version history of request.RelativeUrl and reports each result element
        ''' through OnCollect. When the item's _UIVersionString field yields as many versions as the
        ''' service returned, matching results first get their createdRaw and createdBy attributes
        ''' set from that field data.
        ''' </summary>
        Friend Sub CollectFileVersions(ByVal request As Pelvera.SharePoint.Remoting.RequestManagement.IVersionCollectRequest)
            Dim versionService As Versions = Nothing
            Dim versionsElement As XmlElement = Nothing

            Try
                versionService = New Versions()

                versionService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.SPWebServiceManagementName.Version)
                versionService.Credentials = Credentials
                Me._manager.AssociateCredentialConfiguration(versionService, request.Url)
                ' A non-SOAP failure here is logged and leaves versionsElement Nothing, so the
                ' block below reports nothing.
                versionsElement = versionService.GetVersions(request.RelativeUrl)
            Catch ex As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectFileVersions", ex.Message, If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message), _
                                                         request.Url, request.RelativeUrl, request.ServerRelativeUrl, request.ItemID)
                Throw New RemotingException("CollectFileVersions failed: ", ex)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectFileVersions", _
                                                         ex.Message, request.Url, request.RelativeUrl, request.ServerRelativeUrl, request.ItemID)
            Finally
                If versionService IsNot Nothing Then
                    versionService.Dispose()
                    versionService = Nothing
                End If
            End Try

            Try
                If versionsElement IsNot Nothing Then
                    Dim relativePath As String = HttpRequestManager.GetRelativeTreeLocation(request.RelativeUrl)
                    If relativePath.StartsWith(request.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                        relativePath = relativePath.Substring(request.ServerRelativeUrl.Length)
                    End If
                    If relativePath.StartsWith("/", StringComparison.InvariantCultureIgnoreCase) Then
                        relativePath = relativePath.Substring(1)
                    End If

                    Dim resultNodes As XmlNodeList = versionsElement.GetElementsByTagName("result")
                    Dim versionAttributeName As String = "version"

                    Dim properties As Hashtable = New Hashtable()

                    Dim versionDetails As Dictionary(Of String, q) = Nothing

                    Dim listItemVersionsElement As XmlElement = Nothing

                    Try
                        ' The field data is looked up by list GUID and item ID. Any failure in
                        ' this block is logged, and the versions are still reported, only without
                        ' the added data.
                        listItemVersionsElement = CollectListItemFieldValue(request.Url, request.ListGuid, request.ItemID, "_UIVersionString")

                        If listItemVersionsElement IsNot Nothing Then

                            Dim listItemVersionNodes As XmlNodeList = listItemVersionsElement.GetElementsByTagName("Version")

                            ' The details are used only when both lists have the same length; if
                            ' they differ, versionDetails stays Nothing and no result element is
                            ' changed.
                            If resultNodes.Count = listItemVersionNodes.Count Then
                                versionDetails = New Dictionary(Of String, q)()

                                For Each listItemVersion As XmlElement In listItemVersionNodes

                                    Dim editor As String = String.Empty

                                    Try

                                        If listItemVersion.HasAttribute("Editor") Then
                                            editor = listItemVersion.Attributes("Editor").Value

                                            ' If parsing fails, the catch resets editor to an
                                            ' empty string, and the version is still added below.
                                            editor = SPUtility.ParseUserValueFromListItemVersionResult(editor)

                                        End If

                                    Catch ex As Exception
                                        editor = String.Empty
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectFileVersions", "Parsing user value", editor, ex.Message)
                                    End Try

                                    ' Keys are _UIVersionString labels such as 2.0. A missing
                                    ' attribute or a repeated label throws and ends this loop
                                    ' through the outer catch, and the entries added so far are
                                    ' kept.
                                    versionDetails.Add(listItemVersion.Attributes("_UIVersionString").Value, _
                                                       New q(editor, listItemVersion.Attributes("Modified").Value))

                                Next
                            End If
                        End If

                    Catch ex As Exception
                        'Ignore errors and continue to collect versions as usual
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectFileVersions", "Gather createdRawForVersion dictionary", ex.Message)
                    End Try

                    For Each versionElement As XmlElement In resultNodes
                        Try

                            If versionElement.HasAttribute(versionAttributeName) Then

                                Dim versionLabel As String = versionElement.Attributes(versionAttributeName).Value
                                ' Removing @ lets a service label such as @3.0 match the key 3.0
                                ' built from the field data.
                                versionLabel = versionLabel.Replace("@", String.Empty)

                                ' Results whose label has no matching field version keep the
                                ' attributes the service returned.
                                If versionDetails IsNot Nothing AndAlso versionDetails.ContainsKey(versionLabel) Then

                                    If versionElement.HasAttribute("createdRaw") Then
                                        ' createdRaw is set to the Modified text of the matching
                                        ' field version, replacing any value from the service, or
                                        ' it is added when the service sent none.
                                        versionElement.Attributes("createdRaw").Value = versionDetails(versionLabel).Modified
                                    Else
                                        Dim createdRawAttribute As XmlAttribute = versionElement.OwnerDocument.CreateAttribute("createdRaw")
                                        createdRawAttribute.Value = versionDetails(versionLabel).Modified
                                        versionElement.Attributes.Append(createdRawAttribute)
                                    End If

                                    ' The editor parsed from the field data becomes createdBy,
                                    ' even when it is empty, unless the vti_modifiedby fallback
                                    ' below supplies a value.
                                    Dim rawEditor As String = versionDetails(versionLabel).Editor

                                    If (String.IsNullOrWhiteSpace(rawEditor) AndAlso properties IsNot Nothing AndAlso properties.ContainsKey("vti_modifiedby")) Then
                                        rawEditor = HttpRequestManager.ReturnLookupId(CStr(properties("vti_modifiedby")))
                                    End If

                                    If (versionElement.HasAttribute("createdBy")) Then
                                        versionElement.Attributes("createdBy").Value = rawEditor
                                    Else
                                        Dim createdByAttribute As XmlAttribute = versionElement.OwnerDocument.CreateAttribute("createdBy")
                                        createdByAttribute.Value = rawEditor
                                        versionElement.Attributes.Append(createdByAttribute)
                                    End If
                                End If
                            End If

                            ' Every result element is reported, whether it was changed or not,
                            ' together with the same properties table; an error on one element is
                            ' logged and the loop goes on to the next.
                            request.OnCollect(New VersionRequestResult(versionElement, properties))
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectFileVersions", "Processing version XML element", _
                                                                     request.Url, request.ServerRelativeUrl, request.RelativeUrl, ex.Message)
                        End Try
                    Next

                    resultNodes = Nothing
                End If
            Catch ex As Exception
                ' This catch covers errors outside the per-element handling; it logs them and does
                ' not rethrow.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectFileVersions", _
                                                         request.Url, request.ServerRelativeUrl, request.RelativeUrl, ex.Message)
            End Try

        End Sub

#End Region

    End Class
End Namespace
