Imports System.IO
Imports System.Net
Imports System.ServiceModel
Imports System.Text
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports Pelvera.DMS
Imports Pelvera.DMS.AllList
Imports Pelvera.Dockit.AllList.UIManagement.CopyAndMoveItems.QuickMove
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Dockit.AllList.Updating.ProcessManagement
Imports Pelvera.Dockit.AllList.UIManagement.Dialogs
Imports Pelvera.Dockit.UIManagement
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.QuickUpdateViews
Public Class UrlSelectionView
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements Pelvera.Windows.Application.UI.IWizardViewTransition

#Region " Members "

    Private _objectType As RemoteObjectType
    Private _remoteObject As Object = Nothing
    Private _destinationList As ISPList = Nothing
    Private _connectResult As Boolean = False
    Private _updateView As DataView = Nothing
    Private _deleteView As DataView = Nothing
    Private _sourceWeb As DocKitWeb
    Private _destinationWeb As DocKitWeb
    Private _isPasswordGiven As Boolean = True
    Private _isNew As Boolean = False
    Private _provider As StsProvider
    Private _requestManager As BaseRequestManager
#End Region

#Region " Constructor "
    Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        _taskSettings = settings
        Me.InitializeComponent()
        'Set the view description depending on action type
        If _taskSettings.ActionType = BaseActionType.Update Then
            'Remove delete items tab..
            Description = ad.vz()
            Me.UpdateDetailsTab.TabPages.Remove(Me.ItemsToDeleteTab)
        ElseIf _taskSettings.ActionType = BaseActionType.Delete Then
            'Remove update items tab..
            Description = ad.wa()
            Me.UpdateDetailsTab.TabPages.Remove(Me.ItemsToUpdateTab)
        End If
    End Sub
#End Region

#Region " Properties "

    ' Returns whether cancel button is enabled or not.
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ' Returns whether finishbutton is enabled or not     
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            Dim NewWizard As Boolean = TaskWizardManager.GetWizardObjectIsNewValue(Me.ParentForm)
            If Navigator.NextViewName = String.Empty Or Not NewWizard Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ' Returns whether back button is enabled or not
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            If Navigator.PreviousViewName = String.Empty Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ' Returns  whether next button is enabled or not
    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            If Navigator.NextViewName = String.Empty Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property


    ' Returns back or next button should validate onclick; True then Validate false thn not validate
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Private _selectItemsDialog As New SelectItemsDialog
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

    Dim _web As DocKitWeb

    Public ReadOnly Property UserName() As String
        Get
            Return m_UserName
        End Get
    End Property

    Public ReadOnly Property DomainName() As String
        Get
            Return m_DomainName
        End Get
    End Property

    Public ReadOnly Property Password() As Integer
        Get
            Return CInt(m_Password)
        End Get
    End Property

    Public ReadOnly Property Web() As DocKitWeb
        Get
            Return _web
        End Get
    End Property

    Dim m_UserName As String
    Dim m_DomainName As String
    Dim m_Password As String
    Dim _credential As ICredentials
    Private _connectProcessError As String = String.Empty
    Private _hasDocKITServices As Boolean = False
    Private _verifyDocKITServicesExistenceError As String = String.Empty
    Private _taskSettings As Pelvera.Dockit.AllList.Updating.Model.TaskSettings
    Private _hasActiveCredential As Boolean
#End Region

