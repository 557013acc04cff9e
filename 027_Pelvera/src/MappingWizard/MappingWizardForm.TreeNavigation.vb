' Starts named background processes, reacts to template tree selections, shows a single wizard
' page at a time, and writes pending edits when the tree collapses. HandleProcessStart is reached
' through processStatusUpdater.StartProcess, as HandleTreeNodeSelected does for LoadWebs, and
' branches on the process name. A template node's parent index (0 to 4) selects the mapping kind,
' and HandleTreeNodeBeforeCollapse passes the same numbers to OpenMappingEditor. The handlers
' share state through the columnMappingProperties and permissionsMappingProperties fields, the
' per-kind unsaved flags and isSaveButtonClicked.
Imports System.ComponentModel
Imports System.IO
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT
Imports Pelvera.DocKIT.Controls
Imports System.ServiceModel
Imports System.DirectoryServices.AccountManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.DocKIT.Importing
Imports Pelvera.DocKIT.Importing.DocKITConfiguration
Imports Pelvera.DocKIT.DocKITEnums
Imports System.Threading
Imports Pelvera.DocKIT.Common
Imports Pelvera.Windows.Management
Imports System.DirectoryServices
Imports Microsoft.SharePoint.Client
Imports Pelvera.DocKIT.AllList.Updating
Imports ListingNamespace
Imports ListingNamespace.Definitions

Namespace MappingWizard

Partial Public Class MappingWizardForm
    Inherits System.Windows.Forms.Form
    Implements MetadataMappingContracts.IMappingGrids, MetadataMappingContracts.IPermissionMapping, MetadataMappingContracts.IApprovalMappingView, MetadataMappingContracts.IColumnMappingHost


