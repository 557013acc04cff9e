' Drives the wizard page where the user picks SharePoint documents and folders to update or
' delete, then opens the condition and metadata editors for them. Connecting, reattaching and CSOM
' checks all go through CheckSiteConnectivity, which starts a ProcessStatusUpdater whose
' ProcessStart handler runs the work for the given process name. That handler records failures in
' WebServiceErrorMessage or WebServiceErrorException instead of throwing, and GetFields reads them
' afterwards. One shared ItemSelectionForm keeps the chosen items, resolved remote object and last
' source URL between clicks, so later clicks can skip reconnecting. Save passes the connected web,
' DocKIT service flag and connected list back to the navigator.
Imports RemoteWeb = Pelvera.SharePoint.Remoting.SPWeb
Imports System.Net
Imports System.Text
Imports System.ServiceModel
Imports System.Web.Services.Protocols
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports CredentialDialogs
Imports TaskWizard
Imports BdcRecordLookup
Imports Connections
Imports Authentication
Imports Services2
Imports CredentialHelpers
Imports PipeServices

Namespace SiteWizard

    ''' <summary>
    ''' Both grids are views over the single ContentManager.ContentTable, split by whether a row has
    ''' a SaveToUrl.
    ''' </summary>
    Public Class ItemUpdateView
        Inherits Pelvera.Windows.Application.UI.FormView
        Implements IWizardViewTransition

