' A wizard page that lets the user choose a destination site by address, connect to it with the
' current Windows user or other credentials, browse it for a target list, and manage metadata and
' delete rules. The two rule grids are bound to filtered views over the settings' content table.
' The connect and Browse buttons normalize the address and call ConnectToSite. ConnectToSite runs
' the connect work on a background task runner, and TaskRunner_Work fills remoteSite, objectType,
' selectedList and connectError. A non-empty UrlTextBox.Tag marks a live connection for the
' current text. ShowBrowseDialog hands the connection to the shared browse dialog and reads the
' chosen list and credentials back, and Save publishes the site, its support flag and the list to
' the wizard state.
Imports App.MetadataPages
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace ScheduleTaskUi
''' <summary>
''' Shared state lives in fields: remoteSite, credentials, UrlTextBox.Tag and
''' browseDialog.ConnectedUrl. Every button handler reads them to decide whether it must reconnect
''' before opening a dialog.
''' </summary>
Public Class DestinationSitePage
    Inherits WizardViews.WizardPageBase
    Implements WizardViews.IWizardPageView

#Region " Variable Declaration "

    ''' <summary>
    ''' Starts as the settings passed to the constructor. Load replaces it with the wizard state's
    ''' CurrentSettings, and every later read and write goes to that object.
    ''' </summary>
    Dim settings As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings
    ''' <summary>
    ''' Filled by the connect task. Before each new connection the previous value is disposed and
    ''' set to Nothing. SiteClient, Save and ShowBrowseDialog pass it on.
    ''' </summary>
    Dim remoteSite As RemoteSiteModel.ConnectedSiteInfo
    Dim loadedSite As RemoteSiteModel.ConnectedSiteInfo
    ''' <summary>
    ''' The address captured at the start of ConnectToSite. The connect task resolves it, and the
    ''' button handlers reuse it as the Tag when an existing connection can be kept.
    ''' </summary>
    Dim siteUrl As String
    Dim targetList As RemoteSiteModel.SiteList
    ''' <summary>
    ''' One instance for the page's whole lifetime, so its tree and ConnectedUrl survive between
    ''' openings. An empty ConnectedUrl makes Add, Edit and Remove connect again first.
    ''' </summary>
    Dim browseDialog As New PageDialogs.BrowseDialog
    Dim userName As String
    Dim listNameValue As String
    ''' <summary>
    ''' Declared WithEvents, so the runner's WorkStarted event reaches TaskRunner_Work. StartTask
    ''' assigns a new runner for each run and clears the field afterwards.
    ''' </summary>
    Private WithEvents taskRunner As New WizardViews.BackgroundTaskRunner(False)
    ''' <summary>
    ''' Holds DefaultCredentials for the current user, or a NetworkCredential. It is passed to the
    ''' connection, the browse dialog and both editor dialogs.
    ''' </summary>
    Dim credentials As System.Net.ICredentials
    Dim itemCountValue As Object
    ''' <summary>
    ''' Set to 1 by ConnectToSite just before it prompts, so PromptCredentials returns True on OK.
    ''' PromptCredentials puts it back to 0.
    ''' </summary>
    Dim retryConnect As Integer = 0
    ''' <summary>
    ''' Recomputed only when the connected server's family is non-zero. Otherwise it keeps its last
    ''' value, which starts as False.
    ''' </summary>
    Dim siteSupported As Boolean = False
    ''' <summary>
    ''' Kept as a field because the support check after connecting needs the same connection object.
    ''' </summary>
    Dim connection As RemoteConnection.WebConnection
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The action type decides which rule tab stays: Export drops the delete-rules tab and Import
    ''' drops the metadata tab. Any other action type keeps both tabs.
    ''' </summary>
    Public Sub New(ByVal title As String, ByVal taskSettings As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings)
        MyBase.New(title)
        Me.settings = taskSettings
        Me.InitializeComponent()
        If Me.settings.GetActionType() = Pelvera.DocKIT.AllList.BaseActionType.Export Then
            Me.__n7fc9f99984959c3a45b80cfe(MessageText.bwx)
            Me.ContentTabs.TabPages.Remove(Me.DeleteRulesTab)
        ElseIf Me.settings.GetActionType() = Pelvera.DocKIT.AllList.BaseActionType.Import Then
            Me.__n7fc9f99984959c3a45b80cfe(MessageText.bwy)
            Me.ContentTabs.TabPages.Remove(Me.MetadataTab)
        End If

    End Sub
#End Region

#Region "Static Variables"
    ''' <summary>
    ''' Passed to every GetObjectAtUrl call and read right after it, to decide whether the found
    ''' object is a list.
    ''' </summary>
    Dim objectType As RemoteObjectType = Nothing
    Dim remoteObject As Object = Nothing
    Dim selectedList As RemoteSiteModel.SiteList = Nothing
    ''' <summary>
    ''' Holds the target library address that ShowBrowseDialog last wrote into the text box, or
    ''' nothing. MetadataConnectButton_Click compares the typed address with it to recognise a
    ''' connection it can keep.
    ''' </summary>
    Dim libraryUrlBuffer As New System.Text.StringBuilder
    ''' <summary>
    ''' The result of the last ConnectToSite call that finished. While it is False, Add, Edit and
    ''' Remove connect before opening their dialogs.
    ''' </summary>
    Dim isConnected As Boolean = False
    ''' <summary>
    ''' Both views wrap the same ContentTable with different row filters, so each grid shows its own
    ''' subset and both see changes to the table.
    ''' </summary>
    Dim metadataView As DataView = Nothing
    Dim deleteView As DataView = Nothing
    ''' <summary>
    ''' Starts True, so a new task connects without a prompt. Load sets it False for saved
    ''' non-current-user credentials, which forces a prompt.
    ''' </summary>
    Dim credentialsChanged As Boolean = True
    ''' <summary>
    ''' Empty after a successful connect task. ConnectToSite reads it as soon as StartTask returns
    ''' to decide success or failure.
    ''' </summary>
    Dim connectError As String = String.Empty
    ''' <summary>
    ''' Receives the message of an ApplicationException from the connect task, kept apart from
    ''' connectError.
    ''' </summary>
    Dim appError As String = String.Empty
#End Region

#Region "Properties"

    Public ReadOnly Property LibraryTitle() As String
        Get
            Return Me.userName
        End Get
    End Property

    Public ReadOnly Property ListName() As String
        Get
            Return Me.listNameValue
        End Get
    End Property

    ''' <summary>
    ''' CInt turns an unset (Nothing) value into 0.
    ''' </summary>
    Public ReadOnly Property ItemCount() As Integer
        Get
            Return CInt(Me.itemCountValue)
        End Get
    End Property

    ''' <summary>
    ''' The live site from the last connect task; Nothing before the first connection and after a
    ''' failed one.
    ''' </summary>
    Public ReadOnly Property SiteClient() As RemoteSiteModel.ConnectedSiteInfo
        Get
            Return Me.remoteSite
        End Get
    End Property

