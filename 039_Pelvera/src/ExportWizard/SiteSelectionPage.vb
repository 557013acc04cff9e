Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.Net

Namespace ExportWizard
''' <summary>
''' To implement the View Column settings
''' </summary>
''' <remarks></remarks>
Public Class SiteSelectionPage
    Implements WizardViews.IValidator


#Region "Variable Declaration"

    'Property to hold TaskSettings
    Dim m_objTaskSettings As TaskSettings
    Dim m_objSource As Object
    Dim m_objDestination As Object
    ''' <summary>
    ''' One browser form is created with the page and reused on every click, so its settings carry
    ''' over between openings.
    ''' </summary>
    Dim m_objBrowserForm As New MetadataViewer.SharePointBrowserForm()
    ''' <summary>
    ''' WithEvents lets processStatusUpdater_StatusChanged receive the requests started by
    ''' StartProcess.
    ''' </summary>
    Private WithEvents processStatusUpdater As New WizardViews.ProgressReporter(True)

#End Region


#Region "Constructor & Property"


    ''' <summary>
    ''' To initialize the wizard page
    ''' </summary>
    ''' <remarks></remarks>
    Sub New(ByVal sViewName As String, ByVal objTaskSettings As TaskSettings)
        MyBase.New(sViewName)

        m_objTaskSettings = objTaskSettings

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

    End Sub


    ''' <summary>
    ''' Property to indicate whether to show the cancel button in the wizard page.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IValidator.SupportsCancel
        Get
            Return True
        End Get
    End Property


    ''' <summary>
    ''' Property to indicate whether to show the finish button in the wizard page.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IValidator.SupportsFinish
        Get
            ' Finish is offered only on the last view, when there is no next view name.
            Return Me.Navigator.NextViewName = String.Empty
        End Get
    End Property


    ''' <summary>
    ''' Property to indicate whether to show the back button in the wizard page.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IValidator.SupportsBack
        Get
            Return Not (Me.Navigator.PreviousViewName = String.Empty)
        End Get
    End Property


    ''' <summary>
    ''' Property to indicate whether to show the next button in the wizard page.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IValidator.SupportsNext
        Get
            Return Not Me.Navigator.NextViewName = String.Empty
        End Get
    End Property


    ''' <summary>
    ''' Property to indicated whether to validate the wizard page before navigating to the previous page.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IValidator.ValidateOnBack
        Get
            ' Going back skips Validate, so the user can leave this page with an empty grid.
            Return False
        End Get
    End Property


#End Region


#Region "Preview"

    ''' <summary>
    ''' To view the settings
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ConfigureButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfigureButton.Click
        ' The click handler connects only to sites that are not already set, so sites from the
        ' host or an earlier click are reused. The keys passed here pick which loader the
        ' StatusChanged handler runs.
        If m_objSource Is Nothing Then
            processStatusUpdater.StartProcess(Me, Strings2.SourceSiteKey(), Nothing)
        End If
        If m_objDestination Is Nothing Then
            processStatusUpdater.StartProcess(Me, Strings2.DestinationSiteKey(), Nothing)
        End If
        ' The browser opens only when both connections succeeded; a failed or cancelled load
        ' leaves its field Nothing and the click does nothing more.
        If m_objSource IsNot Nothing AndAlso m_objDestination IsNot Nothing Then
            m_objBrowserForm.ExportTask = m_objTaskSettings
            m_objBrowserForm.SourceSite = m_objSource
            m_objBrowserForm.DestinationSite = m_objDestination
            If m_objBrowserForm.ShowDialog(Me.FindForm()) = System.Windows.Forms.DialogResult.OK Then
            End If
        End If
    End Sub

#End Region


