' Wizard page that shows the content mapping of an export task in a grid and lets the user open a
' mapping dialog for it. Load takes the task settings and both webs from the navigator and binds
' the grid to the task's mapping content table. The Configure button connects any missing web
' through the status updater, whose messages ProcessJob routes to the source or destination
' connect routine. Once both webs are set, the shared mapping dialog opens with the task and both
' webs.
Imports System.Net
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Common.Types

Namespace ExportTemplateWizard
Partial Public Class ContentSelectionPage
    Inherits WizardViews.WizardPageBase
    Implements WizardViews.IWizardPage

    ''' <summary>
    ''' Set by the constructor, then replaced in Load by the navigator's task settings.
    ''' </summary>
    Private currentTask As Pelvera.XPlica.Exporting.Model.TaskSettings
    Private sourceWeb As WebInfo
    Private destinationWeb As WebInfo

    ''' <summary>
    ''' One dialog instance is reused on every click, so its properties carry over between openings.
    ''' </summary>
    Private taskDialog As New CollectRequests.MappingDialog

#Region "Constructor"

    Public Sub New(ByVal pageName As String, ByVal mappingTask As Pelvera.XPlica.Exporting.Model.TaskSettings)
        MyBase.New(pageName)
        currentTask = mappingTask
        Me.InitializeComponent()


    End Sub
#End Region


#Region "Properties"

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
        Get
            ' Finish is offered only on the last page, where the navigator has no next view name.
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPage.SupportsBack
        Get
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPage.SupportsNext
        Get
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property

#End Region