#End Region

#Region "Overrides - WizardPage"

    Public Overrides ReadOnly Property SupportsCancel() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish is offered only when the navigator has no next view.
    ''' </summary>
    Public Overrides ReadOnly Property SupportsFinish() As Boolean
        Get
            Return (Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsBack() As Boolean
        Get
            Return (Not (Me.Navigator.PreviousViewName = String.Empty))
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsNext() As Boolean
        Get
            Return (Not (Me.Navigator.NextViewName = String.Empty))
        End Get
    End Property

    ''' <summary>
    ''' Going back does not run Validate, so the user can leave backwards with empty grids.
    ''' </summary>
    Public Overrides ReadOnly Property ValidateOnBack() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The outer Try makes sure MyBase.Load runs and IsDirty is set even when reading the settings
    ''' throws. The inner Try covers the wizard-state and grid setup.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            ' A saved target library address wins over the plain destination address when the text
            ' box is filled.
            If String.IsNullOrEmpty(Me.settings.DestinationSite.TargetLibraryUrl) Then
                Me.UrlTextBox.Text = Me.settings.DestinationSite.DestinationUrl
            Else
                Me.UrlTextBox.Text = Me.settings.DestinationSite.TargetLibraryUrl
            End If
            ' A prefilled address locks the text box and turns off autocomplete; an empty one
            ' leaves it editable.
            Me.UrlTextBox.ReadOnly = Not (Me.UrlTextBox.Text = "")
            If Me.UrlTextBox.ReadOnly = True Then
                Me.UrlTextBox.AutoCompleteMode = AutoCompleteMode.None
            Else
                Me.UrlTextBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            End If
            ' An empty Tag means not connected, so the first connect click always goes through
            ' ConnectToSite.
            Me.UrlTextBox.Tag = ""
            Me.UrlTextBox.Focus()
            '
            'Current user or the saved credentials of another user
            If Me.settings.DestinationSite.UserContextType = 0 Then
                Me.CredentialsButton.Text = System.Environment.UserDomainName + MessageText.bbs + System.Environment.UserName
                Me.credentials = System.Net.CredentialCache.DefaultCredentials
            Else
                ' The saved password is not restored; the credential carries only the name and
                ' domain. Leaving credentialsChanged False makes ConnectToSite prompt for
                ' credentials before connecting when GetTaskName is set.
                Me.credentialsChanged = False
                Me.CredentialsButton.Text = Me.settings.DestinationSite.UserContextName
                Me.credentials = New System.Net.NetworkCredential(Me.settings.DestinationSite.UserContextName, "", Me.settings.DestinationSite.DomainName)
            End If

            Try
                AppHost.WindowRedrawLock.LockWindowPainting(IntPtr.Zero)
                Me.Refresh()
                ' DirectCast throws if the navigator is not a TaskWizardState. The inner Catch
                ' then logs it and skips the rest of the grid setup.
                Dim wizardState As ExportTaskViews.TaskWizardState = DirectCast(Me.Navigator, ExportTaskViews.TaskWizardState)
                Me.settings = wizardState.CurrentSettings
                Me.loadedSite = wizardState.DestinationWeb
                Me.targetList = wizardState.DestinationList
                Me.browseDialog.ReloadTree = True
                ' Both views are built from the freshly assigned settings, so the grids show the
                ' wizard's current rules rather than the constructor's.
                Me.metadataView = New DataView(Me.settings.GetUpdateItems().ContentTable)
                Me.metadataView.RowFilter = MessageText.bwv
                Me.deleteView = New DataView(Me.settings.GetUpdateItems().ContentTable)
                Me.deleteView.RowFilter = MessageText.bww
                Cursor.Current = Cursors.WaitCursor
                ' Turned off before DataSource is set, so only the designer's columns appear.
                Me.MetadataGrid.AutoGenerateColumns = False
                Me.DeleteRulesGrid.AutoGenerateColumns = False
                Me.MetadataGrid.DataSource = Me.metadataView
                Me.MetadataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                Me.DeleteRulesGrid.DataSource = Me.deleteView
                Me.UpdateTabTitles()
                '
                'Enable the buttons of each tab
                Dim enableTab1 As Boolean = (Me.MetadataGrid.Rows.Count > 0)
                Dim enableTab2 As Boolean = (Me.DeleteRulesGrid.Rows.Count > 0)
                Me.AddButton.Enabled = enableTab1
                Me.RemoveButton.Enabled = enableTab2
                Me.EditButton.Enabled = enableTab1
                ' Enter in the form presses the connect button.
                Me.FindForm.AcceptButton = Me.ConnectButton
                ' The empty metadata title is the text compared here. When the grid for the
                ' selected tab has no rows, a hint tooltip is attached to that tab's connect
                ' button.
                If Me.ContentTabs.SelectedTab.Text = MessageText.bvy Then
                    If Me.MetadataGrid.RowCount <= 0 Then
                        Me.HintToolTip.SetToolTip(Me.MetadataConnectButton, MessageText.bwt)
                    End If
                Else
                    If Me.DeleteRulesGrid.RowCount <= 0 Then
                        Me.HintToolTip.SetToolTip(Me.ConnectButton, MessageText.bwu)
                    End If
                End If
            Catch ex As Exception
                Logging.LogHost.GetErrorLogWriter.WriteToLog(MessageText.bvq, MessageText.bbl, ex.Message)
            Finally
                ' Always restores the cursor, even after a logged failure.
                Cursor.Current = Cursors.Default
            End Try
        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter.WriteToLog(MessageText.bvq, MessageText.bbl, ex.Message)
        Finally
            MyBase.Load()
            ' Marks the page dirty, so the first connect click normalizes the address and connects
            ' instead of only reopening the dialog.
            Me.IsDirty = True
            Me.UrlTextBox.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Same tab choice as in Load, but the hint is shown at once and for 3000 ms instead of being
    ''' attached as a hover tooltip.
    ''' </summary>
    Private Sub ShowConnectHint()
        If Me.ContentTabs.SelectedTab.Text = MessageText.bvy Then
            If Me.MetadataGrid.RowCount <= 0 Then
                Me.HintToolTip.Show(MessageText.bwt, Me.MetadataConnectButton, 3000)
            End If
        Else
            If Me.DeleteRulesGrid.RowCount <= 0 Then
                Me.HintToolTip.Show(MessageText.bwu, Me.ConnectButton, 3000)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Export needs at least one metadata row and at least one file or folder metadata column.
    ''' Import needs at least one delete row. Other action types pass, and each failure shows a
    ''' warning and returns False.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If Me.settings.GetActionType() = Pelvera.DocKIT.AllList.BaseActionType.Export Then
            If Me.MetadataGrid.RowCount <= 0 Then
                System.Windows.Forms.MessageBox.Show(MessageText.bwo, MessageText.κ, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            ElseIf Me.MetadataGrid.RowCount > 0 And settings.FileMetadataColumns.Count <= 0 And settings.FolderMetadataColumns.Count <= 0 Then
                System.Windows.Forms.MessageBox.Show(MessageText.bwp, MessageText.κ, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            ElseIf Me.MetadataGrid.RowCount <= 0 And settings.metadataRules.Count > 0 Then
                If (System.Windows.Forms.MessageBox.Show(MessageText.bwq, Me.BYp5WZ(), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                    Me.settings.metadataRules.Clear()
                    Me.settings.UpdateRuleSettings.ApplyImportCondition = False
                Else
                    Return False
                End If
            End If
        ElseIf Me.settings.GetActionType() = Pelvera.DocKIT.AllList.BaseActionType.Import Then
            If Me.DeleteRulesGrid.RowCount <= 0 Then
                System.Windows.Forms.MessageBox.Show(MessageText.bwr, MessageText.κ, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            ElseIf Me.DeleteRulesGrid.RowCount <= 0 And settings.deleteRules.Count > 0 Then
                If (System.Windows.Forms.MessageBox.Show(MessageText.bws, Me.BYp5WZ(), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                    Me.settings.deleteRules.Clear()
                    Me.settings.DeleteRuleSettings.ApplyImportCondition = False
                    Return True
                Else
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns True when the Tag ends non-empty. A non-empty Tag on entry returns True at once
    ''' without reconnecting, and any exception is logged and returns False.
    ''' </summary>
    Private Function ConnectToSite() As Boolean
        Dim connected As Boolean
        Try
            Me.ClearError()
            ' A blank or whitespace-only address shows a field error and stops before anything is
            ' saved or connected.
            If Trim(Me.UrlTextBox.Text) = "" Then
                Me.ShowFieldError(Me.UrlTextBox, MessageText.bwk, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            Cursor.Current = Cursors.WaitCursor
            Me.siteUrl = Me.UrlTextBox.Text
            ' The typed address goes into the settings before connecting, so it is kept even if
            ' the connection fails.
            Me.settings.DestinationSite.DestinationUrl = Me.UrlTextBox.Text
            ' Tag is compared as text. Nothing counts as equal to an empty string, so the Nothing
            ' set by UrlTextBox_TextChanged also means not connected.
            If Me.UrlTextBox.Tag <> "" Then
                Return True
            End If
            ' With no GetTaskName, or with freshly chosen credentials, the connection starts at once.
            ' Otherwise the user is asked for credentials first, and retryConnect makes that
            ' prompt succeed on OK.
            If String.IsNullOrEmpty(Me.settings.GetTaskName) Or Me.credentialsChanged Then
                Me.StartTask(Nothing, MessageText.bwg)
            Else
                Me.retryConnect = 1
                If Me.PromptCredentials() Then
                    If Me.settings.DestinationSite.UserContextType = 0 Then
                        Me.CredentialsButton.Text = System.Environment.UserDomainName + MessageText.bbs + System.Environment.UserName
                    Else
                        Me.CredentialsButton.Text = Me.settings.DestinationSite.UserContextName
                    End If
                    Me.StartTask(Nothing, MessageText.bwg)
                Else
                    Return False
                End If
            End If
            ' The browse dialog's tree and field list are emptied, so its next opening loads the
            ' new connection's content.
            Me.Refresh()
            Me.browseDialog.SiteTree.Nodes.Clear()
            Me.browseDialog.FieldList.Items.Clear()
            Me.browseDialog.SiteLabel.Text = MessageText.bwe
            ' Success example: the connect task leaves connectError empty, so Tag becomes the
            ' site's object URL and connected is True. Failure example: connectError holds a
            ' message, so Tag is "", the error is shown and logged, and connected is False.
            If Me.connectError = String.Empty Then
                Me.UrlTextBox.Tag = Me.remoteSite.GetObjectUrl
            Else
                Me.UrlTextBox.Tag = ""
                Me.ShowFieldError(Me.UrlTextBox, Me.connectError, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Logging.LogHost.GetErrorLogWriter.WriteToLog(MessageText.bwl, MessageText.bwm, New Object() {Me.UrlTextBox.Text, Me.connectError})
            End If
            Cursor.Current = Cursors.Default
            connected = (Me.UrlTextBox.Tag <> "")
            If connected Then
                Me.ClearError()
            End If
            Me.isConnected = connected
            Return connected
        Catch ex As Exception
            ' Logs and returns False, and isConnected keeps its previous value.
            Logging.LogHost.GetErrorLogWriter.WriteToLog(MessageText.bvq, MessageText.bwn, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the site and support flag every time. The chosen list is written only when one was
    ''' found, so an earlier choice in the wizard state survives.
    ''' </summary>
    Public Overrides Sub Save()
        DirectCast(Me.Navigator, ExportTaskViews.TaskWizardState).DestinationWeb = Me.remoteSite
        DirectCast(Me.Navigator, ExportTaskViews.TaskWizardState).IsSiteSupported = Me.siteSupported
        If Not Me.selectedList Is Nothing Then DirectCast(Me.Navigator, ExportTaskViews.TaskWizardState).ChosenList = Me.selectedList
        Me.StatusLabel.Text = MessageText.bwj
        Me.Navigator.IsDirty = True
        MyBase.Save()
    End Sub

#End Region

#Region "Overrides - Interface Methods"
    ''' <summary>
    ''' Any edit clears the connection marker and marks the page dirty. ShowBrowseDialog detaches
    ''' this handler while it writes the text itself.
    ''' </summary>
    Private Sub UrlTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UrlTextBox.TextChanged
        Me.UrlTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

#End Region

#Region "Method - Target Connection Setup - Preparation"
    ''' <summary>
    ''' Runs the work named by ProcessName. The bwg process connects from scratch, and bvn only
    ''' looks the target object up again on the existing site.
    ''' </summary>
    Private Sub TaskRunner_Work(ByVal sender As Object, ByVal e As WizardViews.TaskEventArgs) Handles taskRunner.WorkStarted

        Dim taskName As String

        Try
            taskName = e.ProcessName
            If taskName = MessageText.bwg Then
                taskRunner.SetMarqueeStyle(True)
                connectError = String.Empty
                appError = String.Empty
                Me.taskRunner.ShowStatusText(MessageText.bwh)
                ' Disposing and clearing first means that a failed ConnectToWeb leaves remoteSite
                ' as Nothing rather than the old site.
                If Not Me.remoteSite Is Nothing Then
                    Me.remoteSite.Dispose()
                    Me.remoteSite = Nothing
                End If

                connection = New RemoteConnection.WebConnection(Me.credentials, ExportTaskViews.ap.acp, Me.settings.DestinationSite.Provider, Nothing)
                connection.UseClientObjectModel(Me.settings.DestinationSite.UseCsomApi)
                Me.remoteSite = connection.ConnectToWeb(siteUrl, "")
                ' The resolved site address goes into the settings right after connecting.
                Me.settings.DestinationSite.URL = Me.remoteSite.GetObjectUrl
                taskRunner.ShowStatusText(MessageText.bwi + remoteSite.GetObjectUrl + MessageText.ekh)
                ' Without GetTaskName the object is resolved from the entered address; otherwise it is
                ' resolved from the saved target library URL.
                If String.IsNullOrEmpty(Me.settings.GetTaskName) Then
                    Me.remoteObject = Me.remoteSite.GetObjectAtUrl(Me.siteUrl, Me.objectType)
                Else
                    Me.remoteObject = Me.remoteSite.GetObjectAtUrl(Me.settings.DestinationSite.TargetLibraryUrl, Me.objectType)
                End If
                If Not Me.browseDialog Is Nothing Then
                    Me.browseDialog.FoundObjectType = Me.objectType
                    Me.browseDialog.FoundObject = Me.remoteObject
                End If
                If Me.objectType = RemoteObjectType.List Then
                    Me.selectedList = Me.remoteObject
                End If
                ' A server family of 0 skips the support check. The wizard state is also updated
                ' here, because Save may not run before the next page reads it.
                If Not Me.remoteSite.GetObjectVersion.GetServerFamily = 0 Then
                    Me.siteSupported = ListUpdaterEngine.__nc9da59e6f92725ceed51187c.CanConnect(remoteSite.GetObjectUrl, Me.connection)
                    DirectCast(Me.Navigator, ExportTaskViews.TaskWizardState).IsSiteSupported = Me.siteSupported
                End If
            ElseIf taskName = MessageText.bvn Then
                taskRunner.SetMarqueeStyle(True)
                Me.taskRunner.ShowStatusText(MessageText.bwh)
                RefreshTargetObject()

            End If

        Catch ex As RemoteSiteModel.SiteOpenException
            If ex.InnerException IsNot Nothing Then
                If TypeOf ex.InnerException Is System.Web.Services.Protocols.SoapException Then
                    connectError = If(CType(ex.InnerException, System.Web.Services.Protocols.SoapException).Detail Is Nothing, ex.InnerException.Message, CType(ex.InnerException, System.Web.Services.Protocols.SoapException).Detail.InnerText)
                Else
                    connectError = ex.InnerException.Message
                End If
            Else
                connectError = ex.Message
            End If

        Catch aex As ApplicationException
            appError = aex.Message
        Catch extmem As Exception
            connectError = extmem.Message
        Finally
            ' The marquee is turned off on every path out of the work.
            taskRunner.SetMarqueeStyle(False)
        End Try

    End Sub
    ''' <summary>
    ''' A fresh runner per run; the tree node argument is passed straight to RunProcess.
    ''' ConnectToSite reads remoteSite and connectError as soon as this returns.
    ''' </summary>
    Private Sub StartTask(ByVal selAllListLib As TreeNode, ByVal str As String)
        taskRunner = New WizardViews.BackgroundTaskRunner(False)
        Me.Refresh()
        taskRunner.RunProcess(Me, str, selAllListLib)
        taskRunner = Nothing
    End Sub


    ''' <summary>
    ''' Repeats the connect task's target lookup on the existing site without reconnecting. With no
    ''' site it does nothing.
    ''' </summary>
    Private Sub RefreshTargetObject()

        If Not Me.remoteSite Is Nothing Then
            If String.IsNullOrEmpty(Me.settings.GetTaskName) Then
                Me.remoteObject = Me.remoteSite.GetObjectAtUrl(Me.siteUrl, Me.objectType)
            Else
                Me.remoteObject = Me.remoteSite.GetObjectAtUrl(Me.settings.DestinationSite.TargetLibraryUrl, Me.objectType)
            End If
            If Not Me.browseDialog Is Nothing Then
                Me.browseDialog.FoundObjectType = Me.objectType
                Me.browseDialog.FoundObject = Me.remoteObject
            End If
            If Me.objectType = RemoteObjectType.List Then
                Me.selectedList = Me.remoteObject
            End If
        End If

    End Sub
#End Region

#Region "Method - Selection "


    ''' <summary>
    ''' Before connecting, an address that matches the saved destination or the last library address
    ''' reuses the existing connection when siteUrl and the browse dialog's ConnectedUrl are both
    ''' set. It does this by setting Tag, so ConnectToSite returns True without a new connect task.
    ''' </summary>
    Private Sub MetadataConnectButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MetadataConnectButton.Click

        Dim url As String
        Dim hasMetadata As Boolean

        If Me.IsDirty = True Or String.IsNullOrEmpty(Me.UrlTextBox.Tag) Then
            url = Me.UrlTextBox.Text
            ' Example: a typed address ending in a slash and a space is trimmed to end at the last
            ' path segment before it is compared.
            Me.NormalizeUrl(url)
            ' Writing a changed text raises TextChanged, which clears Tag. That is why the reuse
            ' checks below set Tag only after this line.
            Me.UrlTextBox.Text = url
            If String.Equals(url, Me.settings.DestinationSite.DestinationUrl, StringComparison.InvariantCultureIgnoreCase) Then
                If (Not String.IsNullOrEmpty(Me.siteUrl)) AndAlso (Not String.IsNullOrEmpty(Me.browseDialog.ConnectedUrl)) Then
                    Me.UrlTextBox.Tag = Me.siteUrl
                End If
            ElseIf String.Equals(url, libraryUrlBuffer.ToString, StringComparison.InvariantCultureIgnoreCase) Then
                If Not String.IsNullOrEmpty(Me.siteUrl) Then
                    If Not String.IsNullOrEmpty(Me.browseDialog.ConnectedUrl) Then
                        Me.UrlTextBox.Tag = Me.siteUrl
                    End If
                End If
            End If
            If Me.ConnectToSite() = True Then
                If Not (Me.UrlTextBox.Tag = "") Then
                    StartTask(Nothing, MessageText.bvn)
                End If
                ' This button sets ShowMetadataTab True; ConnectButton sets it False before opening the same
                ' dialog.
                Me.browseDialog.ShowMetadataTab = True
                ShowBrowseDialog()
            End If
        Else
            Me.browseDialog.ShowMetadataTab = True
            ShowBrowseDialog()
        End If

        ' Both grids may have changed in the dialog, so the tab titles and button states are
        ' recomputed from their row counts.
        Me.Navigator.IsDirty = False
        hasMetadata = (Me.MetadataGrid.Rows.Count > 0)
        Dim hasDeleteRules As Boolean = (Me.DeleteRulesGrid.Rows.Count > 0)
        Me.UpdateTabTitles()
        Me.EditButton.Enabled = hasMetadata
        Me.AddButton.Enabled = hasMetadata
        Me.RemoveButton.Enabled = hasDeleteRules
    End Sub

    ''' <summary>
    ''' On OK it takes the connected address, looks the target up again from TargetLibraryUrl,
    ''' records a chosen list in the wizard state and adopts the dialog's credentials. On cancel it
    ''' writes the current credentials back into the settings. Errors are logged, not raised.
    ''' </summary>
    Private Sub ShowBrowseDialog()

        Try
            Me.browseDialog.TaskSettings = Me.settings
            Me.browseDialog.ConnectedSite = Me.remoteSite
            Me.browseDialog.SiteCredentials = Me.credentials
            ' The tree reloads only when the page is dirty, so reopening without changes keeps the
            ' earlier tree.
            Me.browseDialog.ReloadTree = Me.IsDirty
            Me.browseDialog.ConnectedUrl = Me.UrlTextBox.Tag
            If Me.browseDialog.ShowDialog(Me.FindForm) = System.Windows.Forms.DialogResult.OK Then
                If Not Me.settings.GetUpdateItems().ContentTable Is Nothing Then
                    ' Once the content table has rows the address is locked, so the rules stay
                    ' tied to one site.
                    Me.UrlTextBox.ReadOnly = (Me.settings.GetUpdateItems().ContentTable.Rows.Count > 0)
                    If Me.UrlTextBox.ReadOnly = True Then
                        Me.UrlTextBox.AutoCompleteMode = AutoCompleteMode.None
                    Else
                        Me.UrlTextBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    End If
                End If
                Me.UrlTextBox.Tag = Me.browseDialog.ConnectedUrl
                Me.remoteObject = Me.remoteSite.GetObjectAtUrl(Me.settings.DestinationSite.TargetLibraryUrl, Me.objectType)
                ' The buffer is emptied on every OK, so it holds at most one library address.
                Dim flagIntLen As Integer = libraryUrlBuffer.Length
                If flagIntLen > 0 Then libraryUrlBuffer.Remove(0, flagIntLen)
                If Me.objectType = RemoteObjectType.List Then

                    Me.selectedList = Me.remoteObject
                    DirectCast(Me.Navigator, ExportTaskViews.TaskWizardState).ChosenList = Me.selectedList
                    If Not String.IsNullOrEmpty(Me.settings.DestinationSite.TargetLibraryUrl) Then
                        If Not String.Equals(Me.UrlTextBox.Text, Me.settings.DestinationSite.TargetLibraryUrl, StringComparison.InvariantCultureIgnoreCase) Then
                            ' The text is swapped to the library address with the handler
                            ' detached, so Tag and IsDirty survive. The buffer records this
                            ' address for MetadataConnectButton_Click's comparison.
                            RemoveHandler Me.UrlTextBox.TextChanged, AddressOf UrlTextBox_TextChanged
                            Me.UrlTextBox.Text = Me.settings.DestinationSite.TargetLibraryUrl
                            AddHandler Me.UrlTextBox.TextChanged, AddressOf UrlTextBox_TextChanged
                            libraryUrlBuffer.Append(Me.settings.DestinationSite.TargetLibraryUrl)
                        End If
                    End If
                End If

                Me.browseDialog.FoundObjectType = Me.objectType
                Me.browseDialog.FoundObject = Me.remoteObject
                'Opting for authority selected in target
                Me.credentials = Me.browseDialog.SiteCredentials
                If Me.settings.DestinationSite.UserContextType = 0 Then
                    Me.CredentialsButton.Text = System.Environment.UserDomainName + MessageText.bbs + System.Environment.UserName
                Else
                    Me.CredentialsButton.Text = Me.settings.DestinationSite.UserContextName
                End If
                ' The page shows the same rule tab that was selected in the dialog.
                If Me.browseDialog.PageTabs.SelectedTab.Text = MessageText.bvy Then
                    Me.ContentTabs.SelectedTab = Me.MetadataTab
                Else
                    Me.ContentTabs.SelectedTab = Me.DeleteRulesTab
                End If
                Me.UpdateTabTitles()
            Else
                If Not Me.settings.GetUpdateItems().ContentTable Is Nothing Then
                    Me.UrlTextBox.ReadOnly = (Me.settings.GetUpdateItems().ContentTable.Rows.Count > 0)
                    If Me.UrlTextBox.ReadOnly = True Then
                        Me.UrlTextBox.AutoCompleteMode = AutoCompleteMode.None
                    Else
                        Me.UrlTextBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    End If
                End If
                ' The user context name is built as the domain, bbs and the user name joined, or
                ' just the user name when the domain is empty.
                Dim siteCredential As System.Net.NetworkCredential = Me.credentials
                If String.IsNullOrEmpty(siteCredential.Domain) Then
                    Me.settings.DestinationSite.UserContextName = siteCredential.UserName
                Else
                    Me.settings.DestinationSite.UserContextName = siteCredential.Domain + MessageText.bbs + siteCredential.UserName
                End If

                Dim userDomainName As String = System.Environment.UserDomainName

                ' Example: a user name and domain that both equal the Windows session's values, or
                ' both empty, count as the current user. Anything else is stored as specific
                ' credentials.
                If ((siteCredential.UserName = System.Environment.UserName) And (siteCredential.Domain = userDomainName)) Or (String.IsNullOrEmpty(siteCredential.UserName) And String.IsNullOrEmpty(siteCredential.Domain)) Then
                    Me.settings.DestinationSite.UserContextType = Pelvera.DocKIT.AllList.Updating.Model.SiteCredentialType.CurrentUser
                Else
                    Me.settings.DestinationSite.UserContextType = Pelvera.DocKIT.AllList.Updating.Model.SiteCredentialType.Specific
                End If
                '
                Dim urlEdit As String = Me.UrlTextBox.Text
                Me.NormalizeUrl(urlEdit)
                '
                Me.browseDialog.SiteTree.Nodes.Clear()
                Me.browseDialog.FieldList.Items.Clear()
                Me.browseDialog.SiteLabel.Text = MessageText.bwe
            End If
        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter.WriteToLog(MessageText.bvq, MessageText.bwf, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Works in place through ByRef. Example: "  a/b\/  " becomes "a/b". A Nothing argument throws
    ''' inside the Try, is logged, and leaves the value unchanged.
    ''' </summary>
    Private Sub NormalizeUrl(ByRef urlEdit As String)
        Try
            urlEdit = urlEdit.Trim
            urlEdit = urlEdit.TrimEnd("\"c, "/"c)
        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter.WriteToLog(MessageText.bwb, MessageText.bwc, (ex.Message + MessageText.bwd))
        End Try
    End Sub

    ''' <summary>
    ''' Each tab title is a prefix, the row count and a singular or plural suffix. Example: 3
    ''' metadata rows give bvv &amp; 3 &amp; bvw, and 1 row gives bvv &amp; 1 &amp; bvx. An empty
    ''' grid gets the plain title, and bvy is also the text other methods compare a selected tab
    ''' against.
    ''' </summary>
    Private Sub UpdateTabTitles()
        Me.MetadataGrid.Refresh()
        Me.DeleteRulesGrid.Refresh()
        If Me.MetadataGrid.RowCount > 0 Then
            If Me.MetadataGrid.Rows.Count > 1 Then
                Me.MetadataTab.Text = MessageText.bvv & Me.MetadataGrid.Rows.Count & MessageText.bvw
            ElseIf Me.MetadataGrid.Rows.Count = 1 Then
                Me.MetadataTab.Text = MessageText.bvv & Me.MetadataGrid.Rows.Count & MessageText.bvx
            End If
        Else
            Me.MetadataTab.Text = MessageText.bvy
        End If

        If Me.DeleteRulesGrid.RowCount > 0 Then
            If Me.DeleteRulesGrid.Rows.Count > 1 Then
                Me.DeleteRulesTab.Text = MessageText.bvz & Me.DeleteRulesGrid.Rows.Count & MessageText.bvw
            ElseIf Me.DeleteRulesGrid.Rows.Count = 1 Then
                Me.DeleteRulesTab.Text = MessageText.bvz & Me.DeleteRulesGrid.Rows.Count & MessageText.bvx
            End If
        Else
            Me.DeleteRulesTab.Text = MessageText.bwa
        End If

    End Sub

    ''' <summary>
    ''' Opens the same details dialog that EditButton opens when already connected.
    ''' </summary>
    Private Sub EditHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowMetadataDetails()
    End Sub

    Private Sub NoOpHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