#Region "Process Start"
    ''' <summary>
    ''' Process start event fired before executing the process.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HandleProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs)
        ' The process name passed to StartProcess picks the work, and a name with no matching Case
        ' does nothing. Branches that load data switch the status updater to marquee style first,
        ' since they post a fixed value of 100 rather than real progress.
        Select Case e.ProcessName
            Case ProcessNames.LoadStsProviders
                processStatusUpdater.MarqueeStyle = True
                processStatusUpdater.OnProcessStatusUpdate(DocKITStringConstants.processLoadingStsProviders, 100)
                LoadColumnLists()
            Case ProcessNames.LoadWebs
                processStatusUpdater.MarqueeStyle = True
                ' Profiles are loaded before the status text is posted. This branch is started
                ' when the character mapping root node is selected in the template tree.
                LoadProfiles()
                processStatusUpdater.OnProcessStatusUpdate(DocKITStringConstants.processLoadWebs, 100)
            Case ProcessNames.ShowMessage
                DeleteSelectedProfiles()
            Case ProcessNames.LoadToolStripProgressBar
                ' Report output is produced only when a builder can be created. Header lines come
                ' first, then the template tree, then rendering to the browser.
                ' ProcessStartInfo(0) is a flag: True populates with no further arguments,
                ' otherwise elements 1 to 5 are passed through, so the array then needs at least
                ' six entries.
                If TryCreateReportBuilder() Then
                    AppendHeaderLines()
                    If e.ProcessStartInfo(0) Then
                        PopulateTemplateTree(True, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Else
                        PopulateTemplateTree(False, e.ProcessStartInfo(1), e.ProcessStartInfo(2), e.ProcessStartInfo(3), e.ProcessStartInfo(4), e.ProcessStartInfo(5))
                    End If
                    RenderReportToBrowser()
                End If
            Case ProcessNames.LoadSourceUsers
                processStatusUpdater.MarqueeStyle = True
                Try
                    ' Only the direct children of the root LDAP path are listed. A child is added
                    ' to _sourceUsers only when its schema class name equals the user tag under a
                    ' case-sensitive compare (ignoreCase False). Each child is disposed after it
                    ' is inspected, and a status update is posted for each user found.
                    Using rootDirectoryEntry As New DirectoryEntry()
                    rootDirectoryEntry.Path = GlobalConstants.rootLDAPPATH

                    For Each directoryEntry As DirectoryEntry In rootDirectoryEntry.Children
                        If (String.Compare(directoryEntry.SchemaClassName, DocKITStringConstants.tagUSER, False) = 0) Then
                            _sourceUsers.Add(directoryEntry.Name)
                            processStatusUpdater.OnProcessStatusUpdate(DocKITStringConstants.processLoadSourceUsers, 100)
                        End If
                        directoryEntry.Dispose()
                    Next directoryEntry
                    End Using
                Catch aex As ApplicationException
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DocKITStringConstants.tagError, DocKITStringConstants.tagWarning, aex.Message)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DocKITStringConstants.tagError, DocKITStringConstants.tagWarning, ex.Message)
                    Return
                Finally
                    processStatusUpdater.MarqueeStyle = False
                End Try
            Case ProcessNames.LoadActualSourceUsers
                processStatusUpdater.MarqueeStyle = True
                Try
                    Dim destinationUserManagerLoadUserProfiles As IRequestManager = Nothing
                    ' A Local provider gets no owner form. Any other provider value is treated as
                    ' Online and is given the containing form found through FindForm.
                    If (DestinationStsProvider = StsProvider.Local) Then
                        destinationUserManagerLoadUserProfiles = New IRequestManager(_destinationWebUrl, CredentialsStore.GetCredentialsManager(), _logFilesPath, StsProvider.Local, Nothing)
                    Else
                        destinationUserManagerLoadUserProfiles = New IRequestManager(_destinationWebUrl, CredentialsStore.GetCredentialsManager(), _logFilesPath, StsProvider.Online, Me.FindForm())
                    End If
                    Dim StatusInfo As String = ""
                    Dim sourceData As ImportResult = destinationUserManagerLoadUserProfiles.GetUserProfiles(ExistingTemplate, StatusInfo, Nothing)
                    ' Invoke runs the clear on the thread that owns the list view and waits for it
                    ' to finish, so the list is empty before the load request that fills it is
                    ' built.
                    Me.Invoke(New System.Windows.Forms.MethodInvoker(Sub()
                                                                         DestinationUsersListView.BeginUpdate()
                                                                         DestinationUsersListView.Items.Clear()
                                                                         DestinationUsersListView.EndUpdate()
                                                                     End Sub))
                    ' The request ties the fetched sources and their child sources to
                    ' DestinationUsersListView. The final argument is True here and False in the
                    ' permissions branch, which also differs by request type and target list.
                    Dim uiTreeNode As New ListLoadRequest(sourceData.GetSources(), sourceData.GetSourceCollection().GetChildSources(), DefinitionType.None, Me, DestinationUsersListView, True)
                    destinationUserManagerLoadUserProfiles.GettingUsernames(RequestType.GettingSPUsers, uiTreeNode, True, "")
                Catch ex As Exception
                    ' The error dialog is shown through Invoke on the form's thread, and the
                    ' message is then logged. The Finally block still clears marquee style.
                    Me.Invoke(New ResultCallback(Of DialogResult)(Function() MessageDialog.Show(ex, DocKITStringConstants.tagMappingName, MsgBoxStyle.OkOnly, MessageDialogIcon.Localhost)))
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DocKITStringConstants.tagError, DocKITStringConstants.processGettingSourceUsers, ex.Message)
                Finally
                    processStatusUpdater.MarqueeStyle = False
                End Try
            Case ProcessNames.LoadSourcePermissions
                processStatusUpdater.MarqueeStyle = True
                Try
                    ' This mirrors the user branch: it makes the same GetUserProfiles call, but
                    ' fills DestinationPermissionListView and asks for
                    ' RequestType.GettingSPPermissions.
                    Dim destinationUserManagerLoadUserPermission As IRequestManager = Nothing
                    If (DestinationStsProvider = StsProvider.Local) Then
                        destinationUserManagerLoadUserPermission = New IRequestManager(_destinationWebUrl, CredentialsStore.GetCredentialsManager(), _logFilesPath, StsProvider.Local, Nothing)
                    Else
                        destinationUserManagerLoadUserPermission = New IRequestManager(_destinationWebUrl, CredentialsStore.GetCredentialsManager(), _logFilesPath, StsProvider.Online, Me.FindForm())
                    End If
                    Dim StatusInfo As String = ""
                    Dim sourcePermissionData As ImportResult = destinationUserManagerLoadUserPermission.GetUserProfiles(ExistingTemplate, StatusInfo, Nothing)
                    Me.Invoke(New System.Windows.Forms.MethodInvoker(Sub()
                                                                         DestinationPermissionListView.BeginUpdate()
                                                                         DestinationPermissionListView.Items.Clear()
                                                                         DestinationPermissionListView.EndUpdate()
                                                                     End Sub))
                    Dim uiTreeNode As New ListLoadRequest(sourcePermissionData.GetSources(), sourcePermissionData.GetSourceCollection().GetChildSources(), DefinitionType.None, Me, DestinationPermissionListView, False)
                    destinationUserManagerLoadUserPermission.GettingUsernames(RequestType.GettingSPPermissions, uiTreeNode, True, "")
                Catch ex As Exception
                    Me.Invoke(New ResultCallback(Of DialogResult)(Function() MessageDialog.Show(ex, DocKITStringConstants.tagMappingName, MsgBoxStyle.OkOnly, MessageDialogIcon.Localhost)))
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DocKITStringConstants.tagError, DocKITStringConstants.processGettingSourcePermissions, ex.Message)
                Finally
                    processStatusUpdater.MarqueeStyle = False
                End Try
        End Select
    End Sub
