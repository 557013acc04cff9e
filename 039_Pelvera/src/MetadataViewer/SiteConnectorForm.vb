Imports System.ServiceModel
Imports System.Threading
Imports System.IO
Imports System.Net
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.XPlica.UIManagement
Imports WizardViews

Namespace MetadataViewer
Public Partial Class SiteConnectorForm
    Inherits Form
    Private siteUrl As String = String.Empty
    Private uiState As DataTable = Nothing
    Private allSitActivityDict As Dictionary(Of String, Pelvera.Dockit.UIManagement.FederatedSiteActivity) = Nothing
    Private xPlicaChannelFactory As ChannelFactory(Of ActivityExport.ISiteActivityService)
    Private xPlicaProxy As ActivityExport.ISiteActivityService
    Private allConfiguredSites As List(Of String) = New List(Of String)
    Private SiteUrlDataColumn As DataColumn = New DataColumn("SiteUrl", GetType([String]), String.Empty, MappingType.Attribute)
    ''' <summary>
    ''' MappingType.Hidden keeps this column and the next one out of WriteXml, so the cache file
    ''' holds only SiteUrl and Status. After ReadStateFromFile the image and status text stay DBNull
    ''' until UpdateDataSource or a verify fills them.
    ''' </summary>
    Private ImageDataColumn As DataColumn = New DataColumn("Image", GetType(System.Drawing.Bitmap), String.Empty, MappingType.Hidden)
    ''' <summary>
    ''' The grid's SharedCredentialColumn binds to this column through its name "SharedCredential",
    ''' so the status text shown in that column comes from here. Renaming the DataColumn breaks that
    ''' binding.
    ''' </summary>
    Private StatusDataColumn As DataColumn = New DataColumn("SharedCredential", GetType([String]), String.Empty, MappingType.Hidden)
    ''' <summary>
    ''' Holds the value later passed as the second argument to IsAlive. After a single verify this
    ''' is the session URL; for rows added from the service it is LoginUrl.
    ''' </summary>
    Private SiteCollectionDataColumn As DataColumn = New DataColumn("Status", GetType([String]), String.Empty, MappingType.Attribute)

    Public Shared _helperStarted As Boolean = False

    Public Sub New(url As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        StartHelperProcess()
        siteUrl = url
        ' Must run before ReadStateFromFile, which does nothing while uiState is Nothing.
        PrepareDataSource()
        ReadStateFromFile()
        siteUrl = url
        ' This list is only read when completing a URL in the text box.
        allConfiguredSites = AppHost.TenantSettings.PrepareAllowedTenantList()
    End Sub
#Region "Private helper functions"
    Private Sub PrepareDataSource()
        uiState = New DataTable("SiteCollections")
        ' Rows.Add calls pass values by position, so every object array added to the table must
        ' follow this order: url, image, status text, fourth column.
        uiState.Columns.AddRange(New DataColumn() {SiteUrlDataColumn, ImageDataColumn, StatusDataColumn, SiteCollectionDataColumn})
        ' Keying on SiteUrl lets Rows.Find locate rows by URL. Adding a second row with the same
        ' URL throws ConstraintException, so every add is preceded by a Find.
        uiState.PrimaryKey = New DataColumn() {SiteUrlDataColumn}
        SiteDashboardView.AutoGenerateColumns = False
        SiteDashboardView.DataSource = uiState

    End Sub

#End Region

    Private Sub PrepareChannel()
        Try
            Dim addressStrong As String = [String].Format(My.Resources.WebServiceAddressFormat, AppHost.AccountSettingsStore.GetXPlicaServiceName())
            Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_HEADER_WEB_SERVICE, addressStrong)
            xPlicaChannelFactory = New ChannelFactory(Of ActivityExport.ISiteActivityService)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.[None]), New EndpointAddress(addressStrong))
            ' A new factory and channel are made for each operation, and CloseChannel closes them
            ' afterwards.
            xPlicaProxy = xPlicaChannelFactory.CreateChannel()
        Catch exx As Exception
            Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_HEADER_WEB_SERVICE, exx.Message)
        End Try
    End Sub

    ''' <summary>
    ''' References are cleared only after a successful Close. If Close throws, as it does on a
    ''' faulted factory, the old factory and proxy stay set.
    ''' </summary>
    Private Sub CloseChannel()
        If xPlicaChannelFactory IsNot Nothing Then
            Try
                If xPlicaChannelFactory.State <> CommunicationState.Closed AndAlso xPlicaChannelFactory.State <> CommunicationState.Closing Then
                    xPlicaChannelFactory.Close()
                    xPlicaChannelFactory = Nothing
                    xPlicaProxy = Nothing
                End If
            Catch x As Exception
                Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_HEADER_WEB_SERVICE, x.Message)
            End Try
        End If
    End Sub

    Private Sub ConnectButton_Click(sender As Object, e As EventArgs) Handles ConnectButton.Click
        Try
            Dim inputURL As String = URLTextBox.Text.Trim()

            If String.IsNullOrEmpty(inputURL) Then
                MessageBox.Show(My.Resources.MSG_URL_MISSING, MessageResourcesNamespace.MessageResources.TITLE_REMOVE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            ' The indicator column is unbound while the request runs and rebound afterwards. Keep
            ' these three lines together, as in VerifyAllSite.
            IndicatorColumn.DataPropertyName = String.Empty
            processStatusUpdater.RequestStatusUpdate(Me, My.Resources.COMMAND_CONNECT, inputURL)
            IndicatorColumn.DataPropertyName = "Image"
        Catch x As Exception
            Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_UI_DICOVERER, x.Message)
        End Try
    End Sub

    Private Sub SiteDashboardView_SelectionChanged(sender As Object, e As EventArgs) Handles SiteDashboardView.SelectionChanged
        Try
            If SiteDashboardView.CurrentRow IsNot Nothing Then
                ' Remove and Verify both read the text box, so selecting a row is what targets
                ' them.
                URLTextBox.Text = CStr(SiteDashboardView.CurrentRow.Cells("SiteUrlColumn").Value)
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_UI_DICOVERER, ex.Message)
        End Try
    End Sub

    Private WithEvents processStatusUpdater As ProgressReporter = New ProgressReporter(False)

    Private Sub processStatusUpdater_StatusUpdated(sender As Object, e As StatusEventArgs) Handles processStatusUpdater.StatusUpdated
        Dim commandName As String = e.CommandName
        If commandName = My.Resources.COMMAND_CONNECT Then
            Dim siteUrl As String = String.Empty
            Dim oldImageSiteActivity As String = String.Empty
            Dim newImageSiteActivity As String = String.Empty
            Dim imageToSetForSiteActivity As Image = My.Resources.CON_Inactive
            Dim operationFailed As Boolean = False
            Try
                processStatusUpdater.UpdateStatus(My.Resources.MSG_VERIFYING)
                processStatusUpdater.SetVisiiblity(True)
                Dim manager = New CollectionModel.NodeFilter(CredentialCache.DefaultNetworkCredentials, ActivityLogExport.RemotingRequestBuilder.BuildRequestName(), SPAuthenticationMode.Federated, StsProvider.MicrosoftAzureAcs, Me)
                ' NodeFilter's cache is cleared before every connect and again when the form
                ' closes.
                CollectionModel.NodeFilter.ClearCache()
                siteUrl = DirectCast(e.Data, String)
                currentSession = manager.PrepareContextWrapper(siteUrl, "", Nothing)
                If currentSession IsNot Nothing Then
                    processStatusUpdater.UpdateStatus(My.Resources.MSG_DIALOG_PROGRESS_CONNECT)
                    ' The row is keyed by the URL the session reports, not by the typed text.
                    siteUrl = currentSession.GetSiteUrl()
                    ' This value goes into the fourth column, and DeactivateAll later passes it to
                    ' IsAlive.
                    oldImageSiteActivity = siteUrl
                    Try
                        PrepareChannel()
                        If xPlicaProxy.IsActive(currentSession.GetSiteUrl()) Then
                            newImageSiteActivity = My.Resources.PERSISTENT_CONNECTIVITY
                            imageToSetForSiteActivity = My.Resources.CON_Active
                        Else
                            newImageSiteActivity = My.Resources.INACTIVE
                            imageToSetForSiteActivity = My.Resources.CON_Inactive
                        End If
                    Finally
                        ' Closes the channel even when IsActive throws. The exception then reaches
                        ' the outer Catch, and the row is marked as error.
                        CloseChannel()
                    End Try
                Else
                    ' With no session, the row is only updated if it already exists, because
                    ' UpdateUI adds new rows only for successful checks.
                    operationFailed = True
                    newImageSiteActivity = My.Resources.NOT_YET_VERIFIED
                    imageToSetForSiteActivity = My.Resources.CON_Error
                End If

            Catch ex As Exception
                operationFailed = True
                newImageSiteActivity = My.Resources.NOT_YET_VERIFIED
                imageToSetForSiteActivity = My.Resources.CON_Error
                Call MessageBox.Show(ex.Message, MessageResourcesNamespace.MessageResources.TITLE_REMOVE, MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_CONNECT_OR_VERIFICATION_FAILED, New Object() {e.CommandName, ex.Message})
            Finally
                ' after status update complete
                UpdateUI(siteUrl, imageToSetForSiteActivity, newImageSiteActivity, oldImageSiteActivity, operationFailed)
                processStatusUpdater.SetVisiiblity(False)
            End Try
        ElseIf commandName = My.Resources.COMMAND_VERIFY_ALL Then
            processStatusUpdater.UpdateStatus(My.Resources.VERIFY_QUEUED_SITECOLLS)
            processStatusUpdater.SetVisiiblity(True)
            Try
                PrepareChannel()
                processStatusUpdater.UpdateStatus(My.Resources.VERIFY_ONGOING)

                For i As Integer = 0 To uiState.Rows.Count - 1
                    Dim dr As DataRow = Nothing
                    Try
                        dr = uiState.Rows(i)
                        Dim siteUrl As String = CStr(dr(SiteUrlDataColumn))
                        ' The status text is reset before the call, but the image keeps its old
                        ' value until the call returns or fails.
                        dr(StatusDataColumn) = My.Resources.NOT_YET_VERIFIED
                        If xPlicaProxy.IsActive(siteUrl) Then
                            dr(StatusDataColumn) = My.Resources.PERSISTENT_CONNECTIVITY
                            dr(ImageDataColumn) = My.Resources.CON_Active
                        Else
                            dr(StatusDataColumn) = My.Resources.INACTIVE
                            dr(ImageDataColumn) = My.Resources.CON_Inactive
                        End If

                        dr.AcceptChanges()
                    Catch exx As Exception
                        If dr IsNot Nothing Then
                            dr(StatusDataColumn) = My.Resources.NOT_YET_VERIFIED
                            dr(ImageDataColumn) = My.Resources.CON_Error
                        End If
                        Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_CONNECT_OR_VERIFICATION_FAILED, New Object() {e.CommandName, exx.Message})
                    Finally
                        ' AcceptChanges after each row, in success or failure, leaves every row in
                        ' Unchanged state.
                        uiState.AcceptChanges()
                    End Try
                    ' A faulted factory fails every remaining call, so the loop stops here. Rows
                    ' not yet reached keep their previous status.
                    If xPlicaChannelFactory IsNot Nothing Then
                        If xPlicaChannelFactory.State = CommunicationState.Faulted Then
                            Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_CONNECT_OR_VERIFICATION_FAILED, New Object() {e.CommandName, My.Resources.MSG_WS_UNAVAILABLE})
                            Exit For
                        End If
                    End If
                Next
            Catch x As Exception
                Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_CONNECT_OR_VERIFICATION_FAILED, New Object() {e.CommandName, x.Message})
            Finally
                CloseChannel()
            End Try

        ElseIf commandName = My.Resources.COMMAND_UPDATE_STATUS Then
            Dim serviceStarted As Boolean = False
            Dim retryCount As Integer = 0
            processStatusUpdater.UpdateStatus(My.Resources.Msg_Service_Check)
            processStatusUpdater.SetVisiiblity(True)
            ' Allows up to three attempts with a 250 ms pause after each failed one, the last
            ' included. A service that never answers therefore costs about 750 ms of sleep plus
            ' three call timeouts. Loading continues even if the service never reports mounted.
            Do
                Try
                    PrepareChannel()
                    serviceStarted = xPlicaProxy.IsMounted()
                Catch exx2 As Exception
                    Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_UI_DICOVERER, New Object() {My.Resources.MSG_RETRYING_START_SERV, retryCount, My.Resources.MSG_IS_SERVICE_RUNNING, serviceStarted, exx2.Message})
                Finally
                    retryCount += 1
                    CloseChannel()
                    If serviceStarted = False Then
                        Thread.Sleep(250)
                    End If
                End Try
            Loop While serviceStarted = False AndAlso retryCount < 3

            processStatusUpdater.UpdateStatus(My.Resources.VERIFY_QUEUED_SITECOLLS)
            processStatusUpdater.SetVisiiblity(True)
            Try
                PrepareChannel()
                allSitActivityDict = xPlicaProxy.GetAllSiteActivities()
                If uiState.Rows.Count > 0 OrElse allSitActivityDict.Keys.Count > 0 Then
                    ' update status
                    processStatusUpdater.UpdateStatus(My.Resources.VERIFY_ONGOING)
                    UpdateDataSource()
                End If
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_GET_CACHED_ACTIONS_FAILED, New Object() {My.Resources.MSG_WS_UNAVAILABLE, ex.Message})
                If allSitActivityDict Is Nothing Then
                    ' Reached when GetAllSiteActivities throws or returns Nothing. It runs before
                    ' the Finally closes the channel, because DeactivateAll returns without doing
                    ' anything once the factory or proxy is gone.
                    DeactivateAll()
                End If
            Finally
                CloseChannel()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Update Ui for IsActive Verification
    ''' </summary>
    Private Sub UpdateUI(siteUrl As String, imageToSetforSiteActivity As Image, newImageSiteActivity As String, oldImageSiteActivity As String, operationFailed As Boolean)
        Dim row As DataRow = Nothing
        Try
            If currentSession IsNot Nothing Then
                ' The session is disposed here, so every verify path, failed or not, releases it
                ' through this call.
                currentSession.Dispose()
                currentSession = Nothing
            End If
            row = uiState.Rows.Find(siteUrl)
            ' A failed check never adds a row, but an existing row gets the error status. If the
            ' failure happened before siteUrl was set, Find receives an empty string and nothing
            ' is added.
            If row Is Nothing AndAlso operationFailed = False Then
                row = uiState.Rows.Add(New Object() {siteUrl, imageToSetforSiteActivity, newImageSiteActivity, oldImageSiteActivity})
                row.AcceptChanges()
            ElseIf row IsNot Nothing Then
                row(StatusDataColumn) = newImageSiteActivity
                row(ImageDataColumn) = imageToSetforSiteActivity
                row(SiteCollectionDataColumn) = oldImageSiteActivity
                row.AcceptChanges()
            End If
        Catch exx As Exception
            Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_UI_DICOVERER, exx.Message)
        Finally
            uiState.AcceptChanges()
        End Try
    End Sub

    Private Sub SaveState()
        Try
            If uiState IsNot Nothing Then
                ' The file name is formatted with the service name, so each service gets its own
                ' cache in the user folder.
                Dim fileAppendedWithDate As String = [String].Format(My.Resources.T_REMOVE_DLG_CACHE_FILE_NAME, AppHost.AccountSettingsStore.GetXPlicaServiceName())
                Dim uiCacheFile As String = Path.Combine(AppHost.AccountSettingsStore.GetUserFolder(), fileAppendedWithDate)
                If Not Directory.Exists(AppHost.AccountSettingsStore.GetUserFolder()) Then
                    Directory.CreateDirectory(AppHost.AccountSettingsStore.GetUserFolder())
                End If
                ' Save the state to cache file.
                Using uiCacheStream As New FileStream(uiCacheFile, If(File.Exists(uiCacheFile), FileMode.Truncate, FileMode.CreateNew), FileAccess.Write)
                    uiState.WriteXml(uiCacheStream)
                End Using
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_UI_DICOVERER, ex.Message)
        End Try
    End Sub

    Private Sub ReadStateFromFile()
        Try
            If uiState IsNot Nothing Then
                Dim fileAppendedWithDate As String = [String].Format(My.Resources.T_REMOVE_DLG_CACHE_FILE_NAME, AppHost.AccountSettingsStore.GetXPlicaServiceName())
                Dim cacheFile As String = Path.Combine(AppHost.AccountSettingsStore.GetUserFolder(), fileAppendedWithDate)
                If File.Exists(cacheFile) Then
                    ' ReadXml merges into the existing table under its primary key.
                    uiState.ReadXml(Path.Combine(AppHost.AccountSettingsStore.GetUserFolder(), cacheFile))
                End If
            End If
        Catch exx As Exception
            Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_UI_DICOVERER, exx.Message)
        End Try
    End Sub

    Private Sub UpdateDataSource()

        If xPlicaProxy IsNot Nothing AndAlso uiState IsNot Nothing AndAlso allSitActivityDict IsNot Nothing Then
            Try
                ' Each site has its own Try, so one bad record is logged and skipped without
                ' stopping the rest.
                If allSitActivityDict.Keys.Count > 0 Then
                    For Each id As String In allSitActivityDict.Keys
                        Try
                            Dim site As Pelvera.Dockit.UIManagement.FederatedSiteActivity = allSitActivityDict(id)
                            Dim status As String = String.Empty
                            Dim statusImage As Image = My.Resources.CON_Inactive
                            ' A status outside these three cases leaves empty status text with the
                            ' inactive image.
                            Select Case site.IsActive
                                Case SiteStatus.Inactive
                                    status = My.Resources.INACTIVE
                                    statusImage = My.Resources.CON_Inactive
                                Case SiteStatus.NotYetVerified
                                    status = My.Resources.NOT_YET_VERIFIED
                                    statusImage = My.Resources.CON_Inactive
                                Case SiteStatus.PersistentConnectivity
                                    status = My.Resources.PERSISTENT_CONNECTIVITY
                                    statusImage = My.Resources.CON_Active
                            End Select
                            Dim dr As DataRow = uiState.Rows.Find(id)
                            If dr Is Nothing Then
                                ' New rows take LoginUrl as their fourth column. Existing rows
                                ' keep theirs and only get a new status and image.
                                dr = uiState.Rows.Add(New Object() {id, statusImage, status, site.LoginUrl})
                            Else
                                dr(StatusDataColumn) = status
                                dr(ImageDataColumn) = statusImage
                            End If
                            dr.AcceptChanges()
                        Catch exx As Exception
                            Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_UI_DICOVERER, New Object() {My.Resources.MSG_ENUMERATING, id, exx.Message})
                        Finally
                            uiState.AcceptChanges()
                        End Try
                    Next
                End If
                ' Runs after the merge, so rows matching the filter are rechecked with IsAlive,
                ' including rows the service did not report.
                DeactivateAll()

            Catch exx2 As Exception
                Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_UI_DICOVERER, exx2.Message)
            End Try
        End If

    End Sub

    Private Sub DeactivateAll()
        If xPlicaChannelFactory IsNot Nothing AndAlso xPlicaProxy IsNot Nothing AndAlso uiState IsNot Nothing Then
            Try
                ' The filter expression comes from resources, and only the rows it matches are
                ' rechecked.
                Dim rowsToDeactivate As DataRow() = uiState.[Select](My.Resources.NOT_YET_VERIFIED_TMP)
                For Each rowToDeactivate As DataRow In rowsToDeactivate
                    Try
                        ' A row without a URL is marked as error. A row without a fourth-column
                        ' value is marked inactive without calling the service.
                        If Not DBNull.Value.Equals(rowToDeactivate(SiteUrlDataColumn)) Then
                            Dim siteUrlString As String = CStr(rowToDeactivate(SiteUrlDataColumn))
                            If Not DBNull.Value.Equals(rowToDeactivate(SiteCollectionDataColumn)) Then
                                Dim siteCollId As String = CStr(rowToDeactivate(SiteCollectionDataColumn))
                                If xPlicaProxy.IsAlive(siteUrlString, siteCollId) Then
                                    '
                                    ' missed heart beat
                                    ' check if is alive from service
                                    '
                                    rowToDeactivate(ImageDataColumn) = My.Resources.CON_Active
                                    rowToDeactivate(StatusDataColumn) = My.Resources.PERSISTENT_CONNECTIVITY
                                Else
                                    ' mark a deactivated persistent connectivity as inactive
                                    rowToDeactivate(ImageDataColumn) = My.Resources.CON_Inactive
                                    rowToDeactivate(StatusDataColumn) = My.Resources.INACTIVE
                                End If
                            Else
                                rowToDeactivate(ImageDataColumn) = My.Resources.CON_Inactive
                                rowToDeactivate(StatusDataColumn) = My.Resources.INACTIVE
                            End If
                        Else
                            rowToDeactivate(ImageDataColumn) = My.Resources.CON_Error
                            rowToDeactivate(StatusDataColumn) = My.Resources.NOT_YET_VERIFIED
                        End If
                    Catch ex As Exception
                        rowToDeactivate(ImageDataColumn) = My.Resources.CON_Error
                        rowToDeactivate(StatusDataColumn) = My.Resources.NOT_YET_VERIFIED
                        Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_UI_DICOVERER, ex.Message)
                    Finally
                        rowToDeactivate.AcceptChanges()
                    End Try
                Next
            Catch exx As Exception
                Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_UI_DICOVERER, New Object() {My.Resources.MSG_ENUMERATING_PERSISTENT_CONNECTION, exx.Message})
            Finally
                uiState.AcceptChanges()
            End Try
        End If
    End Sub

    Private Sub SelectRow(selectTheSiteUrl As String)
        If uiState IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(selectTheSiteUrl) Then
            Try
                Dim row As DataRow = uiState.Rows.Find(selectTheSiteUrl)
                If row IsNot Nothing Then
                    Dim rowId As Integer = uiState.Rows.IndexOf(row)
                    ' select the currently added row.
                    If rowId >= 0 Then
                        ' Assumes the grid's row order equals the table's row order, which holds
                        ' while the grid's default view is unsorted.
                        SiteDashboardView.Rows(rowId).Selected = True
                    End If
                End If
            Catch exx As Exception
                Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_SELECTING_ROW, New Object() {selectTheSiteUrl, exx.Message})
            End Try
        End If
    End Sub

    Private Sub WS_OnFormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' State is saved on every close path, including Escape through the Cancel button.
            SaveState()
            CollectionModel.NodeFilter.ClearCache()
        Catch exx As Exception
            Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_UI_DICOVERER, exx.Message)
        End Try
    End Sub

    Private Sub VerifyAllButton_Click(sender As Object, e As EventArgs) Handles VerifyAllButton.Click
        VerifyAllSite()
    End Sub

    Private Sub VerifyAllSite()
        If uiState IsNot Nothing AndAlso uiState.Rows.Count > 0 Then
            If MessageBox.Show(My.Resources.MSG_VERIFY_ALL_SITE_WARN, My.Resources.TITLE_XPLICA, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                IndicatorColumn.DataPropertyName = String.Empty
                processStatusUpdater.RequestStatusUpdate(Me, My.Resources.COMMAND_VERIFY_ALL, Nothing)
                IndicatorColumn.DataPropertyName = "Image"
            End If
        End If

    End Sub

    Private Sub RemoveButton_Click(sender As Object, e As EventArgs) Handles RemoveButton.Click

        Try
            If SiteDashboardView.RowCount > 0 AndAlso uiState IsNot Nothing Then
                Dim siteUrlString As String = URLTextBox.Text
                ' Find matches the untrimmed text exactly, unlike the trimmed URL that Verify
                ' uses, so stray spaces leave the row in place.
                Dim rowToRemove = uiState.Rows.Find(siteUrlString)
                If rowToRemove IsNot Nothing Then
                    uiState.Rows.Remove(rowToRemove)
                    uiState.AcceptChanges()
                    ' The local row is removed regardless. The service entry is deleted only when
                    ' a proxy is held at this moment.
                    If xPlicaProxy IsNot Nothing Then
                        xPlicaProxy.DeleteSiteActivity(siteUrlString)
                    End If
                End If
            End If
        Catch exx As Exception
            Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_DELETING_ROW, exx.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Checks whether another instance of the process is running.
    ''' </summary>
    Public Shared Function IsAnotherInstanceRunning() As Boolean
        Dim isProcessRunning As Boolean = False
        Dim currentProcess As Process() = Nothing
        Try
            currentProcess = Process.GetProcessesByName(My.Resources.T_CB_3)
            If currentProcess IsNot Nothing Then
                If currentProcess.Length > 0 Then
                    isProcessRunning = True
                End If
            End If
        Catch exx As InvalidOperationException
            ' Any failure to enumerate processes counts as running, so callers lean toward
            ' assuming an instance exists.
            isProcessRunning = True
            Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_UI_DICOVERER, exx.Message)
        Catch ex As Exception
            isProcessRunning = True
            Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_UI_DICOVERER, ex.Message)
        End Try
        Return isProcessRunning
    End Function

    ''' <summary>
    ''' Called from every constructor. A launch failure, including a declined elevation prompt, is
    ''' logged and leaves _helperStarted False.
    ''' </summary>
    Public Shared Sub StartHelperProcess()
        Try
            Dim xplicaService As Process = New Process()
            xplicaService.EnableRaisingEvents = True
            xplicaService.StartInfo.FileName = Application.StartupPath & My.Resources.T_CB_6
            xplicaService.StartInfo.Arguments = String.Empty
            ' The runas verb requests elevation and needs shell execute, which is the default for
            ' Process.StartInfo on .NET Framework.
            xplicaService.StartInfo.Verb = My.Resources.RUNAS_VERB
            xplicaService.Start()
            _helperStarted = True
        Catch ex As Exception
            _helperStarted = False
            Logging.LogManager.GetLogger().WriteToLog("WS_Delete_Dialog", My.Resources.MSG_UI_DICOVERER, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles Shown rather than Load, so data loading starts once the form is visible.
    ''' </summary>
    Private Sub WS_Load(sender As Object, e As EventArgs) Handles MyBase.Shown
        Task.Factory.StartNew(AddressOf LoadData, TaskCreationOptions.LongRunning)
    End Sub

    Private Sub URLTextBox_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles URLTextBox.PreviewKeyDown
        ' On Enter or Tab, text without the tenant prefix gets only a scheme added. The first
        ' configured site containing the text, compared case-insensitively, decides between https
        ' and http, and the typed text follows the scheme.
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
            If Not URLTextBox.Text.StartsWith(My.Resources.TENANT_PREFIX) Then
                Dim searchText As String = URLTextBox.Text
                ' Contains("") is always true, so an empty box gets the scheme of the first
                ' configured site.
                Dim allowedTenant As String = Array.Find(Of String)(allConfiguredSites.ToArray(), Function(x) x.ToUpper().Contains(searchText.ToUpper()))
                If Not String.IsNullOrEmpty(allowedTenant) Then
                    If allowedTenant.Contains(My.Resources.TENANT_HTTPS) Then
                        URLTextBox.Text = My.Resources.TENANT_HTTPS & searchText
                    Else
                        URLTextBox.Text = My.Resources.TENANT_HTTP & searchText
                    End If
                    URLTextBox.SelectionStart = URLTextBox.Text.Length
                    URLTextBox.SelectionLength = 0
                End If
            End If
        End If
    End Sub

    Private Sub LoadData()
        ' The pause runs on a pool thread. The work is then marshalled back with BeginInvoke,
        ' because the grid and its table may only be touched on the UI thread.
        Threading.Thread.Sleep(250)
        Me.BeginInvoke(Sub()
                           processStatusUpdater.RequestStatusUpdate(Me, My.Resources.COMMAND_UPDATE_STATUS, Nothing)
                           ' first time set the image to the proper data column
                           IndicatorColumn.DataPropertyName = "Image"
                           ' Selects the URL passed to the constructor, if the loaded table
                           ' contains it.
                           SelectRow(siteUrl)
                       End Sub)

    End Sub

End Class
End Namespace