#Region "Add Task"

    Private Sub CreateTask(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfigureButton.Click

        ' The message text is what ProcessJob matches on: "DestinationColumn" leads to the source
        ' connection.
        If sourceWeb Is Nothing Then
            processStatusUpdater.SetEvent(Me, "DestinationColumn", Nothing)
        End If

        If destinationWeb Is Nothing Then
            ' An empty message leads ProcessJob to the destination connection.
            processStatusUpdater.SetEvent(Me, "", Nothing)

        End If

        ' Both fields are read again here, so a failed or skipped connect leaves the dialog
        ' unopened.
        If Not sourceWeb Is Nothing AndAlso Not destinationWeb Is Nothing Then

            taskDialog.MappingTask = currentTask
            taskDialog.SourceWeb = sourceWeb
            taskDialog.DestinationWeb = destinationWeb

            If taskDialog.ShowDialog(Me.FindForm()) = DialogResult.OK Then
            End If
        End If

    End Sub

#End Region

#Region "Load"

    Public Overrides Sub Load()
        Try
            Contracts.ComInterop.SetOwnerHandle(IntPtr.Zero)
            Me.Refresh()
            Dim mappingNav = DirectCast(Navigator, ActivityLogReports.CopyNavigator)
            currentTask = mappingNav.TaskSettings
            sourceWeb = mappingNav.SourceWeb
            destinationWeb = mappingNav.DestinationWeb
            ' Restricts the dialog to single-column mapping for this page.
            taskDialog.SingleColumnMapping = True
            Cursor.Current = Cursors.WaitCursor


            ' Only the columns defined on the grid are shown, not one per table column.
            ContentGrid.AutoGenerateColumns = False

            ContentGrid.DataSource = currentTask.GetMapping().ContentTable
            ContentGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        Catch Ex As Exception
            Logging.LogService.GetWriter().WriteToLog("MappingResultsDefinitionForm", "", Ex.Message)
        Finally
            ' Runs on success or failure, so the wait cursor is always reset and the base Load
            ' always runs.
            Cursor.Current = Cursors.Default
            MyBase.Load()
        End Try
    End Sub

#End Region

#Region "Validate"

    Public Overrides Function Validate() As Boolean
        ' The page passes validation only when the grid has at least one mapping row.
        If ContentGrid.RowCount <= 0 Then

            MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        Return True

    End Function

#End Region

#Region "Connect"

    Private Sub sourcewebconnect()
        Try
            Me.processStatusUpdater.StartNewOperation("")
            Dim credential As NetworkCredential
            ' Starts from the process's default credentials as the fallback.
            credential = CType(CredentialCache.DefaultCredentials, NetworkCredential)
            ' A stored credential replaces the default only when all three hold: the provider is
            ' not SAML, a user context name is set, and the store holds a credential for it. And
            ' and AndAlso share precedence, so the first two are combined before the store lookup.
            If Not (currentTask.SourceSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Saml) And Not String.IsNullOrEmpty(currentTask.SourceSite.UserContextName) AndAlso Contracts.CredentialStore.HasCredential(currentTask.SourceSite.UserContextName) Then
                credential = CType(Contracts.CredentialStore.GetCredential(currentTask.SourceSite.UserContextName), NetworkCredential)
            End If

            If String.IsNullOrEmpty(currentTask.SourceSite.URL) Then
                MessageBox.Show("", Branding.ProductInfo.Caption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Returning here leaves sourceWeb unchanged, so CreateTask will not open the
                ' dialog.
                Return


            End If
            Dim oHttpRequestManager As New HttpRequestManager(credential, ActivityLogReports.RequestContextFactory.Create(), currentTask.SourceSite.Provider, Me.FindForm())
            sourceWeb = oHttpRequestManager.Connect(currentTask.SourceSite.URL, String.Empty)
        Catch Ex As Exception
            ' On any failure sourceWeb keeps its previous value and the user sees only the
            ' exception message.
            MessageBox.Show(Ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub destinatoinwebconenct()
        Try
            Me.processStatusUpdater.StartNewOperation("")
            Dim credential As NetworkCredential
            credential = CType(CredentialCache.DefaultCredentials, NetworkCredential)
            ' Same credential rule as for the source site, applied to the destination site.
            If Not (currentTask.DestinationSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Saml) And Not String.IsNullOrEmpty(currentTask.DestinationSite.UserContextName) AndAlso Contracts.CredentialStore.HasCredential(currentTask.DestinationSite.UserContextName) Then
                credential = CType(Contracts.CredentialStore.GetCredential(currentTask.DestinationSite.UserContextName), NetworkCredential)
            End If

            If String.IsNullOrEmpty(currentTask.DestinationSite.URL) Then
                MessageBox.Show("", Branding.ProductInfo.Caption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return


            End If
            Dim oHttpRequestManager As New HttpRequestManager(credential, ActivityLogReports.RequestContextFactory.Create(), currentTask.DestinationSite.Provider, Me.FindForm())
            destinationWeb = oHttpRequestManager.Connect(currentTask.DestinationSite.URL, String.Empty)
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
#End Region

#Region "Processing"

    ''' <summary>
    ''' WithEvents ties ProcessJob to this instance's StatusUpdated event.
    ''' </summary>
    Private WithEvents processStatusUpdater As New WizardViews.IStatusUpdater(False)

    Private Sub ProcessJob(ByVal sender As Object, ByVal args As WizardViews.StatusEventArgs) Handles processStatusUpdater.StatusUpdated
        Try
            ' The updater is marked busy for the whole connect, and Finally clears it even if the
            ' handler fails.
            Me.processStatusUpdater.SetBusy(True)
            Select Case args.GetMessage()

                Case "DestinationColumn"
                    sourcewebconnect()


                Case ""

                    destinatoinwebconenct()

            End Select


        Catch Ex As Exception
            ' Only failures that escape the connect routines reach here, since both routines catch
            ' their own exceptions.
            Logging.LogService.GetWriter().WriteToLog("", "", args.GetMessage(), Ex.Message)
        Finally
            Me.processStatusUpdater.SetBusy(False)
        End Try
    End Sub

    Private Sub StartJob(ByVal node As TreeNode, ByVal statusText As String)
        ' Assigning a WithEvents field moves the Handles binding, so ProcessJob now listens to the
        ' new updater.
        Me.processStatusUpdater = New WizardViews.IStatusUpdater(False)
        Me.Refresh()
        Me.processStatusUpdater.SetEvent(Me, statusText, node)
        ' Setting the field to Nothing detaches ProcessJob, and later uses of the field will find
        ' no updater.
        Me.processStatusUpdater = Nothing
    End Sub

#End Region

End Class
End Namespace