#End Region


#Region "Task Pane View Click"
    ''' <summary>
    ''' Navigates between the pages.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HandleTreeNodeSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Try
            ' A node without a parent is a root category rather than a template, so delete, copy
            ' and save are disabled and the label shows the root text.
            If e.Node.Parent Is Nothing Then
                DeleteToolStripButton.Enabled = False
                CopyToolStripButton.Enabled = False
                SaveToolStripButton.Enabled = False
                lblTemplateName.Text = DocKITStringConstants.root
                If String.Equals(e.Node.Text, DocKITStringConstants.PermissionMapping, StringComparison.InvariantCultureIgnoreCase) Then
                ElseIf (String.Equals(e.Node.Text, DocKITStringConstants.characterMapping, StringComparison.InvariantCultureIgnoreCase)) Then
                    ' The character mapping root shows the report page and starts the LoadWebs
                    ' process, which HandleProcessStart routes to LoadProfiles. Roots other than
                    ' permission mapping and character mapping show the Start page and re-enable
                    ' New.
                    NewToolStripButton.Enabled = False
                    lblTemplateName.Text = e.Node.Text.Trim
                    SetWizardPage(MappingConfigPages.ReportPage)
                    processStatusUpdater.StartProcess(Me, ProcessNames.LoadWebs, Nothing)
                Else
                    SetWizardPage(MappingConfigPages.Start)
                    NewToolStripButton.Enabled = True
                End If
            Else
                ' A child node is a template, so every toolbar button is enabled before the
                ' page-specific rules below narrow them. The parent's index picks the mapping
                ' kind, for example a template under the third root (index 2) opens the user
                ' mapping page.
                DeleteToolStripButton.Enabled = True
                CopyToolStripButton.Enabled = True
                SaveToolStripButton.Enabled = True
                NewToolStripButton.Enabled = True
                lblTemplateName.Text = DocKITStringConstants.template & ": " & e.Node.Text.Trim
                ' Indexes 0 to 4 match the numbers that HandleTreeNodeBeforeCollapse passes to
                ' OpenMappingEditor. Index 5, and any index without a Case, leaves only the button
                ' and label changes made above.
                Select Case e.Node.Parent.Index
                    Case 5
                    Case 0
                        ' The sample mapping template cannot be deleted, and its button panel and
                        ' save button are disabled. Any other template under this root keeps them
                        ' enabled.
                        DeleteToolStripButton.Enabled = (Not String.Equals(e.Node.Text, DocKITStringConstants.tagSampleMapping, _
                                               StringComparison.InvariantCultureIgnoreCase) And Not String.Equals(e.Node.Text, DocKITStringConstants.tagSampleMapping, StringComparison.InvariantCultureIgnoreCase))
                        ButtonPanel.Enabled = (Not (String.Equals(e.Node.Text, DocKITStringConstants.tagSampleMapping, StringComparison.InvariantCultureIgnoreCase)))
                        SaveToolStripButton.Enabled = (Not (String.Equals(e.Node.Text, DocKITStringConstants.tagSampleMapping, StringComparison.InvariantCultureIgnoreCase)))
                        SetWizardPage(MappingConfigPages.FoldersMapping)
                        ' The loaded settings are kept in the shared columnMappingProperties
                        ' field. For the sample mapping, default columns are ensured before the
                        ' grid is filled. The file name item is added first, then each saved
                        ' column in order.
                        columnMappingProperties = MappingSettings.GetItem(e.Node.Text.Trim)
                        If String.Equals(e.Node.Text.Trim, DocKITStringConstants.tagSampleMapping, StringComparison.InvariantCultureIgnoreCase) Then
                            EnsureDefaultColumns()
                        End If
                        AddFileNameItem()
                        For Each currentColumn In columnMappingProperties.ColumnMapping.Columns
                            AddOrUpdateMappingItem(currentColumn.Destination, currentColumn.type, currentColumn.Source, currentColumn.DefaultValue, False)
                        Next
                    Case 1
                        SetWizardPage(MappingConfigPages.DomainMapping)
                        ' The two flags differ by page: this page passes (False, True), the user
                        ' page (True, False) and the permission page (False, False).
                        permissionsMappingProperties = PermissionsMappingSettings.GetItem(e.Node.Text.Trim, False, True)
                        ' The source and destination lists are emptied and hidden until they are
                        ' loaded again. Each link is shown as the inverse of its list's
                        ' visibility. The grid is then rebuilt from the saved domain pairs.
                        SourceDomainListview.Items.Clear()
                        SourceDomainListview.Visible = False
                        lnksourceDomain.Visible = Not SourceDomainListview.Visible
                        DestinationDomainListView.Items.Clear()
                        DestinationDomainListView.Visible = False
                        lnkDestinationDomain.Visible = Not DestinationDomainListView.Visible
                        DomainSettingsDataGrid.Rows.Clear()
                        For Each currentDomain In permissionsMappingProperties.PermissionsMapping.DomainsList
                            SetColumnMapping(currentDomain.Source, currentDomain.Destination)
                        Next
                    Case 2
                        SetWizardPage(MappingConfigPages.UserMapping)
                        permissionsMappingProperties = PermissionsMappingSettings.GetItem(e.Node.Text.Trim, True, False)
                        ' As on the domain page, the lists are cleared and hidden, and the load
                        ' panels show in their place. The grid is refilled from the saved user
                        ' pairs.
                        SourceUsersListView.Items.Clear()
                        SourceUsersListView.Visible = False
                        pnlLoadSource.Visible = Not SourceUsersListView.Visible
                        DestinationUsersListView.Items.Clear()
                        DestinationUsersListView.Visible = False
                        pnlLoadDestination.Visible = Not DestinationUsersListView.Visible
                        UserSettingsDataGrid.Rows.Clear()
                        For Each currentUser In permissionsMappingProperties.PermissionsMapping.UsersList
                            SetFileMapping(currentUser.Source, currentUser.Destination)
                        Next
                    Case 3
                        SetWizardPage(MappingConfigPages.PermissionsMapping)
                        permissionsMappingProperties = PermissionsMappingSettings.GetItem(e.Node.Text.Trim, False, False)
                        ' The permission lists are reset the same way as on the other pages. The
                        ' grid is refilled from the saved permission pairs.
                        SourcePermissionListView.Items.Clear()
                        SourcePermissionListView.Visible = False
                        pnlLoadPermission.Visible = Not SourcePermissionListView.Visible
                        DestinationPermissionListView.Items.Clear()
                        DestinationPermissionListView.Visible = False
                        pnlLoadTargetPermission.Visible = Not DestinationPermissionListView.Visible
                        permissionSettingsDataGrid.Rows.Clear()
                        For Each currentPermission In permissionsMappingProperties.PermissionsMapping.PermissionsList
                            SetPropertyMapping(currentPermission.Source, currentPermission.Destination)
                        Next
                        ' The flag is True only while the check state is being set from the loaded
                        ' settings, not from a click.
                        IsCheckedProgramatically = True
                        chkMapDependents.Checked = permissionsMappingProperties.CheckDependents()
                        IsCheckedProgramatically = False
                    Case 4
                        SetWizardPage(MappingConfigPages.CharacterMapping)
                        ' A new mapper is created on each selection. Its webs list is looked up by
                        ' the node text without trimming, unlike the other cases. The data table
                        ' is reset with an empty string before the control is told loading is
                        ' done.
                        objcharactermapping = New Global.Contracts.CharacterMapper()
                        CharacterMappingControl1.EnableTreeview(True)
                        CharacterMappingControl1.EnableButton(True)
                        CharacterMappingControl1.LoadTree(objcharactermapping.GetWebsList(e.Node.Text))
                        CharacterMappingControl1.updateDatatable("")
                        CharacterMappingControl1.CharacterMappingLoaded()
                End Select
            End If
            ' Focus returns to the tree after any selection, so keyboard navigation keeps working.
            TemplateTreeView.Focus()
        Catch exp As Exception
            ' Failures are only logged as warnings. The user sees no dialog, and the page may be
            ' partly set up.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(DocKITStringConstants.processTemplateTreeView, DocKITStringConstants.tagWarning, exp.Message)
        End Try
    End Sub