#Region " Memeber Variables "

        ''' <summary>
        ''' Resolved kind of the remote object, set in AssignRemoteObject; only List and Webs let
        ''' the metadata editor open.
        ''' </summary>
        Private m_remoteObjectType As RemoteObjectType = Nothing
        Private remoteObject As Object = Nothing
        ''' <summary>
        ''' Set only when the resolved remote object is a list; ShowConditionEditor and
        ''' ShowMetadataEditor use it when the navigator has no ConnectedList.
        ''' </summary>
        Private m_connectedList As ConnectedList = Nothing
        Private isExceedLimit As Boolean = False
        ''' <summary>
        ''' Rows with a non-empty SaveToUrl; the delete view takes the rows where it is empty.
        ''' </summary>
        Private dvUpdateList As DataView = Nothing
        Private dvDeleteList As DataView = Nothing
        Private isUpdate As Boolean = True
        Private isNewTask As Boolean = False
        ''' <summary>
        ''' Compared with StsProvider.Saml before the STS session is connected and before the CSOM
        ''' pipe check.
        ''' </summary>
        Private m_stsProvider As StsProvider = Nothing
        Private _tasksettings As TaskSettings
        ''' <summary>
        ''' Web connected by this page; each "Connecting" run disposes and replaces it, and Save
        ''' hands it to the navigator as SourceWeb.
        ''' </summary>
        Private m_Web As RemoteWeb
        Private m_sourceWeb As RemoteWeb
        Private destinationWeb As RemoteWeb
        Private m_ConnectedSiteURL As String
        ''' <summary>
        ''' One selection dialog kept for the page's lifetime, so its items, ObjectType,
        ''' RemoteObject and SourceUrlTag carry over between button clicks.
        ''' </summary>
        Private m_SourceTree As New ItemSelectionForm()
        Private connectWS As SiteConnector

#End Region

#Region " Constructor "

        ''' <summary>
        ''' Removes the tab that doesn't fit the action type; with any other BaseActionType both
        ''' tabs stay.
        ''' </summary>
        Public Sub New(ByVal title As String, ByVal settings As TaskSettings)
            MyBase.New(title)
            Me._tasksettings = settings
            InitializeComponent()
            If Me._tasksettings.BaseActionType = BaseActionType.Update Then
                Me.Description = "Specify the Documents and Folders to be Updated based on certain conditions. "
                Me.UpdateDetailsTab.TabPages.Remove(Me.ItemsToDeleteTab)
            ElseIf Me._tasksettings.BaseActionType = BaseActionType.Delete Then
                Me.Description = "Specify the Documents and Folders to be Deleted based on certain conditions. "
                Me.UpdateDetailsTab.TabPages.Remove(Me.ItemsToUpdateTab)
            End If
        End Sub

#End Region

#Region " IWizardViewTransition Implementation "

        Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
            Get
                ' Finish is offered only on the last page, when the navigator has no next view
                ' name.
                Return (Me.Navigator.NextViewName = String.Empty)
            End Get
        End Property

        Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
            Get
                Return Not (Me.Navigator.PreviousViewName = String.Empty)
            End Get
        End Property

        Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
            Get
                Return Not (Me.Navigator.NextViewName = String.Empty)
            End Get
        End Property

        Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
            Get
                Return False
            End Get
        End Property

#End Region

#Region "Declare Form Controls"

        ''' <summary>
        ''' Declared WithEvents so the ProcessStart handler binds to each new instance
        ''' CheckSiteConnectivity assigns here.
        ''' </summary>
        Private WithEvents m_processStatusUpdater As New ProcessStatusUpdater(False)

        ''' <summary>
        ''' Filled by the ProcessStart handler on connection failure; an empty value after a run
        ''' means the step succeeded.
        ''' </summary>
        Private WebServiceErrorMessage As String = String.Empty
        Private hasDocKITServices As Boolean = False
        ''' <summary>
        ''' Holds ApplicationException messages apart from other errors, so GetFields alone doesn't
        ''' treat them as failure.
        ''' </summary>
        Private WebServiceErrorException As String = String.Empty
        Private isIsActiveCSOM As Boolean
        Private m_fileSizeErrors As New StringBuilder()
#End Region

#Region " Credential Properties "

        Public ReadOnly Property UserName() As String

            Get
                Return Me.m_userName
            End Get

        End Property
        Private m_userName As String
        Public ReadOnly Property DomainName() As String

            Get
                Return Me.m_domainName
            End Get

        End Property
        Private m_domainName As String
        Public ReadOnly Property Password() As String

            Get
                Return Me.m_password
            End Get

        End Property
        Private m_password As String

        Private m_credential As ICredentials

        Public ReadOnly Property Web() As RemoteWeb
            Get
                Return Me.m_Web
            End Get
        End Property
#End Region

#Region " Form Lifecycle Interface Members "

        Public Overrides Sub Load()

            ' Two nested handlers: the outer one catches a failing ParentForm cast, so the inner
            ' setup is skipped but MyBase.Load still runs.
            Try
                ControlInvoker.FreeMemory(IntPtr.Zero)
                Me.Refresh()
                ' ParentForm must be a TaskWizardForm2, or the cast throws. The outer handler logs
                ' that error.
                Me.isNewTask = CType(Me.ParentForm, TaskWizardForm2).WizardBaseObject.IsNewTask
                Me.m_credential = CType(Me.ParentForm, TaskWizardForm2).Credential
                Try
                    ControlInvoker.FreeMemory(IntPtr.Zero)
                    Me.Refresh()

                    Dim wizardBaseObject As ITaskWizardNavigator = CType(Navigator, ITaskWizardNavigator)
                    Me._tasksettings = wizardBaseObject.TaskSettings
                    Me.m_sourceWeb = wizardBaseObject.SourceWeb
                    Me.destinationWeb = wizardBaseObject.DestinationWeb
                    ' Forces the selection dialog to reload its tree the next time it opens.
                    Me.m_SourceTree.IsDirty = True

                    ' Two views over one table split rows by SaveToUrl: a row with "/lib/a.docx"
                    ' shows under Update, a row with "" under Delete.
                    Me.dvUpdateList = New DataView(Me._tasksettings.ContentManager.ContentTable)
                    Me.dvUpdateList.RowFilter = "SaveToUrl <> ''"
                    Me.dvDeleteList = New DataView(Me._tasksettings.ContentManager.ContentTable)
                    Me.dvDeleteList.RowFilter = "SaveToUrl = ''"

                    Cursor.Current = Cursors.WaitCursor

                    Me.UpdateItemsDataGridView.AutoGenerateColumns = False
                    Me.DeleteItemsDataGridView.AutoGenerateColumns = False
                    Me.UpdateItemsDataGridView.DataSource = Me.dvUpdateList
                    Me.UpdateItemsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

                    Me.DeleteItemsDataGridView.DataSource = Me.dvDeleteList

                    Call Me.ViewCustomization()

                    ' Applying metadata and update conditions needs at least one update row;
                    ' delete conditions need a delete row.
                    Dim ApplyMetadataButtonFlag As Boolean = (Me.UpdateItemsDataGridView.Rows.Count > 0)
                    Dim DeleteItemsDataGridViewFlag As Boolean = (Me.DeleteItemsDataGridView.Rows.Count > 0)
                    Me.ApplyUpdateConditionsButton.Enabled = ApplyMetadataButtonFlag
                    Me.ApplyDeleteConditionsButton.Enabled = DeleteItemsDataGridViewFlag
                    Me.ApplyMetadataButton.Enabled = ApplyMetadataButtonFlag
                    Me.FindForm().AcceptButton = Me.AddItemsToDeleteButton
                    ' ViewCustomization has already run, so this exact caption match holds only
                    ' while the update tab shows no item count.
                    If Me.UpdateDetailsTab.SelectedTab.Text = "Items to be Updated" Then
                        If Me.UpdateItemsDataGridView.RowCount <= 0 Then
                            Me.BaloonTip.SetToolTip(Me.AddItemsToUpdateButton, "Specify the Documents and Folders to be updated. ")
                        End If
                    Else
                        If Me.DeleteItemsDataGridView.RowCount <= 0 Then
                            Me.BaloonTip.SetToolTip(Me.AddItemsToDeleteButton, "Specify the Documents and Folders to be deleted. ")
                        End If
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                    "DocumentsAndFoldersSelectionWizardPage", "An error occurred while loading.", ex.Message)
                Finally
                    Cursor.Current = Cursors.Default
                    ' Leaving the page dirty makes the first Add Items to Delete click reconnect
                    ' through GetFields.
                    Me.IsDirty = True
                End Try

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                "DocumentsAndFoldersSelectionWizardPage", "An error occurred while loading.", ex.Message)
            Finally
                Cursor.Current = Cursors.Default
                MyBase.Load()
                Me.IsDirty = True
            End Try
        End Sub

        Private Sub ShowDropDownForButtons()

            If Me.UpdateDetailsTab.SelectedTab.Text = "Items to be Updated" Then
                If Me.UpdateItemsDataGridView.RowCount <= 0 Then
                    ' The balloon stays for 3000 ms and appears only while the grid of the
                    ' selected tab is empty.
                    Me.BaloonTip.Show("Specify the Documents and Folders to be updated. ", Me.AddItemsToUpdateButton, 3000)
                End If
            Else
                If Me.DeleteItemsDataGridView.RowCount <= 0 Then
                    Me.BaloonTip.Show("Specify the Documents and Folders to be deleted. ", Me.AddItemsToDeleteButton, 3000)
                End If

            End If

        End Sub

        Public Overrides Function Validate() As Boolean

            ' Update needs at least one selected row and at least one file or folder metadata
            ' column; Delete needs at least one selected row.
            If Me._tasksettings.BaseActionType = BaseActionType.Update Then
                If Me.UpdateItemsDataGridView.RowCount <= 0 Then
                    MessageBox.Show(") ", "DocKIT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
                If Me.UpdateItemsDataGridView.RowCount > 0 AndAlso _
                Me._tasksettings.FileMetadataColumns.Count <= 0 And _
                Me._tasksettings.FolderMetadataColumns.Count <= 0 Then
                    MessageBox.Show("You can continue 'Update' by clicking the 'Import Metadata...' button. ", "DocKIT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
                If Me.UpdateItemsDataGridView.RowCount <= 0 And _
                Me._tasksettings.metadataRules.Count > 0 Then
                    If MessageBox.Show("Changes made to the metadata and conditions will be lost if you continue.", Me.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        ' On confirmation the stored rules are dropped and the import condition
                        ' switched off, so later pages see no stale rules.
                        Me._tasksettings.metadataRules.Clear()
                        Me._tasksettings.UpdateRuleSettings.ApplyImportCondition = False
                        Return True
                    Else
                        Return False
                    End If
                End If
            ElseIf Me._tasksettings.BaseActionType = BaseActionType.Delete Then
                If Me.DeleteItemsDataGridView.RowCount <= 0 Then
                    MessageBox.Show("You can continue 'Delete' by clicking the 'Items...' button.", "DocKIT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
                If Me.DeleteItemsDataGridView.RowCount <= 0 And _
                Me._tasksettings.deleteRules.Count > 0 Then
                    If MessageBox.Show("Changes made to the conditions will be lost if you continue.", Me.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Me._tasksettings.deleteRules.Clear()
                        Me._tasksettings.DeleteRuleSettings.ApplyImportCondition = False
                        Return True
                    Else
                        Return False
                    End If
                End If

            End If
            Return True

        End Function

        Public Overrides Sub Save()

            ' ConnectedList is copied only when one was resolved, so an earlier list on the
            ' navigator isn't replaced with Nothing.
            CType(Me.Navigator, ITaskWizardNavigator).SourceWeb = Me.m_Web
            CType(Me.Navigator, ITaskWizardNavigator).HasDocKITServices = Me.hasDocKITServices
            If Not Me.m_connectedList Is Nothing Then
                CType(Me.Navigator, ITaskWizardNavigator).ConnectedList = Me.m_connectedList
            End If
            Me.Navigator.IsDirty = True
            MyBase.Save()

        End Sub

        Private Sub AnyControl_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Me.IsDirty = True
        End Sub

        ''' <summary>
        ''' Reconnects to the destination site and returns True only when the run left no
        ''' WebServiceErrorMessage and a web is connected.
        ''' </summary>
        Private Function GetFields() As Boolean

            Me.m_ConnectedSiteURL = Me._tasksettings.DestinationSite.URL
            ' Clearing the tag makes SaveToTaskSettings see a URL change and reload the selection
            ' tree.
            Me.m_SourceTree.SourceUrlTag = ""

            Me.CheckSiteConnectivity(Nothing, "Connecting to SharePoint site")
            ' WebServiceErrorMessage and the connected web decide the result. An ApplicationException
            ' is recorded in WebServiceErrorException and makes this return False only when no web is connected.
            If String.IsNullOrEmpty(Me.WebServiceErrorMessage) AndAlso Me.m_Web IsNot Nothing Then
                Me.m_SourceTree.IsDirty = True
                Return True
            Else
                Return False
            End If

        End Function

#End Region

#Region " Page Connect Methods "

        ''' <summary>
        ''' Runs the work for each process name CheckSiteConnectivity starts; errors are stored in
        ''' fields rather than thrown, so callers check those fields afterwards.
        ''' </summary>
        Private Sub connectProcessStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles m_processStatusUpdater.ProcessStart

            Try

                Select Case e.ProcessName
                    Case "Connecting to SharePoint site"

                        Me.m_processStatusUpdater.MarqueeStyle = True
                        ' Both error fields are cleared first, so GetFields reads only this run's
                        ' outcome.
                        Me.WebServiceErrorMessage = String.Empty
                        Me.WebServiceErrorException = String.Empty
                        Me.m_processStatusUpdater.OnProcessStatusUpdate("Connecting ...")

                        ' The previous web is disposed before reconnecting, so only one connection
                        ' is held.
                        If Me.m_Web IsNot Nothing Then
                            Me.m_Web.Dispose()
                            Me.m_Web = Nothing
                        End If

                        Me.connectWS = New SiteConnector(Me.m_credential, RequestEncryptor.EncryptPayload(), Me._tasksettings.DestinationSite.Authentication, Me._tasksettings.DestinationSite.Provider, Nothing)
                        Me.connectWS.SetUseCsomApi(Me._tasksettings.DestinationSite.UseCsomApi)

                        If Me.m_stsProvider = StsProvider.Saml Then
                            ' SAML sites need the STS session before the site connection is
                            ' attempted.
                            SessionCache.ConnectSts()
                        End If

                        Me.m_Web = Me.connectWS.ConnectSharePointSite(Me.m_ConnectedSiteURL, "", Nothing)

                        ' Stores the URL the connection resolved; if the connect call returned
                        ' Nothing this line throws, and the general handler records the message.
                        Me._tasksettings.DestinationSite.URL = Me.m_Web.Url

                        ' DocKIT services are probed only for sites other than SharePoint 2007,
                        ' and the result goes straight to the navigator as well.
                        If Me.m_Web.SPVersion <> SPVersionFamily.SharePoint2007 Then
                            Me.hasDocKITServices = SPWSHelper.CheckForDocKITServices(Me.m_Web.Url, Me.connectWS)
                            CType(Me.Navigator, ITaskWizardNavigator).HasDocKITServices = Me.hasDocKITServices
                        End If

                        Me.CheckIfSPWebDisabledPageChanges()
                    Case "Attaching to SharePoint items for update"
                        Me.m_processStatusUpdater.MarqueeStyle = True
                        Me.m_processStatusUpdater.OnProcessStatusUpdate("Attaching to " & Me.m_ConnectedSiteURL & " ...")
                        Me.AssignRemoteObject()
                End Select

            Catch ex As OperationException
                ' Prefers the SOAP fault detail text, then the inner message, then the exception's
                ' own message.
                If Not ex.InnerException Is Nothing Then
                    If TypeOf ex.InnerException Is SoapException Then
                        Me.WebServiceErrorMessage = If(CType(ex.InnerException, SoapException).Detail Is Nothing, ex.InnerException.Message, CType(ex.InnerException, SoapException).Detail.InnerText)
                    Else
                        Me.WebServiceErrorMessage = ex.InnerException.Message
                    End If
                Else
                    Me.WebServiceErrorMessage = ex.Message
                End If
            Catch ex As ApplicationException
                Me.WebServiceErrorException = ex.Message
            Catch ex As Exception
                Me.WebServiceErrorMessage = ex.Message
            Finally
                ' Runs on success and failure alike, so the marquee never stays running.
                Me.m_processStatusUpdater.MarqueeStyle = False
            End Try
        End Sub

        ''' <summary>
        ''' Passes processName and the node to a fresh updater; the ProcessStart handler switches on
        ''' that name, and setting the field to Nothing afterwards detaches the handler.
        ''' </summary>
        Private Sub CheckSiteConnectivity(ByVal selectedNode As TreeNode, ByVal processName As String)
            Me.m_processStatusUpdater = New ProcessStatusUpdater(False)
            Me.Refresh()

            Me.m_processStatusUpdater.StartProcess(Me, processName, selectedNode)

            Me.m_processStatusUpdater = Nothing
        End Sub

        ''' <summary>
        ''' Resolves what the page is attached to: the first time from the web, later from the
        ''' object cached on the selection dialog.
        ''' </summary>
        Private Sub AssignRemoteObject()

            If Me.m_SourceTree.ObjectType = RemoteObjectType.Empty Then
                If Not Me.m_Web Is Nothing Then
                    ' With no target library the site URL itself is resolved; otherwise the
                    ' destination site's target library URL is used.
                    If String.IsNullOrEmpty(Me._tasksettings.TargetLibraryUrl) Then
                        Me.remoteObject = Me.m_Web.GetRemoteObject(Me.m_ConnectedSiteURL, Me.m_remoteObjectType)
                    Else
                        Me.remoteObject = Me.m_Web.GetRemoteObject(Me._tasksettings.DestinationSite.TargetLibraryUrl, Me.m_remoteObjectType)
                    End If

                    ' Caches the resolved type and object on the dialog so later calls take the
                    ' Else branch without querying the web.
                    If Not Me.m_SourceTree Is Nothing Then
                        Me.m_SourceTree.ObjectType = Me.m_remoteObjectType
                        Me.m_SourceTree.RemoteObject = Me.remoteObject
                    End If
                End If
            Else
                Me.m_remoteObjectType = Me.m_SourceTree.ObjectType
                Me.remoteObject = Me.m_SourceTree.RemoteObject
            End If

            ' Only a list result is kept as m_connectedList; other object types leave it as it
            ' was.
            If Me.m_remoteObjectType = RemoteObjectType.List Then

                Me.m_connectedList = CType(Me.remoteObject, ConnectedList)

            End If

        End Sub

#End Region

#Region " Select List Items "

        Private Sub AddItemsToUpdateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddItemsToUpdateButton.Click

            ' A failed reconnect skips the selection dialog, but the tab captions and button
            ' states below are still refreshed.
            If Me.GetFields = True Then
                Me.m_SourceTree.IsAddItemsToUpdate = True
                Me.SaveToTaskSettings()
            End If

            Me.Navigator.IsDirty = False

            Dim ApplyMetadataButtonFlag As Boolean = (Me.UpdateItemsDataGridView.Rows.Count > 0)
            Dim DeleteItemsDataGridViewFlag As Boolean = (Me.DeleteItemsDataGridView.Rows.Count > 0)
            Me.ViewCustomization()
            Me.ApplyMetadataButton.Enabled = ApplyMetadataButtonFlag
            Me.ApplyUpdateConditionsButton.Enabled = ApplyMetadataButtonFlag
            Me.ApplyDeleteConditionsButton.Enabled = DeleteItemsDataGridViewFlag
        End Sub

        ''' <summary>
        ''' Hands the current settings, web and credential to the selection dialog and shows it; any
        ''' failure, including a credential that isn't a NetworkCredential, is logged and the page
        ''' stays as it was.
        ''' </summary>
        Private Sub SaveToTaskSettings()

            Try
                Me.m_SourceTree.Tasksettings = Me._tasksettings
                Me.m_SourceTree.SourceWeb = Me.m_Web
                Me.m_SourceTree.SourceCredential = CType(Me.m_credential, NetworkCredential)
                ' The tree reloads when no target library is set or the web URL differs from the
                ' last one shown, ignoring case; same URL with a library keeps the loaded tree.
                If (String.IsNullOrEmpty(Me._tasksettings.DestinationSite.TargetLibraryUrl) Or (Not String.Equals(Me.m_Web.Url, Me.m_SourceTree.SourceUrlTag, StringComparison.InvariantCultureIgnoreCase))) Then
                    Me.m_SourceTree.IsDirty = True
                Else
                    Me.m_SourceTree.IsDirty = False
                End If
                ' Stored after the comparison so the next open compares against this connection.
                Me.m_SourceTree.SourceUrlTag = Me.m_Web.Url


                If Me.m_SourceTree.ShowDialog(Me.FindForm()) = DialogResult.OK Then
                    ' Selects the page tab that matches the tab last used in the dialog.
                    If Me.m_SourceTree.DestinationTabControl.SelectedTab.Text = "Items to be Updated" Then
                        Me.UpdateDetailsTab.SelectedTab = Me.ItemsToUpdateTab
                    Else
                        Me.UpdateDetailsTab.SelectedTab = Me.ItemsToDeleteTab
                    End If
                    Me.ViewCustomization()
                Else
                    ' On cancel the dialog's tree and list are emptied and its page caption reset,
                    ' so the next open starts fresh.
                    CType(Me.m_SourceTree.SourceTreeView, TreeView).Nodes.Clear()
                    CType(Me.m_SourceTree.SourceListView, ListView).Items.Clear()
                    Me.m_SourceTree.SourceViewPage.Text = "Items"
                End If

            Catch ex As Exception
                Call ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                "DocumentsAndFoldersSelectionWizardPage", "An error occurred while adding items.", ex.Message)
            End Try

        End Sub

        Private Sub ExcludeTrailingSlash(ByRef listUrl As String)
            Try
                listUrl = listUrl.Trim()
                listUrl = listUrl.TrimEnd(New Char() {"\"c, "/"c})
            Catch ex As Exception
                ' Log the error and don't do anything else.
                Call ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                "URL Exclude Slash.", "An error occurred while excluding trailing slash.", ex.Message & "Unable to validate the URL.")
            End Try

        End Sub

        ''' <summary>
        ''' Puts the row count in each tab caption: 1 row gives "Items to be Updated(1 Item )", 3
        ''' rows "Items to be Updated(3 Items )", none the plain caption.
        ''' </summary>
        Private Sub ViewCustomization()
            Me.UpdateItemsDataGridView.Refresh()
            Me.DeleteItemsDataGridView.Refresh()
            If Me.UpdateItemsDataGridView.RowCount > 0 Then
                If Me.UpdateItemsDataGridView.Rows.Count > 1 Then
                    Me.ItemsToUpdateTab.Text = "Items to be Updated(" & Me.UpdateItemsDataGridView.Rows.Count & " Items )"
                ElseIf Me.UpdateItemsDataGridView.Rows.Count = 1 Then
                    Me.ItemsToUpdateTab.Text = "Items to be Updated(" & Me.UpdateItemsDataGridView.Rows.Count & " Item )"
                End If
            Else
                Me.ItemsToUpdateTab.Text = "Items to be Updated"
            End If

            If Me.DeleteItemsDataGridView.RowCount > 0 Then
                If Me.DeleteItemsDataGridView.Rows.Count > 1 Then
                    Me.ItemsToDeleteTab.Text = "Items to be Deleted(" & Me.DeleteItemsDataGridView.Rows.Count & " Items )"
                ElseIf Me.DeleteItemsDataGridView.Rows.Count = 1 Then
                    Me.ItemsToDeleteTab.Text = "Items to be Deleted(" & Me.DeleteItemsDataGridView.Rows.Count & " Item )"
                End If
            Else
                Me.ItemsToDeleteTab.Text = "Items to be Deleted"

            End If


        End Sub

        ''' <summary>
        ''' ruleType is passed to the editor as "Update" or "Delete", matching the button that
        ''' opened it.
        ''' </summary>
        Private Sub ShowConditionEditor(ByVal ruleType As String)
            Dim wizardBaseObject As ITaskWizardNavigator = Nothing
            Dim ruleEditor As RuleEditorForm = Nothing

            Try

                wizardBaseObject = CType(Me.Navigator, ITaskWizardNavigator)

                ' The navigator's list is preferred; otherwise the page reattaches, which sets
                ' m_connectedList when the remote object is a list.
                If Not wizardBaseObject.ConnectedList Is Nothing Then
                    ruleEditor = New RuleEditorForm(Me._tasksettings, wizardBaseObject.ConnectedList, ruleType, Me.m_credential)
                Else
                    Me.CheckSiteConnectivity(Nothing, "Attaching to SharePoint items for update")
                    ruleEditor = New RuleEditorForm(Me._tasksettings, Me.m_connectedList, ruleType, Me.m_credential)
                End If
                ruleEditor.ShowDialog()

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DocumentsAndFoldersSelectionWizardPage", "An error occurred while adding metadata lists.", ex.Message)
            Finally
                If Not wizardBaseObject Is Nothing Then
                    wizardBaseObject = Nothing
                End If

                ' The editor is disposed in every path, including after a failed constructor or
                ' dialog.
                If Not ruleEditor Is Nothing Then
                    ruleEditor.Dispose()
                    ruleEditor = Nothing
                End If
            End Try
        End Sub

        Private Sub ShowMetadataEditor()
            Dim wizardBaseObject As ITaskWizardNavigator = Nothing
            Dim newMetadata As MetadataUpdateForm = Nothing
            Try
                wizardBaseObject = CType(Me.Navigator, ITaskWizardNavigator)
                ' Always reattaches first so m_remoteObjectType reflects the current remote object
                ' before the type check below.
                Me.CheckSiteConnectivity(Nothing, "Attaching to SharePoint items for update")

                Try
                    ' For any other object type no editor is built and no dialog is shown.
                    If Me.m_remoteObjectType = RemoteObjectType.List Or Me.m_remoteObjectType = RemoteObjectType.Webs Then
                        If Not wizardBaseObject.ConnectedList Is Nothing Then
                            newMetadata = New MetadataUpdateForm(wizardBaseObject.SourceWeb, wizardBaseObject.ConnectedList, Me._tasksettings, Me.Navigator, Me.m_credential)
                        Else
                            newMetadata = New MetadataUpdateForm(Me.m_Web, Me.m_connectedList, Me._tasksettings, Me.Navigator, Me.m_credential)
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                    "DocumentsAndFoldersSelectionWizardPage", "An error occurred while adding new items.", ex.Message & ".Metadata entries will not be validated.")

                    ' Returning here still runs the outer Finally, which disposes any editor
                    ' already created.
                    Return
                End Try

                If Not newMetadata Is Nothing Then
                    newMetadata.ShowDialog()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DocumentsAndFoldersSelectionWizardPage", "An error occurred while adding new items.", ex.Message)
            Finally
                If Not wizardBaseObject Is Nothing Then
                    wizardBaseObject = Nothing
                End If
                If Not newMetadata Is Nothing Then
                    newMetadata.Dispose()
                    newMetadata = Nothing
                End If
            End Try

        End Sub

        Private Sub ApplyUpdateConditionsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyUpdateConditionsButton.Click
            ' Reconnects only when no site has been connected yet or the selection dialog has no
            ' source URL; otherwise the existing connection is reused.
            If String.IsNullOrEmpty(Me.m_ConnectedSiteURL) Or String.IsNullOrEmpty(Me.m_SourceTree.SourceUrlTag) Then
                If Me.GetFields = True Then
                    Me.ShowConditionEditor("Update")
                End If
            Else
                Me.ShowConditionEditor("Update")
            End If

        End Sub

        Private Sub ApplyMetadataButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyMetadataButton.Click
            ' While isExceedLimit is False this condition is true, so GetFields reconnects before
            ' the editor opens.
            If Not Me.isExceedLimit Or String.IsNullOrEmpty(Me.m_SourceTree.SourceUrlTag) Then
                If Me.GetFields = True Then
                    Me.ShowMetadataEditor()
                End If
            Else
                Me.ShowMetadataEditor()
            End If


        End Sub

        Private Sub ApplyDeleteConditionsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyDeleteConditionsButton.Click
            If String.IsNullOrEmpty(Me.m_ConnectedSiteURL) Or String.IsNullOrEmpty(Me.m_SourceTree.SourceUrlTag) Then
                If Me.GetFields = True Then
                    Me.ShowConditionEditor("Delete")
                End If
            Else
                Me.ShowConditionEditor("Delete")
            End If

        End Sub

        Private Sub AddItemsToDeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddItemsToDeleteButton.Click
            ' A dirty page reconnects first, and a failed reconnect skips the dialog; a clean page
            ' reopens the dialog on the existing web.
            If Me.IsDirty Then
                Dim sourceUrl As String = Me.m_ConnectedSiteURL
                Me.ExcludeTrailingSlash(sourceUrl)
                If Me.GetFields = True Then
                    Me.m_SourceTree.IsAddItemsToUpdate = False
                    Me.SaveToTaskSettings()
                End If
            Else
                Me.m_SourceTree.IsAddItemsToUpdate = False
                Me.SaveToTaskSettings()

            End If
            ' Flags are read before ViewCustomization, which changes only captions, so they match
            ' the grids' current rows.
            Dim ApplyMetadataButtonFlag As Boolean = (Me.UpdateItemsDataGridView.Rows.Count > 0)
            Dim DeleteItemsDataGridViewFlag As Boolean = (Me.DeleteItemsDataGridView.Rows.Count > 0)
            Me.ViewCustomization()
            Me.ApplyMetadataButton.Enabled = ApplyMetadataButtonFlag
            Me.ApplyUpdateConditionsButton.Enabled = ApplyMetadataButtonFlag
            Me.ApplyDeleteConditionsButton.Enabled = DeleteItemsDataGridViewFlag

        End Sub

