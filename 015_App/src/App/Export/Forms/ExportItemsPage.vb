' Lets the user review the export's source items in a grid bound to the task settings' content
' table, and set a folder traversal option and folder tag for each row. The wizard calls Load to
' bind the grid. The Add/Edit button and grid button cells need a source web, so they report a
' status through processStatusUpdater, and its StatusChanged handler connects the web or loads a
' remote object. TraverseFolder fills the editor's SharePointListFields cache once, keyed by each
' row's coc() value, with visible field titles. It then opens FolderTraversalDialog and writes the
' result back to the selected row.
#Region "Imports"

Imports System.Web.Services.Protocols
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.SharePoint.Remoting.RequestManagement

#End Region

Namespace App.Export.Forms
    Public Class ExportItemsPage
        Implements WizardFramework.IWizardView

        ''' <summary>
        ''' Reset to True before each connection attempt; ConnectSourceWeb clears it when the URL is
        ''' empty or the connection throws, and callers test it after reporting the connect status.
        ''' </summary>
        Private canProceed As Boolean = True

        ''' <summary>
        ''' One editor instance kept for the page's lifetime, so its SharePointListFields cache
        ''' survives between clicks and TraverseFolder fills it only while it is empty.
        ''' </summary>
        Private taskEditor As New ItemImport.ItemImportForm

        ''' <summary>
        ''' Replaced in Load with the navigator's task settings, so the value given to the
        ''' constructor only lasts until the view is first loaded.
        ''' </summary>
        Private currentTaskSettings As TaskSettings

        ''' <summary>
        ''' The source web used for fetching fields.
        ''' </summary>
        Private currentWeb As SourceSiteContext
        ''' <summary>
        ''' Written by GetSelectedCount as 0 or 1; TraverseFolder preselects the dialog's structure
        ''' option only while this is at most 1.
        ''' </summary>
        Private selectedCount As Integer = 0
        ''' <summary>
        ''' Set by LoadRemoteObject to a web, list or folder (or Nothing on failure) and cast in
        ''' TraverseFolder according to remoteKind.
        ''' </summary>
        Private remoteObject As Object = Nothing
        Private remoteKind As RemoteObjectType = Nothing

        Public Sub New(viewName As String, settings As TaskSettings)
            MyBase.New(viewName)
            currentTaskSettings = settings
            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Cancel is always offered; Finish is offered only on the last view, and Back and Next
        ''' only when the navigator has a view in that direction.
        ''' </summary>
        Public ReadOnly Property SupportsCancel As Boolean Implements WizardFramework.IWizardView.SupportsCancel
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsFinish As Boolean Implements WizardFramework.IWizardView.SupportsFinish
            Get
                Return Navigator.NextViewName = String.Empty
            End Get
        End Property

        Public ReadOnly Property SupportsBack As Boolean Implements WizardFramework.IWizardView.SupportsBack
            Get
                Return Navigator.PreviousViewName <> String.Empty
            End Get
        End Property

        Public ReadOnly Property SupportsNext As Boolean Implements WizardFramework.IWizardView.SupportsNext
            Get
                Return Navigator.NextViewName <> String.Empty
            End Get
        End Property

        Public ReadOnly Property ValidateOnBack As Boolean Implements WizardFramework.IWizardView.ValidateOnBack
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Opens the item import editor, first connecting the source web if none is held yet;
        ''' errors are logged and shown, and the grid is repainted in every case.
        ''' </summary>
        Private Sub AddEdit_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles AddEdit_Button.Click
            Try
                canProceed = True
                taskEditor.TaskSettings = currentTaskSettings
                ' Reporting this status key reaches ProcessStatusUpdater_StatusChanged, which
                ' calls ConnectSourceWeb and may clear canProceed before it is tested below.
                If currentWeb Is Nothing Then
                    processStatusUpdater.ReportStatus(Me, ReportStrings.dik(), Nothing)
                End If
                If canProceed Then
                    taskEditor.SourceWeb = currentWeb
                    taskEditor.ShowDialog(Me.FindForm)
                End If
            Catch ex As Exception
                Logging.LogManager.Instance.WriteToLog(ReportStrings.fwa(), ReportStrings.fwi(), ex.Message)
                System.Windows.Forms.MessageBox.Show(ex.Message, ReportStrings.drr(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                ItemsDataGridView.Refresh()
            End Try
        End Sub

        ''' <summary>
        ''' RowIndex is -1 for the header row, so only clicks on a button cell of a data row start
        ''' folder traversal; other clicks are ignored.
        ''' </summary>
        Private Sub ItemsDataGridView_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
        Handles ItemsDataGridView.CellClick

            Try
                Dim column As DataGridViewColumn = ItemsDataGridView.Columns.Item(e.ColumnIndex)
                If e.RowIndex >= 0 AndAlso TypeOf column Is DataGridViewButtonColumn Then
                    TraverseFolder()
                End If

            Catch ex As Exception
                Logging.LogManager.Instance.WriteToLog(ReportStrings.fwa(), ReportStrings.fwh(), ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Loading the "FolderTraversal" view.
        ''' </summary>
        Public Overrides Sub Load()
            ' Settings and web come from the navigator, which must be an ExportNavigator or the
            ' cast throws and the grid is left unbound.
            Try
                AppEnvironment.NativeHandles.SetOwnerHandle(IntPtr.Zero)
                Me.Refresh()
                currentTaskSettings = CType(Navigator, ActivityReports.ExportNavigator).TaskSettings
                currentWeb = CType(Navigator, ActivityReports.ExportNavigator).Web
                taskEditor.IsDirty = True

                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                ItemsDataGridView.AutoGenerateColumns = False
                ' The Λ() column shows only when physical files are exported; columns are bound
                ' manually because AutoGenerateColumns is off.
                ItemsDataGridView.Columns.Item(ReportStrings.Λ()).Visible = currentTaskSettings.FileOptions.ExportPhysicalFile
                ' Fill sizes the columns once while binding, and switching back to None keeps
                ' those widths fixed afterwards.
                ItemsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                ItemsDataGridView.DataSource = currentTaskSettings.SourceFieldsDataSet.ContentTable
                ItemsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            Catch ex As Exception
                Logging.LogManager.Instance.WriteToLog(ReportStrings.fwa(), ReportStrings.dhk(), ex.Message)
            Finally
                ' Runs even when binding failed, so the cursor is restored, the base view still
                ' loads and the page is marked dirty.
                System.Windows.Forms.Cursor.Current = Cursors.Default
                MyBase.Load()
                Me.IsDirty = True
            End Try

        End Sub

        ''' <summary>
        ''' Returns true if validation passes.
        ''' </summary>
        ''' <returns>True or False</returns>
        ''' <remarks></remarks>
        Public Overrides Function Validate() As Boolean
            ' An empty grid blocks moving on with a warning; otherwise the navigator is marked
            ' dirty so later views see the change.
            If ItemsDataGridView.RowCount <= 0 Then
                MessageBox.Show(ReportStrings.fwg(),
                ReportStrings.esl(),
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            Else
                Navigator.IsDirty = True
                Return True
            End If
        End Function


        ''' <summary>
        ''' Initialize the source web.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ConnectSourceWeb()

            ' Builds credentials, opens the source web into currentWeb, and reports failure only
            ' through canProceed and a message box.
            Try
                canProceed = True

                ' IsBusy is cleared again in the Finally of ProcessStatusUpdater_StatusChanged,
                ' which is how this method is reached.
                processStatusUpdater.IsBusy = True
                processStatusUpdater.ShowStatus(ReportStrings.dil())

                ' Starts from the process's default credentials; these are replaced only when the
                ' provider is not ADFS and a domain user name is set.
                Dim credential As System.Net.NetworkCredential = CType(System.Net.CredentialCache.DefaultCredentials, System.Net.NetworkCredential)
                If Not (currentTaskSettings.SourceSite.Provider = StsProvider.ADFS) And Not String.IsNullOrEmpty(currentTaskSettings.SourceSite.DomainUserName) Then
                    ' Example: a well-formed domain user name uses GetDomainCredentials; a name
                    ' equal to the current user uses GetDefaultUserCreds; any other name keeps the
                    ' defaults.
                    If AppEnvironment.CredentialHelper.IsWellFormedDomainUser(currentTaskSettings.SourceSite.DomainUserName) Then
                        credential = CType(AppEnvironment.CredentialHelper.GetDomainCredentials(currentTaskSettings.SourceSite.DomainUserName), System.Net.NetworkCredential)
                    ElseIf AppEnvironment.CredentialHelper.GetCurrentUser.Equals(currentTaskSettings.SourceSite.DomainUserName) Then
                        credential = CType(AppEnvironment.CredentialHelper.GetDefaultUserCreds(), System.Net.NetworkCredential)
                    End If
                End If
                If String.IsNullOrEmpty(currentTaskSettings.SourceSite.URL) Then
                    System.Windows.Forms.MessageBox.Show(ReportStrings.drq(),
                     ApplicationInfo.ProductTitle,
                     MessageBoxButtons.OK,
                      MessageBoxIcon.Exclamation)
                    ' The Exit Sub leaves currentWeb unchanged, so a later click will try to
                    ' connect again.
                    canProceed = False
                    Exit Sub
                End If
                ' The resolver needs the chosen credential, the authentication mode, the provider
                ' and the owning form, and OpenWeb reports progress through processStatusUpdater.
                Dim resolver As New ITreeViewEventHandler(credential, ActivityReports.AppContext.ApplicationName, currentTaskSettings.SourceSite.AuthenticationMode, currentTaskSettings.SourceSite.Provider, Me.FindForm())
                currentWeb = resolver.OpenWeb(currentTaskSettings.SourceSite.URL, "", processStatusUpdater)

            Catch ex As Exception
                MessageBox.Show(ex.Message, ReportStrings.drr(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                canProceed = False
            End Try
        End Sub


        ''' <summary>
        ''' Gets the remote object (web, list or folder) at the given path.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub LoadRemoteObject(ByVal rootPath As String)
            ' Both results are reset first, so a failed lookup leaves Nothing rather than the
            ' object from an earlier path.
            remoteObject = Nothing

            Try
                remoteKind = Nothing
                ' The current web is asked first; the request manager's requestor is asked only
                ' when the web returns Nothing.
                remoteObject = currentWeb.GetRemoteObject(rootPath, remoteKind)

                If remoteObject Is Nothing Then
                    remoteObject = currentWeb.RequestManager.GetRequestor().GetRemoteObject(rootPath, remoteKind)
                End If
            Catch ex As SoapException
                ' SOAP faults log the fault detail text when present, falling back to the message;
                ' other errors log only the message, and neither is rethrown.
                Logging.LogManager.Instance.WriteToLog(ReportStrings.fwf(), ReportStrings.dtv(),
                rootPath, If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message), ex.Message)
            Catch ex As Exception
                Logging.LogManager.Instance.WriteToLog(ReportStrings.fwf(), ReportStrings.dtw(),
                rootPath, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Fills the field cache, then opens FolderTraversalDialog for the current row and saves
        ''' the chosen traversal and tag to the selected row.
        ''' </summary>
        Private Sub TraverseFolder()

            ' The inner Try keeps a failure while loading fields from stopping the dialog from
            ' opening; the outer Try logs dialog and grid errors.
            Try
                Try
                    ' Fields are fetched only while the cache is empty, so once any entry exists,
                    ' rows added later never get field lists.
                    If (taskEditor IsNot Nothing AndAlso taskEditor.SharePointListFields.Count <= 0) Then
                        canProceed = True
                        If (currentWeb Is Nothing) Then
                            processStatusUpdater.ReportStatus(Me, ReportStrings.dik(), Nothing)
                        End If

                        If canProceed Then
                            ' For each row whose coc() value is non-empty and not yet cached, the
                            ' drw() status makes the handler call LoadRemoteObject with that value
                            ' as the path.
                            For Each row As DataGridViewRow In ItemsDataGridView.Rows
                                Dim fieldvalue As String = ""
                                If Not DBNull.Value.Equals(row.Cells(ReportStrings.coc()).Value) Then
                                    fieldvalue = CType(row.Cells(ReportStrings.coc()).Value, String)
                                End If
                                If Not String.IsNullOrEmpty(fieldvalue) AndAlso Not taskEditor.SharePointListFields.ContainsKey(fieldvalue) Then

                                    processStatusUpdater.ReportStatus(Me, ReportStrings.drw(), fieldvalue)

                                    ' remoteObject and remoteKind hold what LoadRemoteObject found
                                    ' for this row's path; when nothing was found, no cache entry
                                    ' is added for it.
                                    If remoteObject IsNot Nothing AndAlso remoteKind <> Nothing Then
                                        If (remoteKind = RemoteObjectType.Web) Then
                                            Dim webFieldCollection As Pelvera.SharePoint.Remoting.SPWeb = CType(remoteObject, Pelvera.SharePoint.Remoting.SPWeb)
                                            ' Only visible fields with a non-empty title are kept,
                                            ' each title once; e.g. Title, Title, a hidden ID and
                                            ' a blank title give a list of just Title.
                                            Dim targetfiles As New List(Of String)
                                            For Each webfield As Pelvera.SharePoint.Remoting.SPField In webFieldCollection.Items
                                                If Not webfield.IsHidden() Then
                                                    Dim fieldTitle As String = webfield.Title()
                                                    If Not String.IsNullOrEmpty(fieldTitle) AndAlso Not targetfiles.Contains(fieldTitle) Then
                                                        targetfiles.Add(fieldTitle)

                                                    End If
                                                End If
                                            Next
                                            taskEditor.SharePointListFields.Add(fieldvalue, targetfiles)
                                        ElseIf (remoteKind = RemoteObjectType.List) Then
                                            Dim listObject As Pelvera.SharePoint.Remoting.SPList = CType(remoteObject, Pelvera.SharePoint.Remoting.SPList)
                                            Dim targetfields As New List(Of String)
                                            For Each listfield As Pelvera.SharePoint.Remoting.SPField In listObject.FieldCollection.Items
                                                If Not listfield.IsHidden() Then
                                                    Dim fieldTitle As String = listfield.Title()
                                                    If Not String.IsNullOrEmpty(fieldTitle) AndAlso Not targetfields.Contains(fieldTitle) Then
                                                        targetfields.Add(fieldTitle)

                                                    End If

                                                End If
                                            Next
                                            taskEditor.SharePointListFields.Add(fieldvalue, targetfields)
                                        ElseIf (remoteKind = RemoteObjectType.Folder) Then
                                            Dim folderObject As Pelvera.SharePoint.Remoting.SPFolder = CType(remoteObject, Pelvera.SharePoint.Remoting.SPFolder)
                                            Dim fields As New List(Of String)
                                            For Each folderfield As Pelvera.SharePoint.Remoting.SPField In folderObject.FieldCollection.Items
                                                If Not folderfield.IsHidden() Then
                                                    Dim fieldTitle As String = folderfield.Title()
                                                    If Not String.IsNullOrEmpty(fieldTitle) AndAlso Not fields.Contains(fieldTitle) Then
                                                        fields.Add(fieldTitle)

                                                    End If

                                                End If
                                            Next
                                            taskEditor.SharePointListFields.Add(fieldvalue, fields)
                                        End If
                                    End If

                                End If
                            Next
                        End If
                    End If
                Catch ex As Exception
                    Logging.LogManager.Instance.WriteToLog(ReportStrings.fwa(), ReportStrings.fwb(), ex.Message)
                End Try

                ' Sets selectedCount, which decides below whether the dialog's structure option is
                ' preselected.
                GetSelectedCount()
                Dim folderTraversalForm As ActivityReports.FolderTraversalDialog
                Dim traversalOption, folderFieldValue, folderTagValue As String
                traversalOption = ""
                folderTagValue = ""
                folderFieldValue = ""
                ' DBNull cells leave these values empty: traversalOption is the row's fwc() value,
                ' folderFieldValue is its coc() key and folderTagValue is its fwd() tag.
                If Not DBNull.Value.Equals(ItemsDataGridView.CurrentRow.Cells(ReportStrings.fwc()).Value) Then

                    traversalOption = CType(ItemsDataGridView.CurrentRow.Cells(ReportStrings.fwc()).Value, String)
                End If
                If Not DBNull.Value.Equals(ItemsDataGridView.CurrentRow.Cells(ReportStrings.coc()).Value) Then

                    folderFieldValue = CType(ItemsDataGridView.CurrentRow.Cells(ReportStrings.coc()).Value, String)
                End If

                If Not DBNull.Value.Equals(ItemsDataGridView.CurrentRow.Cells(ReportStrings.fwd()).Value) Then

                    folderTagValue = CType(ItemsDataGridView.CurrentRow.Cells(ReportStrings.fwd()).Value, String)
                End If
                ' When the dyt() cell is 512 and traversalOption is not dtk() (case-insensitive),
                ' or when dyt() is not 512, the dialog gets the cached field list or Nothing. It
                ' gets (False, Nothing) only when dyt() is 512 and the option matches dtk().
                If CBool(ItemsDataGridView.CurrentRow.Cells(ReportStrings.dyt()).Value = 512 _
                              And String.Compare(traversalOption, ReportStrings.dtk(), StringComparison.InvariantCultureIgnoreCase) <> 0) Then
                    If (taskEditor IsNot Nothing AndAlso Not String.IsNullOrEmpty(folderFieldValue) AndAlso taskEditor.SharePointListFields.ContainsKey(folderFieldValue)) Then
                        folderTraversalForm = New ActivityReports.FolderTraversalDialog(taskEditor.SharePointListFields(folderFieldValue))
                    Else
                        folderTraversalForm = New ActivityReports.FolderTraversalDialog(Nothing)
                    End If

                ElseIf ItemsDataGridView.CurrentRow.Cells(ReportStrings.dyt()).Value <> 512 Then
                    If (taskEditor IsNot Nothing AndAlso Not String.IsNullOrEmpty(folderFieldValue) AndAlso taskEditor.SharePointListFields.ContainsKey(folderFieldValue)) Then
                        folderTraversalForm = New ActivityReports.FolderTraversalDialog(taskEditor.SharePointListFields(folderFieldValue))
                    Else
                        folderTraversalForm = New ActivityReports.FolderTraversalDialog(Nothing)
                    End If

                Else
                    folderTraversalForm = New ActivityReports.FolderTraversalDialog(False, Nothing)
                End If

                ' The row's current tag is shown in the dialog so it can be edited rather than
                ' retyped.
                folderTraversalForm.FolderTag = folderTagValue

                '' Assigning ImportFullStructure option
                If selectedCount <= 1 Then
                    ' Any unmatched option, including an empty cell, preselects full structure, so
                    ' one option is always checked.
                    Select Case traversalOption
                        Case ReportStrings.dti()
                            folderTraversalForm.ImportFullStructureOption.Checked = True
                        Case ReportStrings.emr()
                            folderTraversalForm.IgnoreStructureOption.Checked = True
                        Case ReportStrings.ems()
                            folderTraversalForm.ImportSubFoldersOnlyOption.Checked = True
                        Case ReportStrings.emt()
                            folderTraversalForm.ImportTopLevelOnlyOption.Checked = True
                        Case Else
                            folderTraversalForm.ImportFullStructureOption.Checked = True
                    End Select
                End If
                If folderTraversalForm.ShowDialog() = DialogResult.OK Then
                    ' The result is written back under the same conditions as above; e.g. a 512
                    ' row whose option matches dtk() keeps its values. Writes go to the first
                    ' selected row, not CurrentRow.
                    If ItemsDataGridView.SelectedRows(0).Cells(ReportStrings.dyt()).Value <> 512 Then

                        ItemsDataGridView.SelectedRows(0).Cells(ReportStrings.fwc()).Value = folderTraversalForm.FolderTraversal
                        ItemsDataGridView.SelectedRows(0).Cells(ReportStrings.fwd()).Value = folderTraversalForm.FolderTag
                    ElseIf CBool(ItemsDataGridView.SelectedRows(0).Cells(ReportStrings.dyt()).Value = 512 _
                         And String.Compare(traversalOption, ReportStrings.dtk(), StringComparison.InvariantCultureIgnoreCase) <> 0) Then
                        ItemsDataGridView.SelectedRows(0).Cells(ReportStrings.fwc()).Value = folderTraversalForm.FolderTraversal
                        ItemsDataGridView.SelectedRows(0).Cells(ReportStrings.fwd()).Value = folderTraversalForm.FolderTag

                    End If
                    ' Accepting changes makes the edited values the table's current original
                    ' values.
                    currentTaskSettings.SourceFieldsDataSet.ContentTable.AcceptChanges()
                End If
                ' The dialog is disposed here only on the normal path; an exception before this
                ' line skips it.
                folderTraversalForm.Dispose()
            Catch ex As Exception
                Logging.LogManager.Instance.WriteToLog(ReportStrings.fwa(), ReportStrings.fwe(), ex.Message)
            End Try
        End Sub

        'Counts the selected row when its ColumnId cell has a value.
        Private Function GetSelectedCount() As Integer
            ' Returns 0 or 1: only the first selected row's dqa() cell is checked, and
            ' SelectedRows(0) throws when no row is selected.
            selectedCount = 0
            If Not ItemsDataGridView.SelectedRows(0).Cells(ReportStrings.dqa()).Value Is Nothing Then
                selectedCount += 1
            End If
            Return selectedCount

        End Function

        ''' <summary>
        ''' WithEvents links this updater's StatusChanged to the handler below; assigning the field
        ''' a new instance moves that link to the new object.
        ''' </summary>
        Private WithEvents processStatusUpdater As New WizardViews.StatusUpdater(True)

        ''' <summary>
        ''' A callback method for UI to refresh progress status.
        '''  </summary>
        Private Sub ProcessStatusUpdater_StatusChanged(ByVal s As Object, ByVal e As WizardViews.ProgressEventArgs) _
        Handles processStatusUpdater.StatusChanged
            Try
                Dim rootPath As String

                ' Only the dik() and drw() statuses do work; other statuses fall through, yet
                ' still reset the flags in Finally.
                Select Case e.Status
                    Case ReportStrings.dik()
                        processStatusUpdater.IsRunning = True
                        processStatusUpdater.IsBusy = True
                        ConnectSourceWeb()
                    Case ReportStrings.drw()
                        processStatusUpdater.IsRunning = True
                        processStatusUpdater.IsBusy = True
                        ' For drw(), e.Data carries the path that TraverseFolder passed as the
                        ' row's coc() value.
                        rootPath = CType(e.Data, String)
                        LoadRemoteObject(rootPath)
                End Select

            Catch ex As Exception
                Logging.LogManager.Instance.WriteToLog(ReportStrings.dmd(),
                  ReportStrings.dio(),
                  e.Status, ex.Message)
            Finally
                ' Always cleared, even after an error, so the updater does not stay busy.
                processStatusUpdater.IsRunning = False
                processStatusUpdater.IsBusy = False
            End Try

        End Sub

        ''' <summary>
        ''' Update the UI.
        ''' </summary>
        ''' <param name="node"></param>
        ''' <param name="event"></param>
        ''' <remarks></remarks>
        Private Sub RefreshStatus(ByVal node As TreeNode, ByVal [event] As String)
            ' A fresh updater is created so the report goes through the handler above, and the
            ' field is set to Nothing afterwards.
            processStatusUpdater = New WizardViews.StatusUpdater(True)
            Me.Refresh()

            processStatusUpdater.ReportStatus(Me, [event], node)
            processStatusUpdater = Nothing

        End Sub
    End Class
End Namespace