#End Region

#Region "Page Layout Behaviour"

    ''' <summary>
    ''' WizardPages shows exactly one tab: each case clears the pages and adds one. An integer that
    ''' matches no MappingConfigPages value falls back to RootPage.
    ''' </summary>
    Private Sub SetWizardPage(ByVal CurrentPage As Integer)
        WizardPages.PerformLayout()
        Select Case CurrentPage
            Case MappingConfigPages.Root
                WizardPages.TabPages.Clear()
                WizardPages.TabPages.Add(RootPage)
            Case MappingConfigPages.FoldersMapping
                WizardPages.TabPages.Clear()
                WizardPages.TabPages.Add(FolderMappingPage)
            Case MappingConfigPages.DomainMapping
                WizardPages.TabPages.Clear()
                WizardPages.TabPages.Add(DomainMappingPage)
            Case MappingConfigPages.UserMapping
                WizardPages.TabPages.Clear()
                WizardPages.TabPages.Add(UserMappingPage)
            Case MappingConfigPages.PermissionsMapping
                WizardPages.TabPages.Clear()
                WizardPages.TabPages.Add(PermissionMappingPage)
            Case MappingConfigPages.CharacterMapping
                WizardPages.TabPages.Clear()
                WizardPages.TabPages.Add(CharacterMappingPage)
            Case MappingConfigPages.List
                WizardPages.TabPages.Clear()
                WizardPages.TabPages.Add(ImportList)
            Case MappingConfigPages.ReportPage
                WizardPages.TabPages.Clear()
                WizardPages.TabPages.Add(ReportSettingsPage)
            Case MappingConfigPages.Start
                WizardPages.TabPages.Clear()
                WizardPages.TabPages.Add(StartPage)
            Case Else
                WizardPages.TabPages.Clear()
                WizardPages.TabPages.Add(RootPage)
        End Select
        ' Passing False resumes layout without forcing an immediate layout pass.
        WizardPages.ResumeLayout(False)
    End Sub