#End Region

#Region "Method - Security"
    ''' <summary>
    ''' Resets to the current Windows user and clears both connection markers, so the next connect
    ''' or rule button reconnects. credentialsChanged is set True so that connect does not prompt.
    ''' </summary>
    Private Sub UseCurrentUserItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCurrentUserItem.Click
        Me.UrlTextBox.Tag = ""
        Me.browseDialog.ConnectedUrl = String.Empty
        Me.settings.DestinationSite.SaveCredential = False
        Me.settings.DestinationSite.UserContextType = 0
        Me.settings.DestinationSite.UserContextName = String.Empty
        Me.settings.DestinationSite.DomainName = String.Empty
        Me.credentials = System.Net.CredentialCache.DefaultCredentials
        Me.credentialsChanged = True
        Me.CredentialsButton.Text = System.Environment.UserDomainName + MessageText.bbs + System.Environment.UserName
        Me.MetadataConnectButton.Focus()
        ShowConnectHint()
    End Sub
    'Change authority
    Private Sub UseCustomCredentialItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCustomCredentialItem.Click
        Dim accepted As Boolean
        accepted = Me.PromptCredentials()
        ' Connection markers are cleared only when PromptCredentials returns True; a False result
        ' keeps the existing connection even if settings changed.
        If accepted = True Then
            Me.UrlTextBox.Tag = ""
            Me.browseDialog.ConnectedUrl = String.Empty
            If Me.settings.DestinationSite.UserContextType = 0 Then
                Me.CredentialsButton.Text = System.Environment.UserDomainName + MessageText.bbs + System.Environment.UserName
            Else
                Me.CredentialsButton.Text = Me.settings.DestinationSite.UserContextName
            End If

            Me.MetadataConnectButton.Focus()
            ShowConnectHint()
        End If
    End Sub

    ''' <summary>
    ''' The action string picks add (bvp) or remove (bvo). The wizard state's chosen list is
    ''' preferred over selectedList, and the dialog is disposed in Finally even when construction or
    ''' showing fails.
    ''' </summary>
    Private Sub ShowRuleEditor(ByVal action As String)
        Dim wizardState As ExportTaskViews.TaskWizardState
        Dim ruleEditor As ExportTaskViews.RuleEditorDialog
        Try
            wizardState = DirectCast(Me.Navigator, ExportTaskViews.TaskWizardState)
            If Not wizardState.ChosenList Is Nothing Then
                ruleEditor = New ExportTaskViews.RuleEditorDialog(Me.settings, wizardState.ChosenList, action, Me.credentials)
            Else
                ruleEditor = New ExportTaskViews.RuleEditorDialog(Me.settings, Me.selectedList, action, Me.credentials)
            End If
            ruleEditor.ShowDialog()
        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter.WriteToLog(MessageText.bvq, MessageText.bvu, ex.Message)
        Finally
            If wizardState IsNot Nothing Then wizardState = Nothing
            If ruleEditor IsNot Nothing Then
                ruleEditor.Dispose()
                ruleEditor = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' A dialog is built only when the found object is a List or a DocumentLibrary; for any other
    ''' type nothing opens. A failure while building it is logged and returns early, and Finally
    ''' still disposes.
    ''' </summary>
    Private Sub ShowMetadataDetails()
        Dim wizardState As ExportTaskViews.TaskWizardState
        Dim detailsDialog As ExportTaskViews.MetadataDetailsDialog
        Dim message As String
        Try
            wizardState = DirectCast(Me.Navigator, ExportTaskViews.TaskWizardState)
            Try
                If Me.objectType = RemoteObjectType.List Or Me.objectType = RemoteObjectType.DocumentLibrary Then
                    If Not wizardState.ChosenList Is Nothing Then
                        detailsDialog = New ExportTaskViews.MetadataDetailsDialog(wizardState.ChosenList.GetWeb(), wizardState.ChosenList, Me.settings, Me.Navigator, Me.credentials)
                    Else
                        detailsDialog = New ExportTaskViews.MetadataDetailsDialog(Me.selectedList.GetWeb(), Me.selectedList, Me.settings, Me.Navigator, Me.credentials)
                    End If
                End If
            Catch innerEx As Exception
                message = innerEx.Message
                Logging.LogHost.GetErrorLogWriter.WriteToLog(MessageText.bvq, MessageText.bvs, (message + MessageText.bvt))
                Return
            End Try

            If detailsDialog IsNot Nothing Then
                detailsDialog.ShowDialog()
            End If

        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter.WriteToLog(MessageText.bvq, MessageText.bvs, ex.Message)
        Finally
            If wizardState IsNot Nothing Then wizardState = Nothing
            If detailsDialog IsNot Nothing Then
                detailsDialog.Dispose()
                detailsDialog = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Prefills the dialog from the settings. On OK it stores the dialog's Kvmqi as credentials and
    ''' writes the user context into the settings, then sets credentialsChanged. Cancel or an
    ''' exception returns False without changes.
    ''' </summary>
    Private Function PromptCredentials() As Boolean
        Dim result As Boolean = False
        Dim credentialsDialog As PageDialogs.CredentialsDialog
        Try
            credentialsDialog = New PageDialogs.CredentialsDialog
            If Me.settings.DestinationSite.UserContextType = 0 Then
                credentialsDialog.UseCurrentUser = True
                credentialsDialog.AccountName = System.Environment.UserDomainName + MessageText.bbs + System.Environment.UserName
            Else
                credentialsDialog.UseCurrentUser = False
                credentialsDialog.AccountName = Me.settings.DestinationSite.UserContextName
                ' The dialog's s8rylZ receives the saved-credential flag only for specific
                ' credentials; the current-user branch leaves it at its default.
                credentialsDialog.s8rylZ = Me.settings.DestinationSite.SaveCredential
            End If

            If credentialsDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then

                Me.credentials = credentialsDialog.Kvmqi

                ' The current-user choice clears the name and the save flag. A specific account
                ' keeps the typed name and the dialog's s8rylZ value.
                If credentialsDialog.UseCurrentUser = True Then
                    Me.settings.DestinationSite.UserContextType = Pelvera.DocKIT.AllList.Updating.Model.SiteCredentialType.CurrentUser
                    Me.settings.DestinationSite.UserContextName = String.Empty
                    Me.settings.DestinationSite.SaveCredential = False
                Else
                    Me.settings.DestinationSite.UserContextType = Pelvera.DocKIT.AllList.Updating.Model.SiteCredentialType.Specific
                    Me.settings.DestinationSite.UserContextName = credentialsDialog.AccountName
                    Me.settings.DestinationSite.SaveCredential = credentialsDialog.s8rylZ
                End If
                Me.credentialsChanged = True 'Setting Username changing flag
                ' On OK the credentials and settings are updated even when this returns False.
                ' True needs AccountChanged = 1 or a pending retry from ConnectToSite, and the retry flag
                ' is used up here.
                If credentialsDialog.AccountChanged = 1 Or Me.retryConnect = 1 Then
                    result = True
                    If Me.retryConnect = 1 Then Me.retryConnect = 0
                Else
                    result = False
                End If
            Else
                ' Cancel changes nothing and returns False.
                result = False
            End If
        Catch ex As Exception
            result = False
            Logging.LogHost.GetErrorLogWriter.WriteToLog(MessageText.bvq, MessageText.bvr, ex.Message)
        Finally
            credentialsDialog = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Connects first when the page is not connected or the browse dialog has no ConnectedUrl, and
    ''' opens the editor only if that succeeds.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        If Not Me.isConnected Or String.IsNullOrEmpty(Me.browseDialog.ConnectedUrl) Then
            If Me.ConnectToSite() = True Then
                ShowRuleEditor(MessageText.bvp)
            End If
        Else
            ShowRuleEditor(MessageText.bvp)
        End If
    End Sub
    ''' <summary>
    ''' Same connect-first rule as AddButton_Click, opening the details dialog instead.
    ''' </summary>
    Private Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditButton.Click
        If Not Me.isConnected Or String.IsNullOrEmpty(Me.browseDialog.ConnectedUrl) Then
            If Me.ConnectToSite() = True Then
                ShowMetadataDetails()
            End If
        Else
            ShowMetadataDetails()
        End If
    End Sub

    ''' <summary>
    ''' Same connect-first rule, opening the rule editor with the remove action.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        If Not Me.isConnected Or String.IsNullOrEmpty(Me.browseDialog.ConnectedUrl) Then
            If Me.ConnectToSite() = True Then
                ShowRuleEditor(MessageText.bvo)
            End If
        Else
            ShowRuleEditor(MessageText.bvo)
        End If
    End Sub

    ''' <summary>
    ''' Like MetadataConnectButton_Click, but it only reuses a connection whose address matches the
    ''' saved destination and it checks IsDirty alone. It opens the dialog on the delete-rules side
    ''' and leaves Navigator.IsDirty untouched.
    ''' </summary>
    Private Sub ConnectButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConnectButton.Click
        Dim hasDeleteRules As Boolean
        Dim url As String
        Dim hasMetadata As Boolean
        If Me.IsDirty = True Then
            url = Me.UrlTextBox.Text
            Me.NormalizeUrl(url)
            Me.UrlTextBox.Text = url
            If String.Equals(url, Me.settings.DestinationSite.DestinationUrl, StringComparison.InvariantCultureIgnoreCase) Then
                If (Not String.IsNullOrEmpty(Me.siteUrl)) AndAlso (Not String.IsNullOrEmpty(Me.browseDialog.ConnectedUrl)) Then
                    Me.UrlTextBox.Tag = Me.siteUrl
                End If
            End If
            If Me.ConnectToSite() = True Then
                If Not (Me.UrlTextBox.Tag = "") Then
                    StartTask(Nothing, MessageText.bvn)
                End If
                Me.browseDialog.ShowMetadataTab = False
                Me.ShowBrowseDialog()
            End If
        Else

            Me.browseDialog.ShowMetadataTab = False
            ShowBrowseDialog()
        End If

        hasMetadata = (Me.MetadataGrid.Rows.Count > 0)
        hasDeleteRules = (Me.DeleteRulesGrid.Rows.Count > 0)
        Me.UpdateTabTitles()
        Me.EditButton.Enabled = hasMetadata
        Me.AddButton.Enabled = hasMetadata
        Me.RemoveButton.Enabled = hasDeleteRules
    End Sub

    ''' <summary>
    ''' Any credential menu choice marks the page dirty, so the next connect click goes through
    ''' ConnectToSite again.
    ''' </summary>
    Private Sub CredentialsButton_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles CredentialsButton.DropDownItemClicked
        Me.IsDirty = True
    End Sub

#End Region

End Class
End Namespace