#Region "Load & Validate"

    ''' <summary>
    ''' To load the task settings into the wizard page
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Load()
        Try
            AppHost.GridHelper.Initialize(IntPtr.Zero)
            Me.Refresh()
            ' If the navigator is not an IExportTaskHost this cast throws, and the grid stays
            ' unbound.
            Dim objHost As ActivityLogExport.IExportTaskHost = CType(Navigator, ActivityLogExport.IExportTaskHost)
            m_objTaskSettings = objHost.TaskSettings
            m_objSource = objHost.SourceWeb
            m_objDestination = objHost.DestinationWeb
            m_objBrowserForm.IsBusy = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' Columns must not be generated before binding, so only the four designer columns
            ' appear, matched to the table by DataPropertyName.
            ContentGrid.AutoGenerateColumns = False
            ContentGrid.DataSource = m_objTaskSettings.GetContentSettings().ContentTable
            ' Switched after binding so later layout changes no longer stretch the columns to the
            ' grid width.
            ContentGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.None
        Catch ex As Exception
            ' Load failures are only logged, not shown, so the page still opens.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.PageName(), Strings2.GetLogSource(), ex.Message)
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ' The base Load runs even when loading failed.
            MyBase.Load()
        End Try
    End Sub


    ''' <summary>
    ''' To validate the wizard page
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Validate() As Boolean
        ' The grid does not allow added rows, so it has no placeholder row and RowCount counts
        ' only bound content rows.
        If ContentGrid.RowCount <= 0 Then
            System.Windows.Forms.MessageBox.Show(Strings2.NoContentMessage(), Strings2.WarningCaption(), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function

#End Region


#Region "Site Loading"

    ''' <summary>
    ''' To connect to the source site
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadSourceSite()
        Dim objCredentials As NetworkCredential
        Dim objFilter As CollectionModel.NodeFilter
        Try
            processStatusUpdater.SetStatusText(Strings2.ConnectingMessage())
            objCredentials = CType(CredentialCache.DefaultCredentials, NetworkCredential)
            ' Saved credentials replace the default ones only for sites that are not SharePoint
            ' Online, that have a context name, and whose name the store holds. In every other
            ' case the process's default credentials are used.
            If Not (m_objTaskSettings.SourceSite.Provider = StsProvider.SharePointOnline) And Not String.IsNullOrEmpty(m_objTaskSettings.SourceSite.UserContextName) AndAlso AppHost.CredentialStore.HasCredentials(m_objTaskSettings.SourceSite.UserContextName) Then
                objCredentials = CType(AppHost.CredentialStore.CreateCredentials(m_objTaskSettings.SourceSite.UserContextName), NetworkCredential)
            End If
            ' With no URL the load stops before connecting and m_objSource stays unchanged.
            If String.IsNullOrEmpty(m_objTaskSettings.SourceSite.URL) Then
                System.Windows.Forms.MessageBox.Show(Strings2.SiteUrlRequiredMessage(), MessageResourcesNamespace.MessageResources.ApplicationTitle, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                Return
            End If
            objFilter = New CollectionModel.NodeFilter(objCredentials, ActivityLogExport.RemotingRequestBuilder.BuildRequestName(), m_objTaskSettings.SourceSite.AuthenticationMode, m_objTaskSettings.SourceSite.Provider, Me.FindForm())
            ' Cancellation is checked only here; a cancelled request completes the reporter
            ' without opening the site.
            If Not processStatusUpdater.IsCancelled() Then
                m_objSource = objFilter.OpenSite(m_objTaskSettings.SourceSite.URL, "", processStatusUpdater)
            Else
                processStatusUpdater.Complete()
            End If
        Catch ex As Exception
            ' Errors are shown and swallowed, so a failed connection leaves m_objSource unchanged
            ' rather than stopping the click handler.
            System.Windows.Forms.MessageBox.Show(ex.Message, Strings2.ErrorCaption(), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
        End Try
    End Sub


    ''' <summary>
    ''' To connect to the destination site
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadDestinationSite()
        Dim objCredentials As NetworkCredential
        Dim objFilter As CollectionModel.NodeFilter
        Try
            processStatusUpdater.SetStatusText(Strings2.ConnectingMessage())
            objCredentials = CType(CredentialCache.DefaultCredentials, NetworkCredential)
            If Not (m_objTaskSettings.DestinationSite.Provider = StsProvider.SharePointOnline) And Not String.IsNullOrEmpty(m_objTaskSettings.DestinationSite.UserContextName) AndAlso AppHost.CredentialStore.HasCredentials(m_objTaskSettings.DestinationSite.UserContextName) Then
                objCredentials = CType(AppHost.CredentialStore.CreateCredentials(m_objTaskSettings.DestinationSite.UserContextName), NetworkCredential)
            End If
            If String.IsNullOrEmpty(m_objTaskSettings.DestinationSite.URL) Then
                System.Windows.Forms.MessageBox.Show(Strings2.SiteUrlRequiredMessage(), MessageResourcesNamespace.MessageResources.ApplicationTitle, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                Return
            End If
            objFilter = New CollectionModel.NodeFilter(objCredentials, ActivityLogExport.RemotingRequestBuilder.BuildRequestName(), m_objTaskSettings.DestinationSite.AuthenticationMode, m_objTaskSettings.DestinationSite.Provider, Me.FindForm())
            ' The destination opens without the progress reporter, so it gets no progress updates
            ' and cannot be cancelled through it.
            m_objDestination = objFilter.OpenSite(m_objTaskSettings.DestinationSite.URL, "", Nothing)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, Strings2.ErrorCaption(), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
        End Try
    End Sub


    ''' <summary>
    ''' To process the status requests of the page
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub processStatusUpdater_StatusChanged(ByVal sender As Object, ByVal e As WizardViews.StatusEventArgs) Handles processStatusUpdater.StatusChanged
        Try
            processStatusUpdater.SetBusy(True)
            processStatusUpdater.SetProgressVisible(True)
            ' Keys other than the two site keys do nothing.
            Select Case e.GetKey()
                Case Strings2.SourceSiteKey()
                    LoadSourceSite()
                Case Strings2.DestinationSiteKey()
                    LoadDestinationSite()
            End Select
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.GetProcessLogMessage(), e.GetKey(), ex.Message)
        Finally
            ' Busy is always cleared, but the progress bar stays visible.
            processStatusUpdater.SetBusy(False)
        End Try
    End Sub


    ''' <summary>
    ''' To start a status request for the given node
    ''' </summary>
    ''' <param name="objNode"></param>
    ''' <param name="sKey"></param>
    ''' <remarks></remarks>
    Private Sub StartStatusProcess(ByVal objNode As System.Windows.Forms.TreeNode, ByVal sKey As String)
        processStatusUpdater = New WizardViews.ProgressReporter(False)
        Me.Refresh()
        processStatusUpdater.StartProcess(Me, sKey, objNode)
        processStatusUpdater = Nothing
    End Sub

#End Region

End Class
End Namespace
