' Receives folder results from a list collection and turns each folder into an export row of the
' user's selected column values. The constructor builds the query settings from the server version
' and the selected columns, and the collector reads them back through the sink properties. All
' shared state lives in the export context: its settings, the current list, the collecting flag,
' the last status and the row store. Each completed result can also ask the context to collect
' that folder's subfolders, so the same listener handles every level of the walk.
Imports System.Text
Imports SiteManagement
Imports App.SharePointSync
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.UI.Utilities
Imports Pelvera.Windows.Application.Logging

Namespace FileRenaming
Public Class FolderCollector
    Implements ICollectListener


    Private _url As String = String.Empty
    Private _listGuid As Guid = Guid.Empty
    Private _viewQuery As ConnectionSettings = Nothing
    Private _relativeUrl As String = String.Empty
    Private _itemCount As Integer = 0
    Private _context As ExportContext
    Private _processedCount As Integer = 0
    Private _viewFields As StringBuilder = New StringBuilder

    Private _web As SharePointWeb = Nothing

    Private _list As ListDefinition = Nothing

    ''' <summary>
    ''' Web and list are taken from the context once, here, so a later change to the context's
    ''' current web is not seen by this collector.
    ''' </summary>
    Public Sub New(ByVal context As ExportContext, ByVal listUrl As String, ByVal folderRelativeUrl As String, ByVal listId As Guid)
        _context = context
        _web = _context.CurrentWeb
        _list = _context.CurrentList

        _viewFields = New StringBuilder
        _url = listUrl
        _relativeUrl = folderRelativeUrl
        _listGuid = listId

        _viewQuery = New ConnectionSettings
        ' The comparison is >=, so a 2013 server itself takes the first branch; the field name put
        ' into the template must use the naming that version expects.
        If _web.Version.ServerVersion >= SharePointServerVersion.SharePoint2013 Then
            'SharePoint 2013
            _viewQuery.SiteUrl = String.Format(ProjectText.FolderOnlyQueryInternalName, ProjectText.FileLeafRefInternalName)
        Else
            'SharePoint 2010 and lessthan
            _viewQuery.SiteUrl = String.Format(ProjectText.FolderOnlyQuery, ProjectText.FileLeafRef)
        End If

        ' Each selected column key becomes one field reference; keys Title and Author give
        ' start+Title+end followed by start+Author+end, in the dictionary's order.
        For Each kvp As KeyValuePair(Of String, String) In _context.Settings.SelectedColumns
            _viewFields.Append(ProjectText.FieldRefStart + kvp.Key + ProjectText.FieldRefEnd)
        Next
        _viewQuery.Domain = _viewFields.ToString
        _viewQuery.RetryOnError = False

    End Sub

    Public Sub OnCollect(ByVal result As CollectResult2) Implements IListCollectSink.OnCollect
        ' The cast sits outside the Try, so a result of another type raises to the caller instead
        ' of being logged.
        Dim resultData As CollectResultData = DirectCast(result, CollectResultData)
        ' The status is recorded first, even when collection has stopped or the result is
        ' incomplete.
        _context.LastStatus = resultData.Status

        Dim folderDocument As RemoteListItem = Nothing
        Dim columnValues As Dictionary(Of FieldDefinition, String)
        Try
            ' Once collecting is switched off, any further result only ends the folder-content
            ' request; an incomplete result while collecting does nothing.
            If _context.IsCollecting Then

                'Get the folder
                If resultData.WasCompleted Then


                    ' With AllItems traversal no row is added for the folder itself; only the
                    ' subfolder step below runs.
                    If _context.Settings.Traversal <> TraversalOptions.AllItems Then
                        ' Older servers use the three-argument overload, while 2013 and later pass
                        ' the result's item values and properties.
                        If _list.Context.Version.ServerVersion < SharePointServerVersion.SharePoint2013 Then
                            folderDocument = _context.CurrentList.MakeFolderReference(resultData.FolderUrl, resultData.FolderRelativeUrl, True)
                        Else
                            folderDocument = _context.CurrentList.MakeFolderReference(resultData.FolderUrl, resultData.FolderRelativeUrl, resultData.ItemValues, resultData.ItemProperties)
                        End If

                        'Fill column vaues

                        columnValues = New Dictionary(Of FieldDefinition, String)

                        ' For each selected column the first definition with the same name is
                        ' used, and Exit For stops the search there. Because selected keys are
                        ' unique, no definition is added to the dictionary twice.
                        For Each entry As KeyValuePair(Of String, String) In _context.Settings.SelectedColumns
                            For Each column As FieldDefinition In _context.Settings.Columns
                                If column.Name = entry.Key Then
                                    ' This version check uses the column's own site, not the list.
                                    ' Both branches look the value up by its RPC internal name and
                                    ' otherwise read the first data row by the plain key, which
                                    ' fails if the result has no rows.
                                    If column.Site.Version.ServerVersion > SharePointServerVersion.SharePoint2010 Then


                                        If folderDocument.ValuesByName IsNot Nothing Then
                                            columnValues.Add(column, CStr(folderDocument.ValuesByName(Pelvera.Windows.Application.Text.RpcText.GetRpcInternalName(entry.Key))))
                                        Else

                                            columnValues.Add(column, CStr(resultData.Data.Rows(0)(entry.Key)))

                                        End If

                                        Exit For

                                    Else

                                        If folderDocument.Request.FieldValues IsNot Nothing Then
                                            columnValues.Add(column, CStr(folderDocument.Request.FieldValues(Pelvera.Windows.Application.Text.RpcText.GetRpcInternalName(entry.Key))))
                                        Else
                                            columnValues.Add(column, CStr(resultData.Data.Rows(0)(entry.Key)))
                                        End If

                                        Exit For
                                    End If
                                End If
                            Next
                        Next

                        ' A URL option other than these two adds no row. BaseURL keeps the text
                        ' before the last separator; a URL with no separator gives Substring(0,
                        ' -1), which throws and is logged below.
                        If _context.Settings.UrlOption = ExportOptions.AbsoluteURL Then
                            _context.AddRow(folderDocument.AbsoluteUrl, columnValues)
                        ElseIf _context.Settings.UrlOption = ExportOptions.BaseURL Then
                            _context.AddRow(folderDocument.AbsoluteUrl.Substring(0, folderDocument.AbsoluteUrl.LastIndexOf(ProjectText.UrlSeparator)), columnValues)
                        End If

                    End If


                    'Collect nested folders
                    If _context.Settings.Traversal <> TraversalOptions.CurrentLevel Then
                        ' Every traversal option except CurrentLevel recurses into subfolders,
                        ' AllItems included.
                        _context.CollectSubFolders(resultData.FolderRelativeUrl)
                    End If

                    ' The Return still runs the Finally block, so the folder reference is disposed
                    ' on every path.
                    Return
                End If
            Else
                _context.RequestManager.EndRequest(RequestType.CollectFolderContent)
            End If
        Catch ex As Exception
            ' Only the message is logged and the exception is swallowed; if it occurs before the
            ' subfolder step, that folder's subfolders are not collected.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ProjectText.FolderCollectorSource, ProjectText.CommonFormsBLME1365, ex.Message)
        Finally
            If folderDocument IsNot Nothing Then
                folderDocument.Dispose()
                folderDocument = Nothing
            End If
        End Try
    End Sub

    Public Sub OnPrepareCollect(ByVal total As Integer) Implements IListCollectSink.OnPrepareCollect
    End Sub

    Public Sub OnEndCollect() Implements IListCollectSink.OnEndCollect
    End Sub


    Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements ICollectListener.OnEndCollect
    End Sub

    Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements ICollectListener.OnNotify
    End Sub


    Public ReadOnly Property CollectFolderOnly() As Boolean Implements IListCollectSink.CollectFolderOnly
        Get
            ' Tells the collector to deliver folders only, matching the folder query built in the
            ' constructor.
            Return True
        End Get
    End Property

    Public Sub OnPrepareCollect() Implements ICollectListener.OnPrepareCollect
        _itemCount = 0
    End Sub


    Public ReadOnly Property RelativeUrl() As String Implements IListCollectSink.RelativeUrl
        Get
            Return _relativeUrl
        End Get
    End Property


    Public ReadOnly Property ViewGuid() As System.Guid Implements IListCollectSink.ViewGuid
        Get
            ' No stored view is used; the query comes from ViewQuery instead.
            Return Guid.Empty
        End Get

    End Property


    Public ReadOnly Property ViewQuery() As ConnectionSettings Implements IListCollectSink.ViewQuery
        Get
            Return _viewQuery
        End Get
    End Property


    Public ReadOnly Property ListGuid() As System.Guid Implements IListCollectSink.ListGuid
        Get
            Return _listGuid
        End Get
    End Property


    Public ReadOnly Property Url() As String Implements IListCollectSink.Url
        Get
            Return _url
        End Get
    End Property

    Public ReadOnly Property CollectResultType() As RequestResultType Implements IListCollectSink.CollectResultType
        Get
            ' Data rows are requested because OnCollect falls back to reading
            ' resultData.Data.Rows(0).
            Return RequestResultType.DataRow
        End Get
    End Property

    Public Sub OnIgnore(ByVal result As CollectResult2) Implements ICollectListener.OnIgnore

    End Sub
End Class
End Namespace