#Region " Overridden Methods "

    Public Overloads Overrides Sub Load()

        Try
            GridView.LockWindowUpdate(IntPtr.Zero)
            Me.Refresh()

            Dim WizardObject As TaskWizardManager = CType(Me.ParentForm, QuickUpdateTaskWizard).WizardBaseObject

            _isNew = WizardObject.IsNewTask

            _credential = CType(Me.ParentForm, QuickUpdateTaskWizard).Credential

            Try
                GridView.LockWindowUpdate(IntPtr.Zero)
                Me.Refresh()

                Dim ActiveNavigator As ITaskContext = CType(Me.Navigator, ITaskContext)

                _taskSettings = ActiveNavigator.TaskSettings
                _sourceWeb = ActiveNavigator.SourceWeb
                _destinationWeb = ActiveNavigator.DestinationWeb
                _selectItemsDialog.IsDirty = True
                _updateView = New DataView(_taskSettings.UpdateItems.ContentTable)
                _updateView.RowFilter = ad.vw()
                _deleteView = New DataView(_taskSettings.UpdateItems.ContentTable)
                _deleteView.RowFilter = ad.vx()
                Cursor.Current = Cursors.WaitCursor
                Me.UpdateItemsDataGridView.AutoGenerateColumns = False
                Me.DeleteItemsDataGridView.AutoGenerateColumns = False
                Me.UpdateItemsDataGridView.DataSource = _updateView
                Me.UpdateItemsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                Me.DeleteItemsDataGridView.DataSource = _deleteView
                DisplayItemCount()
                Dim segmentRuleAvailable As Boolean = Me.UpdateItemsDataGridView.Rows.Count > 0
                Dim deleteRuleAvailable As Boolean = Me.DeleteItemsDataGridView.Rows.Count > 0
                ApplyUpdateConditionsButton.Enabled = segmentRuleAvailable
                ApplyDeleteConditionsButton.Enabled = deleteRuleAvailable
                ApplyMetadataButton.Enabled = segmentRuleAvailable
                Me.FindForm.AcceptButton = AddItemsToDeleteButton
                If Me.UpdateDetailsTab.SelectedTab.Text = ad.vd() Then
                    'ItemsToUpdateTab 
                    If Me.UpdateItemsDataGridView.RowCount <= 0 Then
                        BaloonTip.SetToolTip(AddItemsToUpdateButton, ad.vu())
                    End If
                Else
                    'ItemsToDeleteTab
                    If Me.DeleteItemsDataGridView.RowCount <= 0 Then
                        BaloonTip.SetToolTip(AddItemsToDeleteButton, ad.vv())
                    End If
                End If
            Catch exception As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.uw(), ad.jp(), exception.Message)
            Finally
                Cursor.Current = Cursors.Default
                MyBase.Load()
                Me.IsDirty = True
            End Try
        Catch exception As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.uw(), ad.vy(), exception.Message)
        Finally
            Cursor.Current = Cursors.Default
            MyBase.Load()
            Me.IsDirty = True
        End Try

    End Sub

    Private Sub ShowBaloonTip()
        If Me.UpdateDetailsTab.SelectedTab.Text = ad.vd() Then
            'ItemsToUpdateTab 
            If Me.UpdateItemsDataGridView.RowCount <= 0 Then
                BaloonTip.Show(ad.vu(), AddItemsToUpdateButton, 3000)
            End If
        Else
            'ItemsToDeleteTab
            If Me.DeleteItemsDataGridView.RowCount <= 0 Then
                BaloonTip.Show(ad.vv(), AddItemsToDeleteButton, 3000)
            End If
        End If
    End Sub

    Public Overrides Function Validate() As Boolean
        If (_taskSettings.ActionType = BaseActionType.Update) Then
            'If Items to update tab is empty just return the items need to be added
            If Me.UpdateItemsDataGridView.RowCount <= 0 Then
                MessageBox.Show(ad.vp(), ad.gn(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            Else
                If Me.UpdateItemsDataGridView.RowCount > 0 Then 'It contains rows and the rules are empty 
                    If _taskSettings.FileMetadataColumns.Count <= 0 And _taskSettings.FolderMetadataColumns.Count <= 0 Then
                        MessageBox.Show(ad.vq(), ad.gn(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                End If
            End If
            '( Items exist in the update grid or it's empty , user added some rules for selection ,now after editing it removed all the items )
            If Not Me.UpdateItemsDataGridView.RowCount > 0 And _taskSettings.metadataRules.Count > 0 Then
                'if no items in the gridview and rules available 
                '2 possibilities
                'Items available-> Rules available-> edited -> removed whole selection->returns rule will also be removed 
                Dim The12 As DialogResult = MessageBox.Show(ad.vr(), Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If The12 = DialogResult.Yes Then
                    _taskSettings.metadataRules.Clear()
                    _taskSettings.UpdateRuleSettings.ApplyImportCondition = False
                    Return True
                Else
                    Return False
                End If
            End If
        ElseIf (_taskSettings.ActionType = BaseActionType.Delete) Then 'Do the same thing as above and need for just one particluar tab 
            If Me.DeleteItemsDataGridView.RowCount <= 0 Then
                MessageBox.Show(ad.vs(), ad.gn(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            Else
                'If rows are there and the user added it and then edited and removed all items 
                If Me.DeleteItemsDataGridView.RowCount <= 0 And _taskSettings.deleteRules.Count > 0 Then
                    Dim The123 As DialogResult = MessageBox.Show(ad.vt(), Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If The123 = DialogResult.Yes Then
                        _taskSettings.deleteRules.Clear()
                        _taskSettings.DeleteRuleSettings.ApplyImportCondition = False
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        End If
        Return True
    End Function

    Public Overrides Sub Save()
        CType(Me.Navigator, ITaskContext).SourceWeb = _web
        CType(Me.Navigator, ITaskContext).HasDocKITServices = _hasDocKITServices
        If _destinationList IsNot Nothing Then
            CType(Me.Navigator, ITaskContext).ConnectedList = _destinationList
        End If
        Me.Navigator.IsDirty = True
        MyBase.Save()
    End Sub

#End Region

#Region " Methods "

    Private Sub URLTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.IsDirty = True
    End Sub

    Private _webUrl As String

    Private Function connectUrl() As Boolean
        _webUrl = _taskSettings.DestinationSite.URL
        _selectItemsDialog.SourceUrlTag = ""
        ShowProcessStatusDialog(Nothing, ad.vl())
        If String.IsNullOrEmpty(_connectProcessError) Then
            _selectItemsDialog.IsDirty = True
            Return True
        Else
            Return False
        End If
    End Function

    Private _destinationUrl As New StringBuilder

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Try
            Dim processName As String = e.ProcessName
            Select Case processName
                Case ad.vl()
                    processStatusUpdater.MarqueeStyle = True
                    _connectProcessError = String.Empty
                    _verifyDocKITServicesExistenceError = String.Empty

                    processStatusUpdater.OnProcessStatusUpdate(ad.vm())
                    If _web IsNot Nothing Then
                        CType(_web, IDisposable).Dispose()
                        _web = Nothing
                    End If

                    Dim errorMessage = ""

                    _requestManager = New BaseRequestManager(_credential, RequestParityProvider.GetRequestParity(), _taskSettings.DestinationSite.Authentication, _taskSettings.DestinationSite.Provider, Nothing, False)

                    If Not Directory.Exists(TaskManager.TempFolderPath) Then
                        Directory.CreateDirectory(TaskManager.TempFolderPath)
                    End If
                    _requestManager.LocalTempStoragePath = TaskManager.TempFolderPath
                    _requestManager.UseCSOMApi = _taskSettings.DestinationSite.UseCsomApi
                    If _provider = 1 Then
                        Call Pelvera.Dockit.UIManagement.Dialogs.WebSsoDashboardDialog.LaunchAssistant()
                    End If

                    _web = _requestManager.GetWeb(_webUrl, errorMessage, Nothing)

                    _taskSettings.DestinationSite.URL = _web.ServerRelativeUrl

                    If _web.Version.VersionFamily <> SPVersionFamily.Unknown Then
                        _hasDocKITServices = SPFeatureVerifier.VerifyDockitServicesExistence(_web.ServerRelativeUrl, _requestManager, _web.Version)
                        CType(Me.Navigator, ITaskContext).HasDocKITServices = _hasDocKITServices
                    End If

                    EnsureSingleSignOnConnectivity()
                Case ad.uv()
                    processStatusUpdater.MarqueeStyle = True
                    processStatusUpdater.OnProcessStatusUpdate(ad.vn() & _webUrl & ad.vo())
                    GetRemoteObject()
            End Select
        Catch exception As SharePointRemotingException
            If (exception.InnerException IsNot Nothing) Then
                If (TypeOf exception.InnerException Is SoapException) Then
                    Dim soapException = CType(exception.InnerException, SoapException)
                    _connectProcessError = soapException.Detail.InnerText
                Else
                    _connectProcessError = exception.InnerException.Message
                End If
            Else
                _connectProcessError = exception.Message
            End If
        Catch appException As ApplicationException
            _verifyDocKITServicesExistenceError = appException.Message
        Catch exception As Exception
            _connectProcessError = exception.Message
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

    Private Sub ShowProcessStatusDialog(ByVal rootNode As TreeNode, ByVal processName As String)
        processStatusUpdater = New ProcessStatusUpdater(False)
        Me.Refresh()
        processStatusUpdater.StartProcess(Me, processName, rootNode)
        processStatusUpdater = Nothing
    End Sub

    Private Sub GetRemoteObject()

        'Destination type is a Url or Site, and treeview selection has been made..
        If _selectItemsDialog.ObjectType = 0 Then
            If _web IsNot Nothing Then
                If String.IsNullOrEmpty(_taskSettings.TaskName) Then
                    _remoteObject = _web.GetObjectFromUrl(_webUrl, _objectType)
                Else
                    _remoteObject = _web.GetObjectFromUrl(_taskSettings.DestinationSite.TargetLibraryUrl, _objectType)
                End If
                If _selectItemsDialog IsNot Nothing Then
                    _selectItemsDialog.ObjectType = _objectType
                    _selectItemsDialog.RemoteObject = _remoteObject
                End If
            End If
        Else
            'Destination type is either list or library, so get the object from the selection dialogue itself..
            _objectType = _selectItemsDialog.ObjectType
            _remoteObject = _selectItemsDialog.RemoteObject
        End If

        'Sets the Destination SPList List and Library SPList object.
        If _objectType = RemoteObjectType.List Then
            _destinationList = CType(_remoteObject, ISPList)
        End If
    End Sub

    Private Sub AddEdit_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddItemsToUpdateButton.Click
        If connectUrl() Then
            _selectItemsDialog.IsAddItemsToUpdate = True
            ShowSelectItemsDialog()
        End If
        Me.Navigator.IsDirty = False
        Dim segmentRuleAvailable As Boolean = Me.UpdateItemsDataGridView.Rows.Count > 0
        Dim deleteRuleAvailable As Boolean = Me.DeleteItemsDataGridView.Rows.Count > 0
        DisplayItemCount()
        ApplyMetadataButton.Enabled = segmentRuleAvailable
        ApplyUpdateConditionsButton.Enabled = segmentRuleAvailable
        ApplyDeleteConditionsButton.Enabled = deleteRuleAvailable
    End Sub

    Private Sub ShowSelectItemsDialog()
        Try
            _selectItemsDialog.Tasksettings = _taskSettings
            _selectItemsDialog.SourceWeb = _web
            _selectItemsDialog.SourceCredential = _credential

            If String.IsNullOrEmpty(_taskSettings.DestinationSite.TargetLibraryUrl) Or Not String.Equals(_web.ServerRelativeUrl, _selectItemsDialog.SourceUrlTag, StringComparison.InvariantCultureIgnoreCase) Then
                _selectItemsDialog.IsDirty = True
            Else
                _selectItemsDialog.IsDirty = False
            End If
            _selectItemsDialog.SourceUrlTag = _web.ServerRelativeUrl

            If _selectItemsDialog.ShowDialog(Me.FindForm) = DialogResult.OK Then
                If _selectItemsDialog.DestinationTabControl.SelectedTab.Text = ad.vd() Then
                    UpdateDetailsTab.SelectedTab = ItemsToUpdateTab
                Else
                    UpdateDetailsTab.SelectedTab = ItemsToDeleteTab
                End If
                DisplayItemCount()
            Else
                _selectItemsDialog.SourceTreeView.Nodes.Clear()
                _selectItemsDialog.SourceListView.Items.Clear()
                _selectItemsDialog.SourceViewPage.Text = ad.vj()
            End If
        Catch exception As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.uw(), ad.vk(), exception.Message)
        End Try
    End Sub

    Private Sub DestinationPathFrontAndBackSlashTrim(ByRef destinationPath As String)
        Try
            destinationPath = destinationPath.Trim
            destinationPath = destinationPath.TrimEnd("\"c, "/"c)
        Catch exception As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.vg(), ad.vh(), exception.Message & ad.vi())
        End Try
    End Sub

    Private Sub DisplayItemCount()
        Me.UpdateItemsDataGridView.Refresh()
        Me.DeleteItemsDataGridView.Refresh()

        If Me.UpdateItemsDataGridView.RowCount > 0 Then
            If Me.UpdateItemsDataGridView.Rows.Count > 1 Then
                Me.ItemsToUpdateTab.Text = ad.va() & Me.UpdateItemsDataGridView.Rows.Count & ad.vb()
            ElseIf Me.UpdateItemsDataGridView.Rows.Count = 1 Then
                Me.ItemsToUpdateTab.Text = ad.va() & Me.UpdateItemsDataGridView.Rows.Count & ad.vc()
            End If
        Else
            Me.ItemsToUpdateTab.Text = ad.vd()
        End If

        If Me.DeleteItemsDataGridView.RowCount > 0 Then
            If Me.DeleteItemsDataGridView.Rows.Count > 1 Then
                Me.ItemsToDeleteTab.Text = ad.ve() & Me.DeleteItemsDataGridView.Rows.Count & ad.vb()
            ElseIf Me.DeleteItemsDataGridView.Rows.Count = 1 Then
                Me.ItemsToDeleteTab.Text = ad.ve() & Me.DeleteItemsDataGridView.Rows.Count & ad.vc()
            End If
        Else
            Me.ItemsToDeleteTab.Text = ad.vf()
        End If
    End Sub

    Private Sub ShowConditionsDialog(ByVal viewName As String)
        Dim updateConditionDialog As UpdateConditionsDialog
        Dim ActiveNavigator As ITaskContext
        Try
            ActiveNavigator = CType(Navigator, ITaskContext)
            If (ActiveNavigator.ConnectedList IsNot Nothing) Then
                updateConditionDialog = New UpdateConditionsDialog(_taskSettings, ActiveNavigator.ConnectedList, viewName, (CType(Me.ParentForm, QuickUpdateTaskWizard)).Credential)
            Else
                ShowProcessStatusDialog(Nothing, ad.uv())
                updateConditionDialog = New UpdateConditionsDialog(_taskSettings, _destinationList, viewName, (CType(Me.ParentForm, QuickUpdateTaskWizard)).Credential)
            End If
            updateConditionDialog.ShowDialog()
        Catch exception As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.uw(), ad.uz(), exception.Message)
        Finally
            If ActiveNavigator IsNot Nothing Then
                ActiveNavigator = Nothing
            End If
            If (updateConditionDialog IsNot Nothing) Then
                updateConditionDialog = Nothing
            End If
        End Try
    End Sub

    Private Sub ShowMetadataOptionsDialog()
        Dim metadataOptionsDialog As MetadataOptionsDialog
        Dim ActiveNavigator As ITaskContext
        Try
            ActiveNavigator = CType(Navigator, ITaskContext)
            ShowProcessStatusDialog(Nothing, ad.uv())
            Try
                If _objectType = 2 Or _objectType = 3 Then
                    If ActiveNavigator.ConnectedList IsNot Nothing Then
                        metadataOptionsDialog = New MetadataOptionsDialog(ActiveNavigator.ConnectedList.ParentWeb, ActiveNavigator.ConnectedList, _taskSettings, Me.Navigator, (CType(Me.ParentForm, QuickUpdateTaskWizard)).Credential)
                    Else
                        metadataOptionsDialog = New MetadataOptionsDialog(_destinationList.ParentWeb, _destinationList, _taskSettings, Me.Navigator, CType(Me.ParentForm, QuickUpdateTaskWizard).Credential)
                    End If
                End If
            Catch exception As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.uw(), ad.ux(), exception.Message & ad.uy())
                Exit Sub
            End Try

            If metadataOptionsDialog IsNot Nothing Then
                metadataOptionsDialog.ShowDialog()
            End If
        Catch exception As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.uw(), ad.ux(), exception.Message)
        Finally
            If ActiveNavigator IsNot Nothing Then
                ActiveNavigator = Nothing
            End If
            If metadataOptionsDialog IsNot Nothing Then
                metadataOptionsDialog = Nothing
            End If
        End Try
    End Sub

    Private Sub ApplyUpdateConditionsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApplyUpdateConditionsButton.Click
        If String.IsNullOrEmpty(_webUrl) Or String.IsNullOrEmpty(_selectItemsDialog.SourceUrlTag) Then
            If connectUrl() Then
                ShowConditionsDialog(ad.ro())
            End If
        Else
            ShowConditionsDialog(ad.ro())
        End If
    End Sub

    Private Sub ApplyMetadataButton_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyMetadataButton.Click
        If (Not _connectResult) Or String.IsNullOrEmpty(_selectItemsDialog.SourceUrlTag) Then
            If connectUrl() Then
                ShowMetadataOptionsDialog()
            End If
        Else
            ShowMetadataOptionsDialog()
        End If
    End Sub

    Private Sub ApplyDeleteConditionsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApplyDeleteConditionsButton.Click
        If String.IsNullOrEmpty(_webUrl) Or String.IsNullOrEmpty(_selectItemsDialog.SourceUrlTag) Then
            If connectUrl() Then
                ShowConditionsDialog(ad.uu())
            End If
        Else
            ShowConditionsDialog(ad.uu())
        End If
    End Sub

    Private Sub AddItemsToDeleteButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddItemsToDeleteButton.Click
        If Me.IsDirty Then
            Dim DestinationUrl As String = _webUrl
            DestinationPathFrontAndBackSlashTrim(DestinationUrl)
            If connectUrl() Then
                _selectItemsDialog.IsAddItemsToUpdate = False
                ShowSelectItemsDialog()
            End If
        Else
            _selectItemsDialog.IsAddItemsToUpdate = False
            ShowSelectItemsDialog()
        End If
        Dim segmentRuleAvailable As Boolean = Me.UpdateItemsDataGridView.Rows.Count > 0
        Dim deleteRuleAvailable As Boolean = Me.DeleteItemsDataGridView.Rows.Count > 0
        DisplayItemCount()
        ApplyMetadataButton.Enabled = segmentRuleAvailable
        ApplyUpdateConditionsButton.Enabled = segmentRuleAvailable
        ApplyDeleteConditionsButton.Enabled = deleteRuleAvailable
    End Sub

    Private Sub EnsureSingleSignOnConnectivity()
        _hasActiveCredential = False
        If _provider = 1 Then
            If _web IsNot Nothing Then
                Try
                    Dim ssoAssistantAddress As String = String.Format(ad.uq())
                    Using assistant As ChannelFactory(Of IWebSsoVerifier) = New ChannelFactory(Of IWebSsoVerifier)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), New EndpointAddress(ssoAssistantAddress))
                        If (assistant.CreateChannel().IsActive(_web.ServerRelativeUrl)) Then
                            _hasActiveCredential = True
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.ur(), ad.us(), _web.ServerRelativeUrl, ad.ut())
                        End If
                    End Using
                Catch ex As Exception
                    _hasActiveCredential = False
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.ur(), ad.us(), ex.Message)
                End Try
            End If
        End If
    End Sub

#End Region

End Class

End Namespace
