Imports Pelvera.DocKIT
Imports Pelvera.DocKIT.Importing
Imports Pelvera.DocKIT.AllList
Imports System.Net
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.ServiceModel
Imports System.IO
Imports Pelvera.DocKIT.UIManagement
Imports Pelvera.Windows.Application.Logging
Imports ActivityExport
Imports TaskWizard

Namespace SharePointConnection
Partial Public Class SsoDashboardForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This value is shared by all instances and is set by the last launch attempt.
    ''' </summary>
    Public Shared IsServiceLaunched As Boolean = False

    Private m_siteUrl As String = String.Empty
    Private m_webSsoDataTable As DataTable = Nothing
    Private m_webSsoConnections As Dictionary(Of String, SiteActivity) = Nothing
    ''' <summary>
    ''' The factory and channel are created again for each operation and are not kept between
    ''' operations.
    ''' </summary>
    Private WebSsoProxyFactory As ChannelFactory(Of ISiteActivityService)
    Private WebSsoProxy As ISiteActivityService

    ''' <summary>
    ''' SiteUrlColumn in the grid binds to this column by name.
    ''' </summary>
    Private SiteUrlDataColumn As New DataColumn(UiText.ghv(), GetType(String), String.Empty, MappingType.Attribute)
    Private StatusImageColumn As New DataColumn(UiText.ggf(), GetType(Bitmap), String.Empty, MappingType.Hidden)
    ''' <summary>
    ''' SharedCredentialColumn in the grid binds to this column's name, so that grid column shows
    ''' the status text.
    ''' </summary>
    Private StatusDescriptionColumn As New DataColumn(UiText.ghw(), GetType(String), String.Empty, MappingType.Hidden)
    Private SharedCredentialDataColumn As New DataColumn(UiText.ghx(), GetType(String), String.Empty, MappingType.Attribute)

    Private WithEvents processStatusUpdater As New Pelvera.Windows.Application.UI.ProcessStatusUpdater(False)

    ''' <summary>
    ''' InitializeComponent must run first because CreateDataTable binds the grid. CreateDataTable
    ''' must run before LoadWebSsoConnections because loading does nothing without a table, and
    ''' ReadXml needs the columns to exist already.
    ''' </summary>
    Public Sub New(ByVal siteUrl As String)
        InitializeComponent()
        ' The companion executable is started on every construction. A failed start is only logged
        ' and clears IsServiceLaunched, so the dialog still opens.
        LaunchCompanionApp()
        m_siteUrl = siteUrl
        CreateDataTable()
        LoadWebSsoConnections()
        m_siteUrl = siteUrl
    End Sub

    Private Sub CreateDataTable()
        m_webSsoDataTable = New DataTable(UiText.ghu())
        m_webSsoDataTable.Columns.AddRange(New DataColumn() {SiteUrlDataColumn, StatusImageColumn, StatusDescriptionColumn, SharedCredentialDataColumn})
        ' The site URL is the key, so Rows.Find works on it and adding a second row with the same
        ' URL throws a ConstraintException. The table's CaseSensitive is left false, so URLs that
        ' differ only in case count as the same key.
        m_webSsoDataTable.PrimaryKey = New DataColumn() {SiteUrlDataColumn}
        ' AutoGenerateColumns must be False before DataSource is set. Otherwise the grid would add
        ' its own columns next to the designer's.
        WebSsoDashboardView.AutoGenerateColumns = False
        WebSsoDashboardView.DataSource = m_webSsoDataTable
    End Sub

    ''' <summary>
    ''' CreateChannel does not contact the service, so an unreachable pipe shows up at the first
    ''' call. If creation fails, the failure is only logged and the proxy fields keep their previous
    ''' values, which may be Nothing. Callers then fail on the proxy call inside their own handlers.
    ''' </summary>
    Private Sub CreateSoapConnection()
        Try
            Dim WebSsoProxyAddress As String = String.Format(UiText.eze(), NameRules.PathRules.sgjZ0Z())
            WebSsoProxyFactory = New ChannelFactory(Of ISiteActivityService)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), _
                                                                                New EndpointAddress(WebSsoProxyAddress))
            WebSsoProxy = WebSsoProxyFactory.CreateChannel()

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ght(), ex.Message)
        End Try
    End Sub


    Private Sub CloseSoapConnection()
        If WebSsoProxyFactory IsNot Nothing Then
            Try
                If WebSsoProxyFactory.State <> CommunicationState.Closed AndAlso _
                    WebSsoProxyFactory.State <> CommunicationState.Closing Then
                    WebSsoProxyFactory.Close()
                    WebSsoProxyFactory = Nothing
                    WebSsoProxy = Nothing
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ghs(), ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Input is trimmed, and an empty or blank URL shows a warning and starts no process.
    ''' </summary>
    Private Sub ConnectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectButton.Click
        Try
            Dim UrlText As String = URLTextBox.Text.Trim()
            If String.IsNullOrEmpty(UrlText) Then
                MessageBox.Show(UiText.ghr(), _
                                Pelvera.Windows.Application.Usage.Product.Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            ' The indicator column is detached from the table's image column while the process
            ' runs and is bound again afterwards. Binding it again makes the grid show the images
            ' written in the meantime.
            IndicatorColumn.DataPropertyName = String.Empty
            processStatusUpdater.StartProcess(Me, UiText.ghe(), UrlText)
            IndicatorColumn.DataPropertyName = UiText.ggf()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.epw(), ex.Message)
        End Try
    End Sub

    Private Sub WebSsoDashboardView_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WebSsoDashboardView.SelectionChanged
        Try
            If WebSsoDashboardView.CurrentRow IsNot Nothing Then
                URLTextBox.Text = CType(WebSsoDashboardView.CurrentRow.Cells(UiText.ghp()).Value, String)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ghq(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Three process names are handled here: a connect started by ConnectButton, a verify-all
    ''' started by VerifyAllButton, and the initial load started when the form is shown.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

        Select Case e.ProcessName

            Case UiText.ghe()

                Dim siteUrl As String = String.Empty
                Dim urlId As String = String.Empty
                Dim activityStatus As String = String.Empty

                Dim statusImage As Image = My.Resources.CON_Inactive
                Dim isErrorConnectionTask As Boolean = False

                Try

                    processStatusUpdater.OnProcessStatusUpdate(UiText.dac())

                    processStatusUpdater.MarqueeStyle = True

                    Dim GlobalSoapConnectionManager As New SharePointClientHost.SharePointConnection2(System.Net.CredentialCache.DefaultNetworkCredentials, _
                                                    ClientIdentity.bmv(), SPAuthenticationMode.FormsAuthentication, _
                                                    StsProvider.Adfs, Me)

                    SharePointClientHost.SharePointConnection2.FryoM()

                    ' This is the trimmed URL passed by ConnectButton_Click.
                    siteUrl = DirectCast(e.ProcessStartInfo, String)
                    isLoginPageErrorWSSSite = GlobalSoapConnectionManager.ConnectToWeb(siteUrl, "", Nothing)

                    If isLoginPageErrorWSSSite IsNot Nothing Then

                        processStatusUpdater.OnProcessStatusUpdate(UiText.ghf())

                        ' Both the key and the stored connection URL become the URL the connection
                        ' returns, not the text typed by the user. If an exception occurs before
                        ' this point, siteUrl stays empty or keeps the typed text.
                        siteUrl = isLoginPageErrorWSSSite.GetObjectUrl()
                        urlId = siteUrl

                        Try
                            ' A proxy is opened for this one query and closed in the Finally.
                            CreateSoapConnection()
                            If WebSsoProxy.IsActive(isLoginPageErrorWSSSite.GetObjectUrl()) Then
                                activityStatus = UiText.ggs()
                                statusImage = My.Resources.CON_Active
                            Else
                                activityStatus = UiText.ghg()
                                statusImage = My.Resources.CON_Inactive
                            End If
                        Finally
                            CloseSoapConnection()
                        End Try

                    Else
                        isErrorConnectionTask = True
                        activityStatus = UiText.ggu()
                        statusImage = My.Resources.CON_Error
                    End If

                Catch ex As Exception
                    isErrorConnectionTask = True
                    activityStatus = UiText.ggu()
                    statusImage = My.Resources.CON_Error
                    'log & display
                    MessageBox.Show(ex.Message, Pelvera.Windows.Application.Usage.Product.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.dae(), e.ProcessName, ex.Message)
                Finally

                    ' This always runs, even on failure. For a failed connection the error flag is
                    ' set, so a URL not yet in the table gets no row.
                    UpdateGetConnectivityStatus(siteUrl, statusImage, activityStatus, urlId, isErrorConnectionTask)

                    processStatusUpdater.MarqueeStyle = False

                End Try
                Exit Select

            Case UiText.ggo()

                processStatusUpdater.OnProcessStatusUpdate(UiText.ghh())

                processStatusUpdater.MarqueeStyle = True

                Try

                    CreateSoapConnection()

                    processStatusUpdater.OnProcessStatusUpdate(UiText.ghi())

                    Dim rowIndex As Integer

                    For rowIndex = 0 To m_webSsoDataTable.Rows.Count - 1

                        Dim row As DataRow = Nothing

                        Try
                            row = m_webSsoDataTable.Rows(rowIndex)
                            Dim siteUrl As String = CType(row(SiteUrlDataColumn), String)

                            ' An interim status is written first. If IsActive then throws, the
                            ' catch replaces it with the error status, so the row never stays in
                            ' the interim state.
                            row(StatusDescriptionColumn) = UiText.ghj()

                            If WebSsoProxy.IsActive(siteUrl) Then
                                row(StatusDescriptionColumn) = UiText.ggs()
                                row(StatusImageColumn) = My.Resources.CON_Active
                            Else
                                row(StatusDescriptionColumn) = UiText.ggt()
                                row(StatusImageColumn) = My.Resources.CON_Inactive
                            End If

                            row.AcceptChanges()

                        Catch ex As Exception
                            If row IsNot Nothing Then
                                row(StatusDescriptionColumn) = UiText.ggu()
                                row(StatusImageColumn) = My.Resources.CON_Error
                            End If
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.dae(), e.ProcessName, ex.Message)
                        Finally
                            m_webSsoDataTable.AcceptChanges()
                        End Try

                        ' Once the channel factory is faulted, the remaining rows are left
                        ' untouched. This stops the loop from repeating calls that would only
                        ' fail.
                        If (WebSsoProxyFactory IsNot Nothing) AndAlso (WebSsoProxyFactory.State = CommunicationState.Faulted) Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.dae(), e.ProcessName, UiText.ghk())
                            Exit Try
                        End If

                    Next

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.dae(), e.ProcessName, ex.Message)
                Finally
                    CloseSoapConnection()
                End Try

            Case UiText.dmk()
                Dim isWebSsoServiceActive As Boolean = False
                Dim queryCount As Integer = 0

                processStatusUpdater.OnProcessStatusUpdate(UiText.ghl())
                processStatusUpdater.MarqueeStyle = True

                ' The service gets up to 3 tries to report that it is mounted, with 250 ms between
                ' failed tries. That is at most 750 ms of waiting, because a failed last try also
                ' waits. Loading continues afterwards even if the service never answered.
                Do
                    Try
                        'Create web sso client proxy
                        CreateSoapConnection()
                        isWebSsoServiceActive = WebSsoProxy.IsMounted()
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.eob(), _
                                            UiText.ghm(), queryCount, UiText.gbc(), isWebSsoServiceActive, ex.Message)
                    Finally
                        queryCount += 1
                        'Close soap connection
                        CloseSoapConnection()
                        If isWebSsoServiceActive = False Then
                            'Some delay before trying again
                            System.Threading.Thread.Sleep(250)
                        End If
                    End Try
                Loop While isWebSsoServiceActive = False AndAlso queryCount < 3

                processStatusUpdater.OnProcessStatusUpdate(UiText.ghh())
                processStatusUpdater.MarqueeStyle = True
                Try

                    'Create web sso client proxy
                    CreateSoapConnection()

                    'Get webSsoConnections
                    m_webSsoConnections = WebSsoProxy.GetAllSiteActivities()

                    'Load the connections into grid if the table is populated.
                    If m_webSsoDataTable.Rows.Count > 0 OrElse m_webSsoConnections.Keys.Count > 0 Then
                        processStatusUpdater.OnProcessStatusUpdate(UiText.ghi())
                        PopulateDataTable()
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ghn(), _
                                        UiText.gho(), ex.Message)
                    ' When the service list could not be fetched, the rows loaded from file are
                    ' still rechecked. CheckForConnectivityStatus returns at once if no proxy
                    ' exists.
                    If m_webSsoConnections Is Nothing Then
                        CheckForConnectivityStatus()
                    End If
                Finally
                    CloseSoapConnection()
                End Try
        End Select
    End Sub
    ''' <summary>
    ''' The connection result is released first, whatever happens to the row. An existing row gets
    ''' its status, image and connection URL replaced. A new row is added only when
    ''' isErrorConnectionTask is False.
    ''' </summary>
    Private Sub UpdateGetConnectivityStatus(ByVal siteId As String, ByVal statusImage As Image, ByVal activityStatus As String, ByVal connectionUrl As String, ByVal isErrorConnectionTask As Boolean)
        Dim row As DataRow = Nothing
        Try
            If isLoginPageErrorWSSSite IsNot Nothing Then
                isLoginPageErrorWSSSite.Dispose()
                isLoginPageErrorWSSSite = Nothing
            End If
            row = m_webSsoDataTable.Rows.Find(siteId)
            If row Is Nothing AndAlso isErrorConnectionTask = False Then
                row = m_webSsoDataTable.Rows.Add(siteId, statusImage, activityStatus, connectionUrl)
                row.AcceptChanges()
            Else
                row(StatusDescriptionColumn) = activityStatus
                row(StatusImageColumn) = statusImage
                row(SharedCredentialDataColumn) = connectionUrl
                row.AcceptChanges()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ghd(), ex.Message)
        Finally
            m_webSsoDataTable.AcceptChanges()
        End Try
    End Sub

    ''' <summary>
    ''' DataTable.WriteXml writes the rows without a schema. Reading them back depends on
    ''' CreateDataTable having built the same columns and table name.
    ''' </summary>
    Private Sub PersistWebSsoConnections()
        Try
            If m_webSsoDataTable IsNot Nothing Then
                Dim dataSetFilePath As String
                Dim fileName As String = String.Format(UiText.gha(), _
                                                       NameRules.PathRules.sgjZ0Z())
                dataSetFilePath = Path.Combine(NameRules.PathRules.GetSettingsFolder(), fileName)
                If Not Directory.Exists(NameRules.PathRules.GetSettingsFolder()) Then
                    Directory.CreateDirectory(NameRules.PathRules.GetSettingsFolder())
                End If
                ' An existing file is truncated, so a shorter list leaves no old content at the
                ' end.
                Using dataSetFileStream As New FileStream(dataSetFilePath, If(File.Exists(dataSetFilePath), FileMode.Truncate, FileMode.CreateNew), FileAccess.Write)
                    m_webSsoDataTable.WriteXml(dataSetFileStream)
                End Using
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ghc(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A missing file leaves the table empty. A file that cannot be read, for example one with
    ''' duplicate URLs, is logged and nothing is shown to the user.
    ''' </summary>
    Private Sub LoadWebSsoConnections()
        Try
            If m_webSsoDataTable IsNot Nothing Then
                Dim dataSetFilePath As String
                Dim fileName As String = String.Format(UiText.gha(), _
                                                       NameRules.PathRules.sgjZ0Z())
                dataSetFilePath = Path.Combine(NameRules.PathRules.GetSettingsFolder(), fileName)
                If File.Exists(dataSetFilePath) Then
                    m_webSsoDataTable.ReadXml(Path.Combine(NameRules.PathRules.GetSettingsFolder(), dataSetFilePath))
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ghb(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' New URLs are added with the service's login URL as the connection URL. Existing rows keep
    ''' their connection URL and get only a new status. A status not listed below shows empty text
    ''' with the inactive image. A failing entry is logged and skipped.
    ''' </summary>
    Private Sub PopulateDataTable()
        Dim urlKey As String
        Dim statusImage As Image
        Dim activityStatus As SiteActivity
        Dim currentStatus As String
        Dim row As DataRow
        Try
            If WebSsoProxy IsNot Nothing AndAlso m_webSsoDataTable IsNot Nothing AndAlso m_webSsoConnections IsNot Nothing Then
                If m_webSsoConnections.Keys.Count > 0 Then
                    For Each urlKey In m_webSsoConnections.Keys
                        Try
                            activityStatus = m_webSsoConnections(urlKey)
                            currentStatus = String.Empty
                            statusImage = My.Resources.CON_Inactive

                            Select Case activityStatus.IsActive
                                Case SiteStatus.Inactive
                                    currentStatus = UiText.ggt()
                                    statusImage = My.Resources.CON_Inactive
                                Case SiteStatus.NotYetVerified
                                    currentStatus = UiText.ggx()
                                    statusImage = My.Resources.CON_Inactive
                                Case SiteStatus.PersistentConnectivity
                                    currentStatus = UiText.ggs()
                                    statusImage = My.Resources.CON_Active
                            End Select

                            row = m_webSsoDataTable.Rows.Find(urlKey)
                            If row Is Nothing Then
                                row = m_webSsoDataTable.Rows.Add(urlKey, statusImage, currentStatus, activityStatus.LoginUrl)
                            Else
                                row(StatusDescriptionColumn) = currentStatus
                                row(StatusImageColumn) = statusImage
                            End If
                            row.AcceptChanges()
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ggy(), _
                                                UiText.ggz(), urlKey, ex.Message)
                            'Just continue
                        Finally
                            m_webSsoDataTable.AcceptChanges()
                        End Try
                    Next urlKey
                End If
                ' This recheck may overwrite the statuses set above for the rows it selects.
                Me.CheckForConnectivityStatus()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ggy(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A row without a URL is marked as an error. A row without a connection URL is marked inactive
    ''' without asking the service. Any other row is checked with both values. A failure on one row
    ''' marks only that row as an error.
    ''' </summary>
    Private Sub CheckForConnectivityStatus()
        Dim row As DataRow
        Dim dataRows() As DataRow
        Dim webSsoUrl As String
        Dim localConnectionUrl As String

        If WebSsoProxyFactory IsNot Nothing AndAlso WebSsoProxy IsNot Nothing AndAlso m_webSsoDataTable IsNot Nothing Then
            Try

                dataRows = m_webSsoDataTable.Select(UiText.ggr())

                For Each row In dataRows
                    Try
                        If Not DBNull.Value.Equals(row(SiteUrlDataColumn)) Then
                            webSsoUrl = CType(row(SiteUrlDataColumn), String)
                            If Not DBNull.Value.Equals(row(SharedCredentialDataColumn)) Then
                                localConnectionUrl = CType(row(SharedCredentialDataColumn), String)
                                If WebSsoProxy.IsAlive(webSsoUrl, localConnectionUrl) Then
                                    row(StatusImageColumn) = My.Resources.CON_Active
                                    row(StatusDescriptionColumn) = UiText.ggs()
                                Else
                                    row(StatusImageColumn) = My.Resources.CON_Inactive
                                    row(StatusDescriptionColumn) = UiText.ggt()
                                End If
                            Else
                                row(StatusImageColumn) = My.Resources.CON_Inactive
                                row(StatusDescriptionColumn) = UiText.ggt()
                            End If
                        Else
                            row(StatusImageColumn) = My.Resources.CON_Error
                            row(StatusDescriptionColumn) = UiText.ggu()
                        End If
                    Catch ex As Exception
                        row(StatusImageColumn) = My.Resources.CON_Error
                        row(StatusDescriptionColumn) = UiText.ggu()
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ggv(), ex.Message)
                    Finally
                        row.AcceptChanges()
                    End Try
                Next

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ggv(), _
                                    UiText.ggw(), ex.Message)
            Finally
                m_webSsoDataTable.AcceptChanges()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' This relies on the grid listing rows in table order, since the table row index is used as
    ''' the grid row index. A sorted grid would select a different row.
    ''' </summary>
    Private Sub SelectSiteUrl(ByVal showSiteUrl As String)
        Dim row As DataRow
        Dim rowIndex As Integer

        If (m_webSsoDataTable IsNot Nothing) AndAlso String.IsNullOrWhiteSpace(showSiteUrl) = False Then
            Try
                row = m_webSsoDataTable.Rows.Find(showSiteUrl)
                If row IsNot Nothing Then
                    rowIndex = m_webSsoDataTable.Rows.IndexOf(row)

                    If rowIndex >= 0 Then
                        WebSsoDashboardView.Rows(rowIndex).Selected = True
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ggq(), showSiteUrl, ex.Message)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' The list is saved on every close, including Cancel. The save logs its own failures, so a
    ''' failed save does not stop the close.
    ''' </summary>
    Private Sub SsoDashboardForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            PersistWebSsoConnections()
            SharePointClientHost.SharePointConnection2.FryoM()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ggp(), ex.Message)
        End Try
    End Sub

    Private Sub VerifyAllButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerifyAllButton.Click
        VerifyiAllButtonClick()
    End Sub

    ''' <summary>
    ''' Nothing happens on an empty table. The check runs only after the user answers Yes.
    ''' </summary>
    Private Sub VerifyiAllButtonClick()
        If (m_webSsoDataTable IsNot Nothing) AndAlso (m_webSsoDataTable.Rows.Count > 0) Then
            Dim dResult As DialogResult = MessageBox.Show(UiText.ggm(), _
                                    UiText.ggn(), MessageBoxButtons.YesNo, _
                                    MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

            If dResult = DialogResult.Yes Then
                IndicatorColumn.DataPropertyName = String.Empty

                processStatusUpdater.StartProcess(Me, UiText.ggo(), Nothing)

                IndicatorColumn.DataPropertyName = UiText.ggf()

            End If
        End If

    End Sub

    ''' <summary>
    ''' The row to remove is found from the text box, not the grid selection. SelectionChanged keeps
    ''' the two in step, but a URL typed by hand that is not in the table removes nothing.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        Dim siteUrlValue As String
        Dim row As DataRow
        Try
            If WebSsoDashboardView.RowCount > 0 AndAlso m_webSsoDataTable IsNot Nothing Then
                siteUrlValue = URLTextBox.Text

                row = m_webSsoDataTable.Rows.Find(siteUrlValue)

                If row IsNot Nothing Then
                    m_webSsoDataTable.Rows.Remove(row)
                    m_webSsoDataTable.AcceptChanges()
                    ' The service entry is deleted only when a proxy exists. Otherwise the row
                    ' leaves only the local list, which is written to file on close.
                    If WebSsoProxy IsNot Nothing Then
                        WebSsoProxy.DeleteSiteActivity(siteUrlValue)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ggl(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Any failure to list processes counts as running, so this method errs on the side of
    ''' reporting that the service is running.
    ''' </summary>
    Public Shared Function IsProcessAlreadyRunning() As Boolean

        Dim hasServiceStarted As Boolean = False
        Dim processes() As Process = Nothing

        Try
            processes = Process.GetProcessesByName(UiText.ggj())
            If processes IsNot Nothing AndAlso processes.Length > 0 Then
                hasServiceStarted = True
            End If
        Catch ex1 As System.InvalidOperationException
            hasServiceStarted = True
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ggk(), ex1.Message)
        Catch ex2 As Exception
            hasServiceStarted = True
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ggk(), ex2.Message)
        End Try
        Return hasServiceStarted
    End Function

    ''' <summary>
    ''' The file name is joined to the startup path as is, with no separator added.
    ''' IsServiceLaunched shows only whether Start threw.
    ''' </summary>
    Public Shared Sub LaunchCompanionApp()
        Try
            Dim companionProcess As New Process()
            companionProcess.EnableRaisingEvents = True
            companionProcess.StartInfo.FileName = System.Windows.Forms.Application.StartupPath & UiText.gpw()
            companionProcess.StartInfo.Arguments = String.Empty
            companionProcess.StartInfo.Verb = UiText.ggg()
            companionProcess.Start()
            IsServiceLaunched = True
        Catch ex As Exception
            IsServiceLaunched = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ggh(), UiText.ggi(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A 250 ms pause on a separate thread, followed by BeginInvoke, makes the load run on the UI
    ''' thread after the dialog is visible. Afterwards the URL given to the constructor is selected.
    ''' </summary>
    Private Sub SsoDashboardForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        'To populate the table after the dialog is loaded using the easy async pattern.
        Dim myTask As Threading.Tasks.Task = Threading.Tasks.Task.Factory.StartNew(Sub()
                                                                                       System.Threading.Thread.Sleep(250)
                                                                                       Me.BeginInvoke(Sub()
                                                                                                          'Start the process using process status updater.
                                                                                                          'This updater shows the user friendly status of the process while it starts.
                                                                                                          processStatusUpdater.StartProcess(Me, UiText.dmk(), Nothing)
                                                                                                          IndicatorColumn.DataPropertyName = UiText.ggf()
                                                                                                          'This method selects the SSO connection to focus.
                                                                                                          SelectSiteUrl(m_siteUrl)
                                                                                                      End Sub)
                                                                                   End Sub, System.Threading.Tasks.TaskCreationOptions.LongRunning)
    End Sub

End Class
End Namespace