#End Region

#Region "Tasks in unsaved state"
    ''' <summary>
    ''' When the save button has been clicked, each mapping kind flagged as unsaved is written
    ''' through OpenMappingEditor with its tree index (0 to 4) before the tree collapses, and its
    ''' flag is cleared. Without a save click, nothing is written and the flags stay set.
    ''' </summary>
    Private Sub HandleTreeNodeBeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        Try
            ' The non-short-circuit And evaluates both Boolean fields, which has no side effects
            ' here.
            If (isFoldersUnsaved And isSaveButtonClicked) Then
                OpenMappingEditor(TemplateName, 0, True)
                isFoldersUnsaved = False
            End If
            If (isDomainsUnsaved And isSaveButtonClicked) Then
                OpenMappingEditor(TemplateName, 1, True)
                isDomainsUnsaved = False
            End If
            If (isUsersUnsaved And isSaveButtonClicked) Then
                OpenMappingEditor(TemplateName, 2, True)
                isUsersUnsaved = False
            End If
            If (isPermissionsUnsaved And isSaveButtonClicked) Then
                OpenMappingEditor(TemplateName, 3, True)
                isPermissionsUnsaved = False
            End If
            ' Character mapping state comes from the control rather than a form field. It is reset
            ' to False through the control after writing, so the same edits are not written on the
            ' next collapse.
            isCharacterMappingSaved = CharacterMappingControl1.getCharacterMappingSaved()
            If (isCharacterMappingSaved And isSaveButtonClicked) Then
                OpenMappingEditor(TemplateName, 4, True)
                CharacterMappingControl1.setCharacterMappingSaved(False)
            End If
        Catch exp As Exception
            ' Errors are logged, and e.Cancel is left unchanged, so the collapse still goes ahead.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(DocKITStringConstants.tagError, DocKITStringConstants.processTemplateTreeView, exp.Message)
        End Try
    End Sub
#End Region

End Class
End Namespace