#End Region

#Region "Check For IsActive CSOM"

        ''' <summary>
        ''' Sets isIsActiveCSOM from a local named-pipe ActivityService, asked only for SAML sites
        ''' with a connected web; any failure leaves the flag False.
        ''' </summary>
        Private Sub CheckIfSPWebDisabledPageChanges()

            Me.isIsActiveCSOM = False
            If Me.m_stsProvider = StsProvider.Saml AndAlso Not Me.m_Web Is Nothing Then
                Dim url As String
                Dim CsomProxy As ActivityService

                Try
                    url = String.Format("net.pipe://localhost/ActivityService")
                    ' The Using block disposes the factory whether IsActive returns or throws; the
                    ' binding runs with no pipe security.
                    Using factory As New ChannelFactory(Of ActivityService)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), New EndpointAddress(url))
                        CsomProxy = factory.CreateChannel()

                        If CsomProxy.IsActive(Me.m_Web.Url) = True Then

                            Me.isIsActiveCSOM = True
                            Call ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOM", "Use CSOM methods", Me.m_Web.Url, "Encoding class is not registered for the site URL, so, use CSOM methods for upload, download, delete and checks whether file is coauthoring file")
                        End If
                    End Using
                Catch ex As Exception
                    ' A missing or failing local service counts as not active and is logged.
                    Me.isIsActiveCSOM = False
                    Call ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOM", "Use CSOM methods", ex.Message)

                End Try
            End If
        End Sub

#End Region

    End Class

End Namespace
