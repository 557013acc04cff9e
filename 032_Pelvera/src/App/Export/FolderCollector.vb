' Walks a remote list or folder and reports each file and folder found, with the column values
' named in the export request, to the ItemCollected delegate. TryOpenList resolves an address to a
' list and a starting folder, and CollectContent then queues one files request and one folder
' request for a relative path on the request manager. Each queued collector gets results in
' OnCollect, reads the requested columns from the first metadata row and reports either the full
' address or a shortened one. The folder collector calls CollectContent again for each folder it
' reports on, so the walk goes down level by level unless Traversal is CurrentLevel. The site
' context and current list opened by TryOpenList are shared with the collectors, so the context is
' released only when no walk was started.
Imports Microsoft.VisualBasic
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.SharePoint.Remoting.UI.Utilities
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports SPRemoting = Pelvera.SharePoint.Remoting


Namespace App.Export

    ''' <summary>
    ''' Opens a list or folder by address and queues two remote requests per folder, one for files
    ''' and one for subfolders. The nested collectors handle the results and raise ItemCollected
    ''' with an address and the requested column values, in the order of requestSettings.Files
    ''' for files and requestSettings.Folders for folders.
    ''' </summary>
    Friend Class FolderCollector

        ''' <summary>
        ''' Callers assign BusyChanged as a plain delegate field, not through an event, so a new
        ''' assignment replaces any earlier handler.
        ''' </summary>
        Public Delegate Sub EnabledHandler(ByVal enabled As Boolean)
        Public BusyChanged As FolderCollector.EnabledHandler

        ''' <summary>
        ''' ItemCollected is invoked by both nested collectors without a null check, so it must be
        ''' set before any queued request returns results; columnValueCollection holds one value per
        ''' requested column, in request order.
        ''' </summary>
        Public Delegate Sub ItemCollectedHandler(ByVal url As String, ByVal columnValueCollection As ArrayList)
        Public ItemCollected As FolderCollector.ItemCollectedHandler

        ''' <summary>
        ''' Filled in only by TryOpenList when the request names no file columns; nothing in the
        ''' walk reads it to limit how deep it goes.
        ''' </summary>
        Private depthValue As Integer
        ''' <summary>
        ''' Replaced on each TryOpenList call; CollectContent and the nested collectors queue on, or
        ''' call ZYKeJ on, whichever instance is current.
        ''' </summary>
        Private manager As g.RequestManager = Nothing
        ''' <summary>
        ''' Each FolderContentCollector copies this reference when it is built, so it has to stay
        ''' open while requests are still pending.
        ''' </summary>
        Private siteContext As f.SiteContext = Nothing
        ''' <summary>
        ''' CollectContent reads currentList and currentFolder to build each collector, so calling
        ''' it before a successful TryOpenList fails with a null reference.
        ''' </summary>
        Private currentList As f.ListInfo = Nothing
        Private currentFolder As f.FolderInfo = Nothing
        ''' <summary>
        ''' Starts as the process's default credentials; the constructor builds its first manager
        ''' with this value and only then overwrites it with request.Credentials, which TryOpenList
        ''' uses for its own manager.
        ''' </summary>
        Private credentials As System.Net.NetworkCredential = CType(System.Net.CredentialCache.DefaultCredentials, System.Net.NetworkCredential)
        Private ownerForm As System.Windows.Forms.Form = Nothing
        ''' <summary>
        ''' When false, both collectors stop reporting and call manager.ZYKeJ for their request type
        ''' instead.
        ''' </summary>
        Private collectFoldersValue As Boolean = True
        ''' <summary>
        ''' Overwritten with data.etb by every collector result, so it holds the value from
        ''' whichever result arrived last.
        ''' </summary>
        Private progressValue As Double
        Private requestSettings As ExportRequest
        ''' <summary>
        ''' Written only by the catch blocks of TryOpenList and never cleared there, so after a
        ''' later success it still holds the last failure's text.
        ''' </summary>
        Private errorMessageValue As String = String.Empty
        Private currentViewValue As f.ViewFieldCollection = Nothing


        Public Sub New(ByVal request As ExportRequest, ByVal parentForm As System.Windows.Forms.Form)
            requestSettings = request

            ' This manager uses parentForm, while TryOpenList builds its replacement with
            ' ownerForm.
            manager = New g.RequestManager(credentials, et.bti(), StsProvider.Default, parentForm)

            credentials = request.Credentials
        End Sub

        ''' <summary>
        ''' Returns True when the address resolves to a list or folder. With file columns requested,
        ''' True means the walk has been queued and results arrive later through ItemCollected; with
        ''' none, only CurrentView and Depth are loaded. Any failure returns False, with the reason
        ''' in ErrorMessage.
        ''' </summary>
        Public Function TryOpenList(ByVal url As String) As Boolean

            Dim opened As Boolean = False
            Dim remoteItem As g.RemoteObject = Nothing
            Dim objectType As RemoteObjectType
            Dim serverUrl As String = g.RequestManager.jh(url)

            remoteItem = Nothing
            ' objectType is reset to Unknown so the Select below falls to Case Else unless ayy
            ' reports a list or a folder.
            objectType = RemoteObjectType.Unknown

            Try
                manager = New g.RequestManager(credentials, et.bti(), StsProvider.Default, ownerForm)

                ' The address from RequestManager.jh is passed both to ji and to ayy, so context
                ' and object come from the same address.
                Me.siteContext = manager.ji(serverUrl, "")

                remoteItem = CType(siteContext.ayy(serverUrl, objectType), g.RemoteObject)

                ' A list starts the walk at its root folder; a folder starts at itself and takes
                ' its containing list for the list key and metadata.
                Select Case objectType
                    Case RemoteObjectType.List
                        Me.currentList = CType(remoteItem, f.ListInfo)
                        Me.currentFolder = currentList.RootFolder
                    Case RemoteObjectType.Folder
                        currentFolder = CType(remoteItem, f.FolderInfo)
                        Me.currentList = currentFolder.ContainingList
                    Case Else
                        currentFolder = Nothing
                        currentList = Nothing
                End Select

                ' Collect folder items and files
                Dim columnValues As New ArrayList
                ' Because And evaluates both sides, requestSettings.Files must be non-null even
                ' when no folder was found.
                If Not (currentFolder Is Nothing) And requestSettings.Files.Count <> 0 Then
                    currentViewValue = currentList.ezt
                    ' The file collector builds its query and reads row values from the names in
                    ' Files, and the folder collector from the names in Folders.
                    ' BusyChanged is called without a null check, so it must be assigned before
                    ' TryOpenList runs with a non-empty Files.
                    BusyChanged.Invoke(True)
                    ' The folder's ezh becomes the relative path of the first level; deeper levels
                    ' use each folder's ItemUrl.
                    CollectContent(currentFolder.ezh)
                    opened = True
                ElseIf Not (currentFolder Is Nothing) And requestSettings.Files.Count = 0 Then
                    ' With no file columns no request is queued; only the list's view fields and
                    ' aTHRC are stored for the caller.
                    CurrentView = currentList.ezt
                    Depth = currentList.aTHRC
                    opened = True
                Else
                    ' Neither a list nor a folder was found, so opened stays False and
                    ' ErrorMessage is left unchanged.
                    MessageBox.Show(i.ResourceText.dvk(), AppLogger.GetErrorLogWriter().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            Catch ex As f.RemoteException
                ' For remote errors the text is taken from the SOAP fault detail first, then the
                ' inner exception, then this exception; this case shows no dialog and writes no
                ' log, unlike the two catches below.
                If ex.InnerException IsNot Nothing Then
                    If TypeOf ex.InnerException Is System.Web.Services.Protocols.SoapException Then
                        Me.errorMessageValue = CType(ex.InnerException, System.Web.Services.Protocols.SoapException).Detail.InnerText
                    Else
                        Me.errorMessageValue = ex.InnerException.Message
                    End If
                Else
                    Me.errorMessageValue = ex.Message
                End If
            Catch wex As System.Net.WebException
                ' Network failures are recorded, shown to the user and logged with the same
                ' message text.
                Me.errorMessageValue = wex.Message
                MessageBox.Show(wex.Message, AppLogger.GetErrorLogWriter().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                AppLogger.GetErrorLogWriter().WriteToLog(i.ResourceText.dvl(), i.ResourceText.dvm(), wex.Message)
            Catch ex As Exception
                Me.errorMessageValue = ex.Message
                MessageBox.Show(ex.Message, AppLogger.GetErrorLogWriter().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                AppLogger.GetErrorLogWriter().WriteToLog(i.ResourceText.dvl(), i.ResourceText.dvm(), ex.Message)
            Finally
                ' The context is kept while a walk runs, since the folder collectors queued by
                ' CollectContent copy it in their constructors, including those queued later.
                If Me.siteContext IsNot Nothing AndAlso Not (opened AndAlso requestSettings.Files.Count <> 0) Then
                    ' Dispose runs before wxWqTZ, and clearing the field lets the next TryOpenList
                    ' start from a fresh context.
                    siteContext.Dispose()
                    siteContext.wxWqTZ()
                    siteContext = Nothing
                End If
            End Try

            Return opened
        End Function

        Public Property Depth() As Integer
            Get
                Return depthValue
            End Get
            Set(ByVal value As Integer)
                depthValue = value
            End Set
        End Property

        Public Property CurrentView() As f.ViewFieldCollection
            Get
                Return currentViewValue
            End Get
            Set(ByVal value As f.ViewFieldCollection)
                currentViewValue = value
            End Set
        End Property

        ''' <summary>
        ''' Scans fields for the first entry whose ewt matches fieldName, ignoring case with
        ''' invariant rules, and returns its V5SPPZ; with no match the name comes back unchanged.
        ''' </summary>
        Private Function GetFieldDisplayName(ByVal fields As f.ViewFieldCollection, ByVal fieldName As String) As String

            Try
                Dim field As f.ViewField
                For Each field In fields
                    If String.Equals(fieldName, field.ewt, StringComparison.InvariantCultureIgnoreCase) Then
                        fieldName = field.V5SPPZ
                        Exit For
                    End If
                Next
            Catch ex As Exception
                ' An exception during the scan is logged and whatever fieldName holds at that
                ' point is returned.
                AppLogger.GetErrorLogWriter().WriteToLog(i.ResourceText.dvi(), i.ResourceText.dvj(), ex.Message)
            End Try

            Return fieldName
        End Function

        ''' <summary>
        ''' Both requests use currentFolder.T6gC8Z.fdd as the web address and currentList.faq as the
        ''' list key, so each level of the walk targets the same web and list and only the relative
        ''' path changes; New Guid throws if faq is not in GUID format.
        ''' </summary>
        Public Sub CollectContent(ByVal relativePath As String)
            QueueFilesOnly(relativePath)
            QueueFolderContent(relativePath)
        End Sub

        Private Sub QueueFolderContent(ByVal relativePath As String)
            manager.jd(RequestType.CollectFolderContent, New FolderCollector.FolderContentCollector(Me, currentFolder.T6gC8Z.fdd, relativePath, New Guid(currentList.faq)), False)
        End Sub

        Private Sub QueueFilesOnly(ByVal relativePath As String)
            manager.jd(RequestType.CollectFilesOnly, New FolderCollector.FilesOnlyCollector(Me, currentFolder.T6gC8Z.fdd, relativePath, New Guid(currentList.faq)), False)
        End Sub

        Public ReadOnly Property ErrorMessage() As String
            Get
                Return errorMessageValue
            End Get
        End Property

        Public Property Progress() As Double
            Get
                Return progressValue
            End Get
            Set(ByVal value As Double)
                progressValue = value
            End Set
        End Property

        Public Property CollectFolders() As Boolean
            Get
                Return collectFoldersValue
            End Get
            Set(ByVal value As Boolean)
                collectFoldersValue = value
            End Set
        End Property

        ''' <summary>
        ''' Answers the manager's folder request for one relative path, reports each folder row and
        ''' queues the next level below it.
        ''' </summary>
        Private Class FolderContentCollector
            Implements g.IItemCollector

            Private webUrl As String = String.Empty

            Private listId As Guid = Guid.Empty

            Private queryValue As f.QueryInfo = Nothing

            Private relativeUrlValue As String = String.Empty

            Private itemCount As Integer = 0

            Private ownerCollector As FolderCollector

            Private itemIndex As Integer = 0

            Private fieldBuilder As New System.Text.StringBuilder

            Private siteContext As f.SiteContext = Nothing

            Private currentList As f.ListInfo = Nothing

            Friend Sub New(ByVal owner As FolderCollector, ByVal webAddress As String, ByVal folderPath As String, ByVal listKey As Guid)
                MyBase.New()
                ownerCollector = owner
                ' Context and list are taken from the owner now, so a later TryOpenList does not
                ' change what this collector uses.
                Me.siteContext = ownerCollector.siteContext
                Me.currentList = ownerCollector.currentList
                fieldBuilder = New System.Text.StringBuilder
                Me.webUrl = webAddress
                relativeUrlValue = folderPath
                listId = listKey

                queryValue = New f.QueryInfo()
                ' The query text depends on the server's version family: one resource string for
                ' SharePoint 2010 and another for any other version.
                If siteContext.fdg.fck = SPRemoting.SPVersionFamily.SharePoint2010 Then
                    queryValue.TT5nA = i.ResourceText.dvg()
                Else
                    queryValue.TT5nA = i.ResourceText.dvh()
                End If
                For Each fieldName As String In ownerCollector.requestSettings.Folders
                    ' One entry is added per requested column, in the same order as Folders. An
                    ' empty Folders list leaves the field list empty.
                    fieldBuilder.Append(i.ResourceText.cuk() & fieldName & i.ResourceText.dvd())
                Next
                queryValue.ViewFields = fieldBuilder.ToString
                queryValue.fcg = False
            End Sub

            ''' <summary>
            ''' Each result passes through this order: progress is updated, the folder row is
            ''' reported unless Traversal is AllItems, then CollectContent queues the folder's own
            ''' content unless Traversal is CurrentLevel.
            ''' </summary>
            Public Sub OnCollect(ByVal result As g.CollectResult) Implements g.IItemCollector.OnCollect
                Dim data As g.CollectResultData = CType(result, g.CollectResultData)

                Dim folder As f.FolderInfo = Nothing

                Dim columnValues As New ArrayList

                ownerCollector.Progress = data.etb

                Try
                    If ownerCollector.collectFoldersValue Then
                        ' Only results whose etn is true are handled; any other result only
                        ' updates Progress.
                        If data.etn Then
                            ' Under AllItems folders themselves are not reported, but the walk
                            ' still goes into them below.
                            If ownerCollector.requestSettings.Traversal <> TraversalOptions.AllItems Then
                                For Each fieldName As String In ownerCollector.requestSettings.Folders
                                    ' If a requested column cannot be read from the first row, the
                                    ' catch logs it and both reporting and the walk into this
                                    ' folder are skipped for this result.
                                    columnValues.Add(data.MetadataTable.Rows(0)(fieldName))
                                Next
                                ' asd builds a folder object from eto and ItemUrl only to read its
                                ' address; the Finally disposes it.
                                folder = ownerCollector.currentList.asd(data.eto, data.ItemUrl)

                                If ownerCollector.requestSettings.Export = ExportOptions.AbsoluteURL Then
                                    ownerCollector.ItemCollected.Invoke(folder.ezl, columnValues)

                                ElseIf ownerCollector.requestSettings.Export = ExportOptions.BaseURL Then
                                    ' The address is cut before the last occurrence of the byn
                                    ' resource text; if that text starts at index 20, the first 20
                                    ' characters are reported. If it is absent, LastIndexOf gives
                                    ' -1, Substring throws and the catch logs it.
                                    ownerCollector.ItemCollected.Invoke(folder.ezl.Substring(0, folder.ezl.LastIndexOf(i.ResourceText.byn())), columnValues)

                                End If
                            End If
                            If ownerCollector.requestSettings.Traversal <> TraversalOptions.CurrentLevel Then
                                ' The folder's ItemUrl becomes the relative path of the next level
                                ' down.
                                ownerCollector.CollectContent(data.ItemUrl)
                            End If
                        End If
                    Else
                        ' With folder collection switched off the result is dropped and ZYKeJ is
                        ' called for the folder request type.
                        ownerCollector.manager.ZYKeJ(RequestType.CollectFolderContent)
                    End If
                Catch ex As Exception
                    AppLogger.GetErrorLogWriter().WriteToLog(i.ResourceText.dve(), i.ResourceText.dvf(), ex.Message)
                Finally
                    ' The Finally disposes the folder whether reporting succeeded or threw.
                    If folder IsNot Nothing Then
                        folder.Dispose()
                        folder = Nothing
                    End If
                End Try
            End Sub

            Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements g.IItemCollector.OnEndCollect

            End Sub

            ''' <summary>
            ''' True here, while FilesOnlyCollector returns False for the same request path.
            ''' </summary>
            Public ReadOnly Property CollectFolderOnly() As Boolean Implements g.IItemCollector.CollectFolderOnly
                Get
                    Return True
                End Get
            End Property

            Public Sub OnPrepareCollect() Implements g.IItemCollector.OnPrepareCollect
                ' itemCount is reset before each collection.
                itemCount = 0
            End Sub

            Public ReadOnly Property RelativeUrl() As String Implements g.IItemCollector.RelativeUrl
                Get
                    Return relativeUrlValue
                End Get
            End Property

            ''' <summary>
            ''' No stored view is used; the fields and query come from ViewQuery.
            ''' </summary>
            Public ReadOnly Property ViewGuid() As Guid Implements g.IItemCollector.ViewGuid
                Get
                    Return Guid.Empty
                End Get
            End Property

            Public ReadOnly Property ViewQuery() As f.QueryInfo Implements g.IItemCollector.ViewQuery
                Get
                    Return queryValue
                End Get
            End Property

            Public ReadOnly Property ListGuid() As Guid Implements g.IItemCollector.ListGuid
                Get
                    Return listId
                End Get
            End Property

            Public ReadOnly Property Url() As String Implements g.IItemCollector.Url
                Get
                    Return webUrl
                End Get
            End Property

            Public ReadOnly Property CollectResultType() As RequestResultType Implements g.IItemCollector.CollectResultType
                Get
                    Return RequestResultType.DataRow
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Answers the files request for one relative path; unlike the folder collector it keeps no
        ''' copy of the context, reads the owner's currentList when results arrive and uses one
        ''' query regardless of server version.
        ''' </summary>
        Private Class FilesOnlyCollector
            Implements g.IItemCollector

            Private ownerCollector As FolderCollector

            Private webUrl As String = String.Empty

            Private relativeUrlValue As String = String.Empty

            Private listId As Guid = Guid.Empty

            Private queryValue As f.QueryInfo = Nothing

            Private itemCount As Integer = 0

            Private itemIndex As Integer = 0

            Private fieldBuilder As New System.Text.StringBuilder

            Friend Sub New(ByVal owner As FolderCollector, ByVal webAddress As String, ByVal folderPath As String, ByVal listKey As Guid)
                MyBase.New()
                ownerCollector = owner
                webUrl = webAddress
                relativeUrlValue = folderPath
                listId = listKey
                fieldBuilder = New System.Text.StringBuilder
                queryValue = New f.QueryInfo()
                queryValue.TT5nA = i.ResourceText.dvc()
                ' Files gives the query fields here, just as Folders does for the folder
                ' collector, and the same order is used to read values back.
                For Each fieldName As String In ownerCollector.requestSettings.Files
                    fieldBuilder.Append(i.ResourceText.cuk() & fieldName & i.ResourceText.dvd())
                Next
                queryValue.ViewFields = fieldBuilder.ToString
                queryValue.fcg = False
            End Sub

            Public Sub OnCollect(ByVal result As g.CollectResult) Implements g.IItemCollector.OnCollect
                Dim data As g.CollectResultData = CType(result, g.CollectResultData)

                Dim fileItem As f.FileItemInfo = Nothing

                Dim columnValues As New ArrayList

                ownerCollector.Progress = data.etb

                Try
                    ' Both conditions are evaluated because of And; with folder collection off or
                    ' Traversal set to AllFolders, files are not reported and ZYKeJ is called for
                    ' the files request type.
                    If ownerCollector.collectFoldersValue And ownerCollector.requestSettings.Traversal <> TraversalOptions.AllFolders Then
                        ' ItemID must convert to Integer. If it does not, the cast throws and this
                        ' file is only logged.
                        fileItem = ownerCollector.currentList.ase(data.eto, data.ItemUrl, CType(data.ItemID, Integer))

                        ' Values are read from the first metadata row by column name, so a missing
                        ' column throws and the file is only logged.
                        For Each fieldName As String In ownerCollector.requestSettings.Files
                            columnValues.Add(data.MetadataTable.Rows(0)(fieldName))
                        Next

                        If ownerCollector.requestSettings.Export = ExportOptions.AbsoluteURL Then
                            ' AbsoluteURL reports the file's fbl, while BaseURL reports its parent
                            ' folder's ezl.
                            ownerCollector.ItemCollected.Invoke(fileItem.fbl, columnValues)
                        ElseIf ownerCollector.requestSettings.Export = ExportOptions.BaseURL Then
                            ' For a file, the base address is taken from ParentFolder.ezl rather than
                            ' cut from the file's own address.
                            ownerCollector.ItemCollected.Invoke(fileItem.ParentFolder.ezl, columnValues)
                        End If
                    Else
                        ownerCollector.manager.ZYKeJ(RequestType.CollectFilesOnly)
                    End If
                Catch ex As Exception
                    AppLogger.GetErrorLogWriter().WriteToLog(i.ResourceText.cac(), i.ResourceText.dvb(), ex.Message)
                Finally
                    ' The file object from ase is disposed here even if reading columns or
                    ' invoking ItemCollected threw.
                    If fileItem IsNot Nothing Then
                        fileItem.Dispose()
                        fileItem = Nothing
                    End If
                End Try
            End Sub

            Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements g.IItemCollector.OnEndCollect

            End Sub

            Public ReadOnly Property CollectFolderOnly() As Boolean Implements g.IItemCollector.CollectFolderOnly

                Get
                    Return False
                End Get
            End Property

            Public Sub OnPrepareCollect() Implements g.IItemCollector.OnPrepareCollect
                itemCount = 0
            End Sub

            Public ReadOnly Property RelativeUrl() As String Implements g.IItemCollector.RelativeUrl
                Get
                    Return relativeUrlValue
                End Get
            End Property

            Public ReadOnly Property ViewGuid() As Guid Implements g.IItemCollector.ViewGuid
                Get
                    Return Guid.Empty
                End Get
            End Property

            Public ReadOnly Property ViewQuery() As f.QueryInfo Implements g.IItemCollector.ViewQuery
                Get
                    Return queryValue
                End Get
            End Property

            Public ReadOnly Property ListGuid() As Guid Implements g.IItemCollector.ListGuid
                Get
                    Return listId
                End Get
            End Property

            Public ReadOnly Property Url() As String Implements g.IItemCollector.Url
                Get
                    Return webUrl
                End Get
            End Property

            Public ReadOnly Property CollectResultType() As RequestResultType Implements g.IItemCollector.CollectResultType
                Get
                    Return RequestResultType.DataRow
                End Get
            End Property

        End Class

    End Class

End Namespace
