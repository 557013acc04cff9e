' Exports metadata from a SharePoint list or folder by turning a URL into a list and start folder,
' then queuing asynchronous collection requests. ConnectToSite connects, or reuses the cached web,
' and resolves the URL. It then either loads only the list's field collection and template, or
' calls GenerateList to queue an ItemRequest for files and items and a FolderRequest for
' subfolders. The request callbacks build a field-to-raw-value dictionary for each folder, item or
' version and pass it with a URL to FetchUrlHandler. The nested request classes read the outer
' instance's private state, so Settings must be assigned before ConnectToSite. Setting CanProceed
' to False makes the next callback cancel its request type.
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.Windows.Forms
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports System.Text
Imports System.Globalization
Imports System.Net
Imports Pelvera.SharePoint.Remoting.UI.Utilities
Imports System.Web.Services.Protocols
Imports System.Data
Namespace App.Export
Friend Class ListMetadataOrganizer

#Region "CallBack Handlers"
    ''' <summary>
    ''' Optional callback, invoked with True only in ConnectToSite and only just before GenerateList
    ''' queues requests; when it is Nothing the step is skipped.
    ''' </summary>
    Public enableStopButtonHandler As EnableStopButtonDelegate
    Delegate Sub EnableStopButtonDelegate(ByVal enabled As Boolean)

    ''' <summary>
    ''' Receives one call per exported folder, item or version, carrying the chosen URL and the
    ''' values keyed by SPField. The callbacks call it without a Nothing check, so it must be
    ''' assigned before a collection starts.
    ''' </summary>
    Public FetchUrlHandler As FetchUrlDelegate
    Delegate Sub FetchUrlDelegate(ByVal url As String, ByVal rawValueCollectoin As Dictionary(Of SPField, String))

#End Region
#Region " Private Members "
    ''' <summary>
    ''' Backing store for SourceTemplate; ConnectToSite fills it from the list's ServerTemplate only
    ''' on the metadata-only path.
    ''' </summary>
    Private SourceTempate As Integer
    ''' <summary>
    ''' Replaced whenever ConnectToSite opens a new connection; GenerateList's requests are sent
    ''' through it and FolderRequest cancels through it.
    ''' </summary>
    Private httpReqMgr As HttpRequestManager = Nothing
    ''' <summary>
    ''' Cached connection; a later ConnectToSite reuses it when the new URL starts with this web's
    ''' URL.
    ''' </summary>
    Private ClientWeb As SPWeb = Nothing
    ''' <summary>
    ''' Whatever GetRemoteObject returned for the requested URL; it is cast to SPList or SPFolder
    ''' according to ObjectType.
    ''' </summary>
    Private RemoteObj As IRemoteObject = Nothing
    ''' <summary>
    ''' Read after GetRemoteObject to choose between list handling, folder handling and failure.
    ''' </summary>
    Private ObjectType As RemoteObjectType = RemoteObjectType.Unknown
    ''' <summary>
    ''' List being exported; both nested request classes read it, FolderRequest as a copy taken at
    ''' construction and ItemRequest at callback time.
    ''' </summary>
    Private sorce As SPList = Nothing
    ''' <summary>
    ''' Starting folder, which is the list root for a list URL or the folder itself for a folder
    ''' URL; its ParentWeb.Url is the site URL for every request.
    ''' </summary>
    Private SourceFolder As SPFolder = Nothing
    ''' <summary>
    ''' Starts as the process default credentials and is replaced by the Settings setter; the
    ''' current value is used only when a new HttpRequestManager is created.
    ''' </summary>
    Private credential As NetworkCredential = CType(CredentialCache.DefaultCredentials, NetworkCredential)
    Private ownerForm As Form = Nothing
    ''' <summary>
    ''' Backs CanProceed; both OnCollect handlers check it first and cancel their request type when
    ''' it is False.
    ''' </summary>
    Private canMrgProgHndlr As Boolean = True
    ''' <summary>
    ''' Backs ProcessIndexMax; each OnCollect overwrites it with the Count of the result being
    ''' handled.
    ''' </summary>
    Private processIndexMaxVar As Double
    ''' <summary>
    ''' Must be set through Settings before ConnectToSite, which dereferences its
    ''' ExportFieldCollection without a check.
    ''' </summary>
    Private configSett As ExportRunSettings
    ''' <summary>
    ''' Holds the last message caught in ConnectToSite and is exposed through ErrorMessage; it is
    ''' not cleared on success.
    ''' </summary>
    Private strMsg As String = String.Empty
    ''' <summary>
    ''' Backs SourceListFields and is set back to Nothing on every failure path in ConnectToSite.
    ''' </summary>
    Private sourceFields As SPFieldCollection = Nothing
    ''' <summary>
    ''' Keeps this default until a connection succeeds, then takes the connected web's version
    ''' family.
    ''' </summary>
    Private SPFamily As SPVersionFamily = SPVersionFamily.SharePoint2007

#End Region

#Region " Constructor & Auxillary Functions "

    ' Constructor: Used for initialing list metadata organizer variables
    Public Sub New(ByVal parentWindow As Form)
        ' The form may be Nothing; every message box in ConnectToSite then shows directly instead
        ' of being marshalled through Invoke.
        ownerForm = parentWindow
    End Sub
    Public Property Settings() As ExportRunSettings
        Get
            Return configSett
        End Get
        Set(ByVal value As ExportRunSettings)
            configSett = value
            ' Assigning settings also replaces the credential, so this must happen before
            ' ConnectToSite for the new connection to use them.
            credential = configSett.Credentials
        End Set
    End Property


    ''' <summary>
    ''' This method is used to user credentials and establishing the connection with destination site.
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConnectToSite(ByVal destinationurl As String, ByVal provider As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider, ByVal authenticationMode As SPAuthenticationMode) As Boolean

        ' Stays False unless one of the two loading branches completes without an exception.
        Dim connectionStatus As Boolean = False
        ' Unescaped first so the prefix tests below compare decoded text against the cached web
        ' and list URLs.
        Dim requestedUrl As String = Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager.UnescapeDataString(destinationurl)


        Dim ListItemCOllection As ArrayList

        ' A new connection is avoided only when the URL starts with the cached web's URL and with
        ' the current list's URL, each with its trailing slash trimmed. For example, with web
        ' "sites/a/" and list "sites/a/Docs", the URL "sites/a/Docs/Sub" keeps the existing
        ' connection.
        Try

            ' Establishing connection with given site
            If ClientWeb IsNot Nothing AndAlso requestedUrl.Trim().StartsWith(ClientWeb.Url.Trim().TrimEnd("/"c)) Then


                ' Inside the same web, a missing list or a URL outside the current list still
                ' forces a reconnect, so httpReqMgr and ClientWeb are rebuilt.
                If sorce Is Nothing OrElse Not requestedUrl.Trim.StartsWith(sorce.AbsoluteUrl.Trim.TrimEnd("/"c)) Then

                    httpReqMgr = New HttpRequestManager(credential, ba.cbm(), authenticationMode, provider, ownerForm)
                    ClientWeb = httpReqMgr.Connect(requestedUrl, "", Nothing)
                    httpReqMgr.ConnectionType = ConnectionType.ConnectedThroughCollator

                End If

            Else

                ' Either there is no cached web yet or the URL lies outside it, so a fresh request
                ' manager and connection are always created.
                httpReqMgr = New HttpRequestManager(credential, ba.cbm(), authenticationMode, provider, ownerForm)
                ClientWeb = httpReqMgr.Connect(requestedUrl, "", Nothing)
                httpReqMgr.ConnectionType = ConnectionType.ConnectedThroughCollator

            End If

            ' Get the remote object based on the URL
            RemoteObj = CType(ClientWeb.GetRemoteObject(requestedUrl, ObjectType), IRemoteObject)

            ' Assigning the SharePoint version family based on URL
            SPFamily = ClientWeb.Version.Family
            ' A list URL starts from the list's root folder and a folder URL starts from that
            ' folder and its containing list. Any other object type clears both, which sends
            ' control to the failure message below.
            Select Case ObjectType

                ' If object type is LIST
                Case RemoteObjectType.List
                    sorce = CType(RemoteObj, SPList)
                    SourceFolder = sorce.Root

                    ' If object type is FOLDER
                Case RemoteObjectType.Folder
                    SourceFolder = CType(RemoteObj, SPFolder)
                    sorce = SourceFolder.ContainingList

                Case Else
                    SourceFolder = Nothing
                    sorce = Nothing
            End Select


            ListItemCOllection = New ArrayList

            ' There are three outcomes. With export fields chosen, items are collected. With no
            ' export fields, only the list metadata is loaded. With no folder resolved, an error
            ' is shown.
            If SourceFolder IsNot Nothing And configSett.ExportFieldCollection.Count <> 0 Then 'Loading list metatada and list items to be exported
                sourceFields = sorce.Fields

                ' The swap must precede GenerateList because the request constructors turn
                ' ExportFieldCollection keys into FieldRef names and the callbacks match those
                ' keys against SPField.InternalName.
                configSett.ExportFieldCollection = configSett.InternalExportFieldCollection
                ' The stop button is enabled before requests are queued so the user can clear
                ' CanProceed while collection runs.
                If enableStopButtonHandler IsNot Nothing Then
                    enableStopButtonHandler.Invoke(True)
                End If

                ' The starting relative URL is the list's server-relative URL for a list and the
                ' folder URL for a folder; FolderRequest later reuses GenerateList with subfolder
                ' URLs.
                If ObjectType = RemoteObjectType.List Then
                    GenerateList(sorce.OriginalServerRelativeUrl)
                Else
                    GenerateList(SourceFolder.FolderUrl)
                End If

                ' Set once GenerateList returns without throwing; callback errors are logged
                ' inside the requests and never reach this value.
                connectionStatus = True

            ElseIf SourceFolder IsNot Nothing And configSett.ExportFieldCollection.Count = 0 Then
                'Loading list metadata only
                SourceListFields = sorce.Fields
                ' The metadata-only path stores the field collection and template for the caller
                ' and sends no collection requests.
                SourceTemplate = sorce.ServerTemplate

                connectionStatus = True
            Else

                ' With an owner form, the message box is shown through Invoke on that form's
                ' thread; both branches also drop any previously loaded fields.
                If ownerForm IsNot Nothing Then
                    ownerForm.Invoke(New UiCall(Of DialogResult)(Function() MessageBox.Show("Unable to load SharePoint columns. Please enter valid SharePoint list or folder URL.", ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)))

                    If sourceFields IsNot Nothing Then
                        sourceFields = Nothing
                    End If
                Else
                    MessageBox.Show("Unable to load SharePoint columns. Please enter valid SharePoint list or folder URL.", ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    If sourceFields IsNot Nothing Then
                        sourceFields = Nothing
                    End If
                End If

            End If


        Catch spEx As RemotingException
            ' Only ErrorMessage receives the text here, with no message box and no log entry. The
            ' text comes from the SOAP fault detail when the inner exception is a SoapException,
            ' otherwise from the inner exception, otherwise from this exception.
            If spEx.InnerException IsNot Nothing Then
                If TypeOf spEx.InnerException Is SoapException Then
                    strMsg = CType(spEx.InnerException, SoapException).Detail.InnerText
                Else
                    strMsg = spEx.InnerException.Message
                End If
            Else
                strMsg = spEx.Message
            End If

            If sourceFields IsNot Nothing Then
                sourceFields = Nothing
            End If
        Catch webEx As WebException


            ' The exception is copied to a local before the lambda below captures it. The message
            ' is stored, shown and logged, and the loaded fields are cleared.
            Dim myWebEx As WebException = webEx
            strMsg = myWebEx.Message
            If ownerForm IsNot Nothing Then
                ownerForm.Invoke(New UiCall(Of DialogResult)(Function() MessageBox.Show(myWebEx.Message, ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)))
            Else
                MessageBox.Show(myWebEx.Message, ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If

            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListMetadataOrganizer", "ConnectToSite", myWebEx.Message)

            If sourceFields IsNot Nothing Then
                sourceFields = Nothing
            End If
        Catch ex As Exception
            ' Any other failure is handled the same way as a WebException, with an Error icon and
            ' a log entry under ConnectToSite.
            Dim myEx As Exception = ex
            strMsg = myEx.Message
            If ownerForm IsNot Nothing Then
                ownerForm.Invoke(New UiCall(Of DialogResult)(Function() MessageBox.Show(myEx.Message, ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)))
            Else
                MessageBox.Show(myEx.Message, ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If

            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListMetadataOrganizer", "ConnectToSite", myEx.Message)

            If sourceFields IsNot Nothing Then
                sourceFields = Nothing
            End If

        Finally

        End Try
        ' False means the caller should read ErrorMessage; in the RemotingException case that is
        ' the only place the reason appears.
        Return connectionStatus
    End Function

    ''' <summary>
    ''' Filled by ConnectToSite only when no export fields are configured; otherwise it keeps its
    ''' previous value.
    ''' </summary>
    Public Property SourceTemplate() As Integer
        Get
            Return SourceTempate
        End Get
        Set(ByVal value As Integer)
            SourceTempate = value
        End Set
    End Property

    ''' <summary>
    ''' This property is used for storing the source list fields.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SourceListFields() As SPFieldCollection
        Get
            Return sourceFields
        End Get
        Set(ByVal value As SPFieldCollection)
            sourceFields = value
        End Set
    End Property

    ''' <summary>
    ''' Finds the first field whose DisplayName equals the given name, ignoring case, and returns
    ''' its InternalName. If nothing matches or enumeration throws, the input is returned unchanged;
    ''' for example, a name matching no field comes back as given.
    ''' </summary>
    Private Function GetFieldInternalName(ByVal fields As SPFieldCollection, ByVal fieldName As String) As String

        Try
            Dim field As SPField

            For Each field In fields
                If String.Equals(fieldName, field.DisplayName, StringComparison.InvariantCultureIgnoreCase) Then
                    fieldName = field.InternalName
                    Exit For
                End If
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListMetadataOrganizer", "GetFieldInternalName", ex.Message)
        End Try

        Return fieldName
    End Function

    ''' <summary>
    ''' This method collects the list items and folders under the given relative URL.
    ''' </summary>
    ''' <param name="relativeUrl"></param>
    ''' <remarks></remarks>
    Public Sub GenerateList(ByVal relativeUrl As String)

        ' Files and items are queued before folders. Both requests use the same site and list and
        ' differ only in request type and handler class.
        CollectAllFilesOnly(relativeUrl)
        CollectAllFolderOnly(relativeUrl)

    End Sub

    ''' <summary>
    ''' This method is used to send a request to collect the folder content.
    ''' </summary>
    ''' <param name="relativeUrl"></param>
    ''' <remarks></remarks>
    Private Sub CollectAllFolderOnly(ByVal relativeUrl As String)
        ' The site URL is always the source folder's web, even for nested folders.
        httpReqMgr.SendRequest(RequestType.CollectFolderContent, New FolderRequest(Me, SourceFolder.ParentWeb.Url, relativeUrl, sorce.ID), False, "")
    End Sub
    ''' <summary>
    ''' Uses the same site URL and list ID as CollectAllFolderOnly, so only relativeUrl changes as
    ''' recursion descends.
    ''' </summary>
    Private Sub CollectAllFilesOnly(ByVal relativeUrl As String)

        httpReqMgr.SendRequest(RequestType.CollectFilesOnly, New ItemRequest(Me, SourceFolder.ParentWeb.Url, relativeUrl, sorce.ID), False, "")

    End Sub

    ''' <summary>
    ''' This property is used for storing the error message.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strMsg
        End Get
    End Property
    ''' <summary>
    ''' This property is used for setting maximum value for the processing progress.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ProcessIndexMax() As Double
        Get
            ' Not a running total; it holds the Count of whichever result batch was handled last.
            Return processIndexMaxVar
        End Get
        Set(ByVal value As Double)
            processIndexMaxVar = value
        End Set
    End Property
    ''' <summary>
    ''' This property is used for stop/resume the process.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CanProceed() As Boolean
        Get
            ' Checked at the start of every OnCollect. False makes FolderRequest cancel
            ' CollectFolderContent and ItemRequest cancel CollectFilesOnly.
            Return canMrgProgHndlr
        End Get
        Set(ByVal value As Boolean)
            canMrgProgHndlr = value
        End Set
    End Property

    ''' <summary>
    ''' Meaningful only after a successful ConnectToSite; before that it returns the field's
    ''' default.
    ''' </summary>
    Public ReadOnly Property SharePointFamily() As SPVersionFamily
        Get
            Return SPFamily
        End Get
    End Property
    ''' <summary>
    ''' Handles the results of a folder request. It exports each folder row, unless TraverseOption
    ''' is AllItems, and recurses into it, unless TraverseOption is CurrentLevel.
    ''' </summary>
    Private Class FolderRequest
        Implements IListItemCollectRequest

        ''' <summary>
        ''' Site URL handed to the request manager through Url.
        ''' </summary>
        Private refName As String = String.Empty
        Private spGuid As Guid = Guid.Empty
        Private viewQry As SPQuery = Nothing
        ''' <summary>
        ''' Holds the folder's relative URL, returned through RelativeUrl.
        ''' </summary>
        Private listItemID As String = String.Empty
        Private loopCount As Integer = 0
        Private ListMetaDataObj As ListMetadataOrganizer
        Private containerNodeID As Integer = 0
        Private allFieldName As New StringBuilder
        ''' <summary>
        ''' ClientWeb and sorce are copies of the outer fields taken at construction; a later
        ''' ConnectToSite does not change them for this request.
        ''' </summary>
        Private ClientWeb As SPWeb = Nothing
        Private sorce As SPList = Nothing


        ''' <summary>
        ''' Builds the SPQuery once per request, using the outer settings' ExportFieldCollection as
        ''' it stands at construction time.
        ''' </summary>
        Friend Sub New(ByVal Obj As ListMetadataOrganizer, ByVal siteUrl As String, ByVal folderUrl As String, ByVal spGd As Guid)
            ListMetaDataObj = Obj
            ClientWeb = ListMetaDataObj.ClientWeb
            sorce = ListMetaDataObj.sorce
            allFieldName = New StringBuilder

            refName = siteUrl
            listItemID = folderUrl
            Me.spGuid = spGd
            viewQry = New SPQuery()

            ' For a version family value of 2 or more, the query only orders by FileLeafRef
            ' descending. Otherwise it filters to rows whose DocIcon field is null.
            If ClientWeb.Version.Family >= 2 Then
                viewQry.Query = "<OrderBy Override='TRUE'><FieldRef Name='FileLeafRef' Ascending='FALSE' /></OrderBy>"
            Else
                viewQry.Query = "<Where><IsNull><FieldRef Name='DocIcon'/></IsNull></Where>"
            End If

            ' One FieldRef element per export key, concatenated without a separator. For example,
            ' keys Title and Modified give "<FieldRef Name='Title'/><FieldRef Name='Modified'/>".
            ' Keys are inserted as they stand.
            For Each KeyValues As KeyValuePair(Of String, String) In ListMetaDataObj.configSett.ExportFieldCollection
                allFieldName.Append("<FieldRef Name='" & KeyValues.Key & "'/>")
            Next
            viewQry.ViewFields = allFieldName.ToString
            ' Dates are requested in local time rather than UTC, which is the form the exported
            ' values take.
            viewQry.DatesInUTC = False

        End Sub

        ''' <summary>
        ''' Called for each result of the folder request; results that are not folders fall through
        ''' without any work.
        ''' </summary>
        Public Sub OnCollect(ByVal result As RequestResult) Implements IListItemCollectRequest.OnCollect
            Dim RawValueCollection As Dictionary(Of SPField, String)
            Dim folder As SPFolder = Nothing


            With CType(result, ListItemRequestResult)
                ListMetaDataObj.ProcessIndexMax = .Count

                Try
                    ' Checked on every result, so clearing CanProceed stops folder collection at
                    ' the next callback.
                    If ListMetaDataObj.canMrgProgHndlr Then

                        If .IsFolder Then
                            ' Under AllItems the folder row itself is not exported, but the
                            ' recursion check below still runs.
                            If ListMetaDataObj.configSett.TraverseOption <> TraversalOptions.AllItems Then
                                ' A version family below 2 builds the folder from its name and URL
                                ' only; otherwise the field data carried in the result is also
                                ' passed.
                                If sorce.ParentWeb.Version.Family < 2 Then
                                    folder = sorce.GetFastFolder(.ItemName, .ItemUrl)
                                Else
                                    folder = sorce.GetFastFolder(.ItemName, .ItemUrl, .ListItemAllFieldsText, .ListItemAllFields)

                                End If
                                ' For each export key, the first field in FieldObjCollection with
                                ' that InternalName gets a value. Keys with no matching field are
                                ' skipped. The value comes from the folder's own Properties for
                                ' families above 1, from its AssociatedItem's Properties
                                ' otherwise, and from the first metadata row when those Properties
                                ' are Nothing.
                                RawValueCollection = New Dictionary(Of SPField, String)
                                For Each kp As KeyValuePair(Of String, String) In ListMetaDataObj.configSett.ExportFieldCollection
                                    For Each field As SPField In ListMetaDataObj.configSett.FieldObjCollection
                                        If field.InternalName = kp.Key Then
                                            If field.ParentWeb.Version.Family > 1 Then
                                                If Not folder.Properties Is Nothing Then
                                                    RawValueCollection.Add(field, folder.Properties(RpcText.GetRpcInternalName(kp.Key)))
                                                Else
                                                    RawValueCollection.Add(field, .MetadataTable.Rows(0)(kp.Key))
                                                End If
                                            Else
                                                If Not folder.AssociatedItem.Properties Is Nothing Then
                                                    RawValueCollection.Add(field, folder.AssociatedItem.Properties(RpcText.GetRpcInternalName(kp.Key)))
                                                Else
                                                    RawValueCollection.Add(field, .MetadataTable.Rows(0)(kp.Key))
                                                End If

                                            End If
                                            ' Stops at the first matching field, so each key adds
                                            ' at most one entry.
                                            Exit For
                                        End If

                                    Next
                                Next
                                ' AbsoluteURL sends the folder's own URL. BaseURL sends everything
                                ' before the last "/", so "…/Docs/A/B" becomes "…/Docs/A". Any
                                ' other option sends nothing.
                                If ListMetaDataObj.configSett.ExportOption = ExportOptions.AbsoluteURL Then
                                    ListMetaDataObj.FetchUrlHandler(folder.AbsoluteUrl, RawValueCollection)
                                ElseIf ListMetaDataObj.configSett.ExportOption = ExportOptions.BaseURL Then
                                    ListMetaDataObj.FetchUrlHandler(folder.AbsoluteUrl.Substring(0, folder.AbsoluteUrl.LastIndexOf("/")), RawValueCollection)

                                End If


                            End If

                            ' Every traversal option except CurrentLevel recurses, queuing new
                            ' item and folder requests for this folder's URL.
                            If ListMetaDataObj.configSett.TraverseOption <> TraversalOptions.CurrentLevel Then
                                ListMetaDataObj.GenerateList(.ItemUrl)
                            End If

                        End If

                    Else

                        ' Cancels all folder-content collection; the Finally block below still
                        ' runs.
                        ListMetaDataObj.httpReqMgr.CancelRequest(RequestType.CollectFolderContent)
                        Exit Sub
                    End If

                Catch ex As Exception

                    ' A failure here loses only this folder's row and, if GenerateList was not
                    ' reached, its recursion; later results are still handled.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("FolderURLRequest", "On-Collect", ex.Message)
                Finally
                    ' The folder obtained above is disposed after each result, whether or not an
                    ' exception occurred.
                    If Not folder Is Nothing Then
                        folder.Dispose()
                        folder = Nothing
                    End If
                End Try

            End With
        End Sub

        ''' <summary>
        ''' These interface callbacks are deliberately empty; end, notify and ignore events need no
        ''' handling for this export.
        ''' </summary>
        Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements IListItemCollectRequest.OnEndCollect

        End Sub

        Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements IListItemCollectRequest.OnNotify

        End Sub
        ''' <summary>
        ''' Returns True where ItemRequest returns False; the other interface members of the two
        ''' classes return matching kinds of values.
        ''' </summary>
        Public ReadOnly Property CollectFolderOnly() As Boolean Implements IListItemCollectRequest.CollectFolderOnly
            Get
                Return True

            End Get
        End Property
        Public ReadOnly Property CollectResultType() As RequestResultType Implements IListItemCollectRequest.CollectResultType
            Get
                Return RequestManagement.RequestResultType.DataRow
            End Get
        End Property

        Public Sub OnIgnore(ByVal result As RequestResult) Implements IListItemCollectRequest.OnIgnore

        End Sub
        Public ReadOnly Property RelativeUrl() As String Implements IListItemCollectRequest.RelativeUrl
            Get
                Return listItemID
            End Get
        End Property
        ''' <summary>
        ''' Always Guid.Empty; this request's SPQuery is the only query definition it supplies.
        ''' </summary>
        Public ReadOnly Property ViewGuid() As System.Guid Implements IListItemCollectRequest.ViewGuid
            Get
                Return Guid.Empty
            End Get
        End Property

        Public ReadOnly Property ViewQuery() As SPQuery Implements IListItemCollectRequest.ViewQuery
            Get
                Return viewQry
            End Get
        End Property

        ''' <summary>
        ''' Returns the list ID passed in by CollectAllFolderOnly, which is the outer list's ID.
        ''' </summary>
        Public ReadOnly Property ListGuid() As System.Guid Implements IViewCollectRequest.ListGuid
            Get
                Return spGuid
            End Get
        End Property

        ''' <summary>
        ''' Resets loopCount each time a collection is prepared.
        ''' </summary>
        Public Sub OnPrepareCollect() Implements IListItemCollectRequest.OnPrepareCollect
            loopCount = 0
        End Sub

        Public ReadOnly Property Url() As String Implements IListItemCollectRequest.Url
            Get
                Return refName
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Handles file and item results, exporting one row per requested version and then one row for
    ''' the current state. The data source depends on the list's version family.
    ''' </summary>
    Private Class ItemRequest
        Implements IListItemCollectRequest

        Private ListMetaDataObj As ListMetadataOrganizer
        Private refName As String = String.Empty
        Private listItemID As String = String.Empty
        Private spGuid As Guid = Guid.Empty
        Private viewQry As SPQuery = Nothing
        Private loopCount As Integer = 0
        Private containerNodeID As Integer = 0
        Private allFieldName As New StringBuilder


        ''' <summary>
        ''' Unlike FolderRequest, no web or list is copied; callbacks read ListMetaDataObj.sorce
        ''' when they run. The query always orders by FileLeafRef ascending, whatever the version
        ''' family.
        ''' </summary>
        Friend Sub New(ByVal Obj As ListMetadataOrganizer, ByVal siteUrl As String, ByVal folderUrl As String, ByVal spGd As Guid)
            ListMetaDataObj = Obj
            refName = siteUrl
            listItemID = folderUrl
            Me.spGuid = spGd

            allFieldName = New StringBuilder
            viewQry = New SPQuery()
            viewQry.Query = "<OrderBy Override='TRUE'><FieldRef Name='FileLeafRef' Ascending='TRUE' /></OrderBy>"

            For Each KeyValues As KeyValuePair(Of String, String) In ListMetaDataObj.configSett.ExportFieldCollection
                allFieldName.Append("<FieldRef Name='" & KeyValues.Key & "'/>")

            Next


            viewQry.ViewFields = allFieldName.ToString

            viewQry.DatesInUTC = False

        End Sub

        ''' <summary>
        ''' Picks one of three ways to read values: the file's RPC properties for SharePoint2003,
        ''' GetFastItem for family 2 or more, and GetItem otherwise. Each way feeds
        ''' HandleFilesWorks.
        ''' </summary>
        Public Sub OnCollect(ByVal result As RequestResult) Implements IListItemCollectRequest.OnCollect
            Dim RawValueCollection As Dictionary(Of SPField, String)
            Dim lstitem As SPListItem = Nothing
            Dim lstitemversionColleciton As SPListItemVersionCollection = Nothing
            Dim lstFilevarsionCollection As SPFileVersionCollection = Nothing
            Dim sourceFile As SPFile = Nothing

            lstitemversionColleciton = Nothing
            lstFilevarsionCollection = Nothing
            With CType(result, ListItemRequestResult)
                ListMetaDataObj.ProcessIndexMax = .Count
                Try
                    ' Under AllFolders no item is exported and the Else branch cancels
                    ' CollectFilesOnly on the first result, just as when CanProceed is False.
                    If ListMetaDataObj.canMrgProgHndlr And Not (ListMetaDataObj.configSett.TraverseOption = TraversalOptions.AllFolders) Then

                        ' For SharePoint2003 the values come from the file's vti_ properties
                        ' rather than from list item properties.
                        If ListMetaDataObj.sorce.ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                            sourceFile = ListMetaDataObj.sorce.GetFile(.ListItemNode)

                            ' Version history is requested only under AllVersions, and it is
                            ' exported only if canRetrieveVersions also holds.
                            If (ListMetaDataObj.configSett.versionExportOption = VersionOptions.AllVersions) Then

                                lstFilevarsionCollection = sourceFile.FileVersions
                            End If

                            If Not (lstFilevarsionCollection Is Nothing) AndAlso ListMetaDataObj.configSett.canRetrieveVersions AndAlso ListMetaDataObj.configSett.versionExportOption = VersionOptions.AllVersions Then
                                'Retrivingall versions information
                                Dim versionvalue As Integer = 0
                                For Each fileVersion As SPFileVersion In lstFilevarsionCollection

                                    ' Counts versions in enumeration order, so the third version
                                    ' enumerated gets owshiddenversion 3 rather than a value
                                    ' stored on the version.
                                    versionvalue = versionvalue + 1
                                    RawValueCollection = New Dictionary(Of SPField, String)
                                    For Each KeyValues As KeyValuePair(Of String, String) In ListMetaDataObj.configSett.ExportFieldCollection
                                        For Each field As SPField In ListMetaDataObj.configSett.FieldObjCollection
                                            If (field.InternalName = KeyValues.Key) Then
                                                Try
                                                    ' Well-known fields map to fixed vti_ property
                                                    ' names. Both date fields, and Created and Modified,
                                                    ' all take vti_timelastmodified. Every other key
                                                    ' goes through RpcText.GetRpcInternalName.
                                                    If field.InternalName = "Title" Then
                                                        RawValueCollection.Add(field, fileVersion.Properties.Item("vti_title"))

                                                    ElseIf field.InternalName = "Author" Then

                                                        RawValueCollection.Add(field, fileVersion.Properties.Item("vti_author"))

                                                    ElseIf field.InternalName = "Editor" Then

                                                        RawValueCollection.Add(field, fileVersion.Properties.Item("vti_modifiedby"))

                                                    ElseIf field.InternalName = "Last_x0020_Modified" OrElse field.InternalName = "Created_x0020_Date" Then
                                                        RawValueCollection.Add(field, fileVersion.Properties.Item("vti_timelastmodified"))

                                                    ElseIf field.InternalName = "owshiddenversion" Then
                                                        RawValueCollection.Add(field, versionvalue)

                                                    ElseIf field.InternalName = "_ModerationStatus" Then

                                                        RawValueCollection.Add(field, fileVersion.ApprovalStatus)
                                                    ElseIf field.InternalName = "Created" OrElse field.InternalName = "Modified" Then

                                                        RawValueCollection.Add(field, fileVersion.Properties.Item("vti_timelastmodified"))
                                                    Else
                                                        RawValueCollection.Add(field, fileVersion.Properties.Item(RpcText.GetRpcInternalName(KeyValues.Key)))
                                                    End If
                                                Catch exc As Exception

                                                    ' A failure on one field leaves it out of this
                                                    ' version's dictionary; the remaining keys are still
                                                    ' processed.
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ItemUrlRequest", "on-collect-parsing special fields", exc.Message)
                                                End Try

                                                Exit For
                                            End If
                                        Next
                                    Next

                                    ' Each version becomes its own row, carrying the file's URL
                                    ' and its parent folder's URL; HandleFilesWorks picks one of
                                    ' them.
                                    HandleFilesWorks(fileVersion.File.AbsoluteUrl, fileVersion.File.ParentFolder.AbsoluteUrl, RawValueCollection)

                                Next
                            End If
                            ' After any version rows, the current state of the file is always
                            ' exported as a separate row.
                            RawValueCollection = New Dictionary(Of SPField, String)

                            For Each kp As KeyValuePair(Of String, String) In ListMetaDataObj.configSett.ExportFieldCollection
                                For Each field As SPField In ListMetaDataObj.configSett.FieldObjCollection
                                    If field.InternalName = kp.Key Then

                                        If field.InternalName = "Title" Then
                                            RawValueCollection.Add(field, sourceFile.Properties("vti_title"))

                                        ElseIf field.InternalName = "Author" Then
                                            RawValueCollection.Add(field, sourceFile.Properties("vti_author"))

                                        ElseIf field.InternalName = "Editor" Then
                                            RawValueCollection.Add(field, sourceFile.Properties("vti_modifiedby"))

                                        ElseIf field.InternalName = "Last_x0020_Modified" Then
                                            RawValueCollection.Add(field, sourceFile.Properties("vti_timelastmodified"))

                                        ElseIf field.InternalName = "owshiddenversion" Then
                                            ' The current version number is
                                            ' vti_sourcecontrolversion with every "V" removed; for
                                            ' example, "V3" becomes "3".
                                            Dim fieldValue As String = sourceFile.Properties("vti_sourcecontrolversion")
                                            If fieldValue.Contains("V") Then
                                                fieldValue = fieldValue.Replace("V", "")
                                            End If
                                            RawValueCollection.Add(field, fieldValue)
                                        Else
                                            RawValueCollection.Add(field, sourceFile.Properties(RpcText.GetRpcInternalName(kp.Key)))
                                        End If

                                        Exit For
                                    End If

                                Next
                            Next
                            ' The current file row uses the same URL choice as the version rows.
                            HandleFilesWorks(sourceFile.AbsoluteUrl, sourceFile.ParentFolder.AbsoluteUrl, RawValueCollection)
                        Else

                            If ListMetaDataObj.sorce.ParentWeb.Version.Family >= 2 Then

                                ' The item is built from the result's field data and ItemID, with
                                ' no separate lookup by node.
                                lstitem = ListMetaDataObj.sorce.GetFastItem(.ItemName, .ItemUrl, .ListItemAllFieldsText, .ListItemAllFields, CInt(.ItemID))

                                If (ListMetaDataObj.configSett.versionExportOption = VersionOptions.AllVersions) Then

                                    lstitemversionColleciton = lstitem.Versions
                                End If

                                If Not (lstitemversionColleciton Is Nothing) AndAlso ListMetaDataObj.configSett.canRetrieveVersions AndAlso ListMetaDataObj.configSett.versionExportOption = VersionOptions.AllVersions Then
                                    'Retrivingall versions information
                                    For Each itemVersion As SPListItemVersion In lstitemversionColleciton

                                        RawValueCollection = New Dictionary(Of SPField, String)
                                        For Each KeyValues As KeyValuePair(Of String, String) In ListMetaDataObj.configSett.ExportFieldCollection
                                            For Each field As SPField In ListMetaDataObj.configSett.FieldObjCollection
                                                If (field.InternalName = KeyValues.Key) Then
                                                    Try
                                                        If field.InternalName = "Title" Then
                                                            RawValueCollection.Add(field, itemVersion.Properties.Item("vti_title"))

                                                        ElseIf field.InternalName = "Modified" Then
                                                            ' For versions, Modified takes the version's Created
                                                            ' time formatted in the list's locale culture, and
                                                            ' Editor takes the version's CreatedBy.
                                                            Dim listCulture As CultureInfo
                                                            listCulture = New CultureInfo(ListMetaDataObj.sorce.Locale)
                                                            RawValueCollection.Add(field, itemVersion.Created.ToString(listCulture))


                                                        ElseIf field.InternalName = "Editor" Then
                                                            RawValueCollection.Add(field, itemVersion.CreatedBy)
                                                        Else
                                                            RawValueCollection.Add(field, itemVersion.Properties.Item(RpcText.GetRpcInternalName(KeyValues.Key)))
                                                        End If
                                                    Catch exc As Exception

                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ItemUrlRequest", "on-collect-parsing special fields", exc.Message)
                                                    End Try

                                                    Exit For
                                                End If
                                            Next
                                        Next

                                        ' One row is sent per item version before the current
                                        ' item's row.
                                        HandleFilesWorks(itemVersion.Item.AbsoluteUrl, itemVersion.Item.ParentFolder.AbsoluteUrl, RawValueCollection)

                                    Next
                                End If

                                ' Unlike the other paths, the current item's properties are read
                                ' here by the raw export key, not through RpcText.
                                RawValueCollection = New Dictionary(Of SPField, String)

                                For Each kp As KeyValuePair(Of String, String) In ListMetaDataObj.configSett.ExportFieldCollection
                                    For Each field As SPField In ListMetaDataObj.configSett.FieldObjCollection
                                        If field.InternalName = kp.Key Then
                                            RawValueCollection.Add(field, lstitem.Properties(kp.Key))
                                            Exit For
                                        End If

                                    Next
                                Next

                                HandleFilesWorks(lstitem.AbsoluteUrl, lstitem.ParentFolder.AbsoluteUrl, RawValueCollection)

                            Else
                                ' The remaining family path reads the item from the result's
                                ' ListItemNode.
                                lstitem = ListMetaDataObj.sorce.GetItem(.ListItemNode)
                                If (ListMetaDataObj.configSett.versionExportOption = VersionOptions.AllVersions) Then

                                    lstitemversionColleciton = lstitem.Versions
                                End If

                                If Not (lstitemversionColleciton Is Nothing) AndAlso ListMetaDataObj.configSett.canRetrieveVersions AndAlso ListMetaDataObj.configSett.versionExportOption = VersionOptions.AllVersions Then
                                    'Retrivingall versions information
                                    For Each itemVersion As SPListItemVersion In lstitemversionColleciton

                                        RawValueCollection = New Dictionary(Of SPField, String)
                                        For Each KeyValues As KeyValuePair(Of String, String) In ListMetaDataObj.configSett.ExportFieldCollection
                                            For Each field As SPField In ListMetaDataObj.configSett.FieldObjCollection
                                                If (field.InternalName = KeyValues.Key) Then
                                                    Try
                                                        If field.InternalName = "Title" Then
                                                            RawValueCollection.Add(field, itemVersion.Properties.Item("vti_title"))

                                                        ElseIf field.InternalName = "Modified" Then
                                                            ' This path also writes the version's Created time
                                                            ' as Modified, formatted with the culture's
                                                            ' date-time pattern. Editor has no special case here
                                                            ' and goes through RpcText.
                                                            Dim listCulture As CultureInfo
                                                            listCulture = New CultureInfo(ListMetaDataObj.sorce.Locale)
                                                            RawValueCollection.Add(field, itemVersion.Created.ToString(listCulture.DateTimeFormat))


                                                        Else
                                                            RawValueCollection.Add(field, itemVersion.Properties.Item(RpcText.GetRpcInternalName(KeyValues.Key)))
                                                        End If
                                                    Catch exc As Exception

                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ItemUrlRequest", "on-collect-parsing special fields", exc.Message)
                                                    End Try

                                                    Exit For
                                                End If
                                            Next
                                        Next

                                        HandleFilesWorks(itemVersion.Item.AbsoluteUrl, itemVersion.Item.ParentFolder.AbsoluteUrl, RawValueCollection)

                                    Next
                                End If

                                ' Only DateTime fields are converted before export; all other
                                ' fields pass through as the raw property string.
                                RawValueCollection = New Dictionary(Of SPField, String)
                                For Each KeyValues As KeyValuePair(Of String, String) In ListMetaDataObj.configSett.ExportFieldCollection
                                    For Each field As SPField In ListMetaDataObj.configSett.FieldObjCollection

                                        If field.InternalName = KeyValues.Key Then

                                            ' The raw string is parsed with the containing list's
                                            ' locale. On success, the list's TimeZone is added as
                                            ' minutes and the result is reformatted in that
                                            ' locale; for example, 10:00 with a TimeZone of 60
                                            ' becomes 11:00. If parsing fails, the raw string is
                                            ' kept unchanged.
                                            If String.Equals(field.Type, "DateTime", StringComparison.InvariantCultureIgnoreCase) Then

                                                Dim objDateStr As String = String.Empty
                                                Dim objDateTime As Date = Nothing

                                                objDateStr = (lstitem.Properties(RpcText.GetRpcInternalName(KeyValues.Key)))

                                                Dim columnCulture As New CultureInfo(field.ContainingList.Locale)
                                                If Date.TryParse(objDateStr, columnCulture, DateTimeStyles.None, objDateTime) Then

                                                    objDateTime = objDateTime.AddMinutes(field.ContainingList.TimeZone)
                                                    objDateStr = objDateTime.ToString(columnCulture.DateTimeFormat)

                                                End If

                                                RawValueCollection.Add(field, objDateStr)
                                                Exit For


                                            Else

                                                RawValueCollection.Add(field, lstitem.Properties(RpcText.GetRpcInternalName(KeyValues.Key)))
                                                Exit For

                                            End If

                                        End If

                                    Next
                                Next

                                HandleFilesWorks(lstitem.AbsoluteUrl, lstitem.ParentFolder.AbsoluteUrl, RawValueCollection)

                            End If
                        End If

                    Else

                        ' Cancels all CollectFilesOnly requests through the connected web's
                        ' request manager; the Finally block still disposes any item.
                        ListMetaDataObj.ClientWeb.RequestManager.CancelRequest(RequestType.CollectFilesOnly)
                        Exit Sub

                    End If

                Catch ex As Exception

                    ' An exception loses the rest of this result's rows; rows already sent to
                    ' FetchUrlHandler stay sent.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ItemUrlRequest", "on-collect", ex.Message)
                Finally
                    ' Only the list item is disposed here; the file and version collections are
                    ' left as they are.
                    If Not lstitem Is Nothing Then
                        lstitem.Dispose()
                        lstitem = Nothing
                    End If
                End Try
            End With

        End Sub

        'Handler for fetching URL, passes the absolute or base URL with the collected values to the fetch URL handler.

        Private Sub HandleFilesWorks(ByVal absoluteURL As String, ByVal baseURL As String, ByVal rawValueCollection As Dictionary(Of SPField, String))

            ' AbsoluteURL sends the item's own URL and BaseURL sends its parent folder's URL; any
            ' other option drops the row. A failure inside the handler is logged, so one bad row
            ' does not stop the rest.
            Try

                If ListMetaDataObj.configSett.ExportOption = ExportOptions.AbsoluteURL Then
                    ListMetaDataObj.FetchUrlHandler(absoluteURL, rawValueCollection)
                ElseIf ListMetaDataObj.configSett.ExportOption = ExportOptions.BaseURL Then
                    ListMetaDataObj.FetchUrlHandler(baseURL, rawValueCollection)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ListMetadataOrganizer.ItemHandler", "ExportToFile", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' These callbacks are empty, matching FolderRequest; this request needs nothing at end, on
        ''' notify or on ignore.
        ''' </summary>
        Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements IListItemCollectRequest.OnEndCollect

        End Sub

        Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements IListItemCollectRequest.OnNotify

        End Sub
        ''' <summary>
        ''' False here, where FolderRequest returns True, marks this as the non-folder half of the
        ''' pair that GenerateList queues.
        ''' </summary>
        Public ReadOnly Property CollectFolderOnly() As Boolean Implements IListItemCollectRequest.CollectFolderOnly
            Get
                Return False

            End Get
        End Property

        ''' <summary>
        ''' Resets loopCount each time a collection is prepared.
        ''' </summary>
        Public Sub OnPrepareCollect() Implements IListItemCollectRequest.OnPrepareCollect
            loopCount = 0
        End Sub


        ''' <summary>
        ''' Relative URL passed in by CollectAllFilesOnly: the list's or folder's URL, or a
        ''' subfolder's URL during recursion.
        ''' </summary>
        Public ReadOnly Property RelativeUrl() As String Implements IListItemCollectRequest.RelativeUrl
            Get
                Return listItemID
            End Get
        End Property
        ''' <summary>
        ''' Always Guid.Empty; the constructor's SPQuery is the only query definition this request
        ''' supplies.
        ''' </summary>
        Public ReadOnly Property ViewGuid() As System.Guid Implements IListItemCollectRequest.ViewGuid
            Get
                Return Guid.Empty
            End Get
        End Property

        Public ReadOnly Property ViewQuery() As SPQuery Implements IListItemCollectRequest.ViewQuery
            Get
                Return viewQry
            End Get
        End Property

        Public ReadOnly Property ListGuid() As System.Guid Implements IViewCollectRequest.ListGuid
            Get
                Return spGuid
            End Get
        End Property


        Public ReadOnly Property CollectResultType() As RequestResultType Implements IListItemCollectRequest.CollectResultType
            Get
                Return RequestManagement.RequestResultType.DataRow
            End Get
        End Property

        Public Sub OnIgnore(ByVal result As RequestResult) Implements IListItemCollectRequest.OnIgnore

        End Sub

        Public ReadOnly Property Url() As String Implements IListItemCollectRequest.Url
            Get
                Return refName
            End Get
        End Property
    End Class

#End Region


End Class
End Namespace
