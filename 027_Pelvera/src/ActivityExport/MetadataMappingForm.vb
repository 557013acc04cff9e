' Drives a mapping-template editor form: selecting a node in TemplateTreeView swaps the single
' visible wizard tab page and loads that node's column, domain, user, permission or character
' mapping into its grids and controls. Longer work goes through statusUpdater.StartProcess, whose
' ProcessStart event comes back into OnProcessStart, where the process name picks what to run.
' Destination users and permission levels come from the target SharePoint site, and computer names
' come from the directory. OnTemplateNodeBeforeSelect saves edited mappings using the same 0 to 4
' kind numbers that OnTemplateNodeSelected takes from the parent node index.
Imports System.DirectoryServices
Imports Pelvera.DocKIT.Controls
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports AppEnvironmentHost
Imports SharePointClientHost
Imports SharePointConnection
Imports TaskWizard

Namespace ActivityExport

    Partial Public Class MetadataMappingForm
        Inherits Form
        Implements IDesignerHost, IDesignerState, IMappingHost, IFormComponents

        ''' <summary>
        ''' Process status Updater
        ''' </summary>
        Private WithEvents statusUpdater As ProcessStatusUpdater

        ''' <summary>
        ''' Process Running 
        ''' </summary>
        Private Sub OnProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles statusUpdater.ProcessStart
            ' Each case label is a UiText string compared at run time, so the first label equal to
            ' e.ProcessName runs, and a name matching none does nothing.
            Select Case e.ProcessName

                ' Column mapping templates root: the column lists are rebuilt, then the process is
                ' reported as 100 percent complete.
                Case UiText.LoadMappingTemplate()
                    statusUpdater.MarqueeStyle = True
                    LoadColumnLists()
                    statusUpdater.OnProcessStatusUpdate(UiText.CommonProcessCompleted(), 100)

                ' Character mappings root: the profiles are reloaded, then the process is reported
                ' as 100 percent complete.
                Case UiText.LoadMappingSettings()
                    statusUpdater.MarqueeStyle = True
                    LoadProfiles()
                    statusUpdater.OnProcessStatusUpdate(UiText.SourceMappingLoadCompleted(), 100)

                ' This process name runs only the deletion of the selected profiles; no marquee or
                ' progress update is set here.
                Case UiText.LoadMappingProperty()
                    DeleteSelectedProfiles()

                ' Nothing is loaded or appended unless a report builder could be created.
                Case UiText.SetColumn()
                    If TryCreateReportBuilder() Then
                        Me.AppendHeaderLines()
                        ' Element 0 chooses between loading every mapping file and loading from
                        ' specific nodes. ShowWizardPage(8) passes True, so only element 0 is read
                        ' there. With False, elements 1 to 5 are cast to TreeNode, so the array
                        ' then needs six entries.
                        Dim rootNode1 As Boolean = CType(e.ProcessStartInfo(0), Boolean)
                        If rootNode1 = True Then
                            LoadMappingFiles(True, Nothing, Nothing, Nothing, Nothing, Nothing)
                        Else
                            LoadMappingFiles(False, CType(e.ProcessStartInfo(1), TreeNode), CType(e.ProcessStartInfo(2), TreeNode), CType(e.ProcessStartInfo(3), TreeNode), CType(e.ProcessStartInfo(4), TreeNode), CType(e.ProcessStartInfo(5), TreeNode))
                        End If
                        ' FinishReport runs only on the path where the builder was created and the
                        ' header lines were appended.
                        FinishReport()
                    End If
                    Exit Select

                Case UiText.LoadDestinationUsers()
                    statusUpdater.MarqueeStyle = True
                    Try
                        ' The direct children of the ADSI path are walked, and the names of
                        ' entries whose schema class equals the computer schema name are kept. The
                        ' comparison is case-sensitive because ignoreCase is False. Each child is
                        ' disposed after it is checked.
                        Using rootEntry As New DirectoryEntry() With {.Path = UiText.ADSIObjectPath()}
                        For Each child As DirectoryEntry In rootEntry.Children
                        Using child
                            If String.Compare(child.SchemaClassName, UiText.ComputerSchemaName(), False) = 0 Then
                                DomainUserObjects.Add(child.Name)
                                ' A status update is raised for every matching computer, not once
                                ' at the end.
                                statusUpdater.OnProcessStatusUpdate(UiText.DomainComputerNamesLoaded(), 100)
                            End If
                        End Using
                        Next
                        End Using
                    Catch ex As ApplicationException
                        ' ApplicationException and all other exceptions are logged the same way,
                        ' with the exception message as detail.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.NoDomainUserFound(), UiText.ErrorCode(), ex.Message)
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.NoDomainUserFound(), UiText.ErrorCode(), ex.Message)
                    Finally
                        ' Finally turns the marquee off whether the enumeration succeeded or
                        ' failed.
                        statusUpdater.MarqueeStyle = False
                    End Try

                Case UiText.LoadDestinationProperty()
                    statusUpdater.MarqueeStyle = True
                    Try
                        Dim targetSourceUser As SharePointConnection2 = Nothing
                        Dim upDefinition As String = ""
                        ' Only SharePoint 2007 is special-cased, and it gets no owner form. Any
                        ' other provider type is opened as SharePoint 2010 and gets this form
                        ' through FindForm.
                        If m_ProviderType = StsProvider.SharePoint2007 Then
                            targetSourceUser = New SharePointConnection2(TargetCredentials, ClientIdentity.GetTargetSharePointurlName(), SiteURLForImport, StsProvider.SharePoint2007, Nothing)
                        Else
                            targetSourceUser = New SharePointConnection2(TargetCredentials, ClientIdentity.GetTargetSharePointurlName(), SiteURLForImport, StsProvider.SharePoint2010, Me.FindForm())
                        End If
                        ' The site data is fetched with the target user credential and an empty
                        ' definition string. Its URL and web family feed the list view loader
                        ' below.
                        Dim destUsers As SiteDataResult = targetSourceUser.GetSiteData(TrgtUserCredential, upDefinition, Nothing)
                        ' The list is cleared through Invoke so the control is touched on its own
                        ' UI thread. BeginUpdate and EndUpdate keep it from repainting during the
                        ' clear.
                        Me.Invoke(New MethodInvoker(Sub()
                                                        DestinationUsersListView.BeginUpdate()
                                                        DestinationUsersListView.Items.Clear()
                                                        DestinationUsersListView.EndUpdate()
                                                    End Sub))
                        ' This loader fills DestinationUsersListView with its last flag set to
                        ' True, whereas the permissions case passes False.
                        Dim usersLoader As New ListViewLoader(destUsers.GetUrl(), destUsers.GetWebInfo().GetFamily(), DefinitionInfo.DefinitionType.[User], Me, DestinationUsersListView, True)
                        ' The LoadUsers request is handed to the connection together with the
                        ' loader that will receive the results.
                        targetSourceUser.ProcessRequest(RequestType.LoadUsers, usersLoader, True, "")
                    Catch ex As Exception
                        ' The error dialog is shown on the UI thread, and its Failure message is
                        ' also used as the log detail.
                        Dim errorDialog As New FirstErrorDialog()
                        errorDialog.Failure = ex
                        Me.Invoke(New ResultDelegate(Of DialogResult)(AddressOf errorDialog.ShowErrorMessage))
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.UnableToProcessRequest(), UiText.UserPropertyLoadError(), errorDialog.Failure.Message)
                        ' Exit Select leaves the case, but the Finally block still turns the
                        ' marquee off.
                        Exit Select
                    Finally
                        statusUpdater.MarqueeStyle = False
                    End Try

                Case UiText.LoadDestinationPermission()
                    statusUpdater.MarqueeStyle = True
                    Try
                        Dim targetSourcePermission As SharePointConnection2 = Nothing
                        Dim upDefinition As String = ""
                        ' The provider choice mirrors the destination users case: 2007 gets no
                        ' owner form, anything else is opened as 2010 with this form.
                        If m_ProviderType = StsProvider.SharePoint2007 Then
                            targetSourcePermission = New SharePointConnection2(TargetCredentials, ClientIdentity.GetTargetSharePointurlName(), SiteURLForImport, StsProvider.SharePoint2007, Nothing)
                        Else
                            targetSourcePermission = New SharePointConnection2(TargetCredentials, ClientIdentity.GetTargetSharePointurlName(), SiteURLForImport, StsProvider.SharePoint2010, Me.FindForm())
                        End If
                        Dim destPerm As SiteDataResult = targetSourcePermission.GetSiteData(TrgtUserCredential, upDefinition, Nothing)

                        Me.Invoke(New MethodInvoker(Sub()
                                                        DestinationPermissionListView.BeginUpdate()
                                                        DestinationPermissionListView.Items.Clear()
                                                        DestinationPermissionListView.EndUpdate()
                                                    End Sub))
                        ' The permission-level loader also uses the User definition type, but with
                        ' its last flag set to False.
                        Dim obj As New ListViewLoader(destPerm.GetUrl(), destPerm.GetWebInfo().GetFamily(), DefinitionInfo.DefinitionType.[User], Me, DestinationPermissionListView, False)
                        targetSourcePermission.ProcessRequest(RequestType.LoadPermissionLevels, obj, True, "")

                    Catch ex As Exception
                        ' Failures are shown through a PermissionsLoadErrorHolder on the UI thread
                        ' and then logged with its Failure message.
                        Dim errorHolder As New PermissionsLoadErrorHolder()
                        errorHolder.Failure = ex
                        Me.Invoke(New ResultDelegate(Of DialogResult)(AddressOf errorHolder.ShowErrorMessage))
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.UnableToProcessRequest(), UiText.PermissionsLoadingError(), errorHolder.Failure.Message)
                    Finally
                        statusUpdater.MarqueeStyle = False
                    End Try
            End Select


        End Sub

        ''' <summary>
        ''' Tree view Node Select Event
        ''' </summary>
        Private Sub OnTemplateNodeSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
            Try
                ' Root nodes have no parent. Selecting one turns off delete, copy and save,
                ' because there is no single template to act on.
                If e.Node.Parent Is Nothing Then
                    'Toobar Control
                    Me.DeleteToolStripButton.Enabled = False
                    Me.CopyToolStripButton.Enabled = False
                    Me.SaveToolStripButton.Enabled = False
                    lblTemplateName.Text = UiText.SelectTemplate()
                    ' Root names are matched case-insensitively against the UiText captions.
                    If String.Equals(e.Node.Text, UiText.ColumnMappingTemplates(), StringComparison.InvariantCultureIgnoreCase) Then

                        Me.NewToolStripButton.Enabled = False
                        lblTemplateName.Text = e.Node.Text.Trim()
                        ' The settings are loaded before the process starts, because that process
                        ' calls back into OnProcessStart to rebuild the column lists.
                        ShowWizardPage(6)
                        ColumnMappingTemplate = ColumnManagerSettings.Load()
                        statusUpdater.StartProcess(Me, UiText.LoadMappingTemplate(), Nothing)

                    ElseIf String.Equals(e.Node.Text, UiText.CharacterMappings(), StringComparison.InvariantCultureIgnoreCase) Then
                        Me.NewToolStripButton.Enabled = False
                        lblTemplateName.Text = e.Node.Text.Trim()
                        ShowWizardPage(7)
                        statusUpdater.StartProcess(Me, UiText.LoadMappingSettings(), Nothing)

                    Else
                        ' Any other root shows page 8, and ShowWizardPage itself then starts the
                        ' SetColumn process.
                        ShowWizardPage(8)
                        Me.NewToolStripButton.Enabled = True
                    End If
                Else
                    Me.DeleteToolStripButton.Enabled = True
                    Me.CopyToolStripButton.Enabled = True
                    Me.SaveToolStripButton.Enabled = True
                    Me.NewToolStripButton.Enabled = True
                    lblTemplateName.Text = UiText.CurrentTemplateName() & e.Node.Text.Trim()
                    ' The parent index is the root's position in the tree, so roots must stay
                    ' ordered column, domain, user, permission, character. Parent index n shows
                    ' wizard page n + 1 and matches the kind number n used when saving.
                    Select Case e.Node.Parent.Index
                        Case 0
                            ' For the template named by DefaultNodeName, delete, copy, the button
                            ' panel and save are all disabled. Every other name enables them.
                            Me.DeleteToolStripButton.Enabled = Not String.Equals(e.Node.Text, UiText.DefaultNodeName(), StringComparison.InvariantCultureIgnoreCase) And Not String.Equals(e.Node.Text, UiText.DefaultNodeName(), StringComparison.InvariantCultureIgnoreCase)
                            Me.CopyToolStripButton.Enabled = Not String.Equals(e.Node.Text, UiText.DefaultNodeName(), StringComparison.InvariantCultureIgnoreCase)
                            Me.ButtonPanel.Enabled = Not String.Equals(e.Node.Text, UiText.DefaultNodeName(), StringComparison.InvariantCultureIgnoreCase)
                            Me.SaveToolStripButton.Enabled = Not String.Equals(e.Node.Text, UiText.DefaultNodeName(), StringComparison.InvariantCultureIgnoreCase)
                            ShowWizardPage(1)
                            ' Defaults are loaded first, and each saved column is then passed to
                            ' UpdateMappingItem, so saved entries are applied after the defaults.
                            ColumnMappingSettings = MappingSettings.Load(e.Node.Text.Trim())
                            LoadDefaultMappings()
                            For Each mc As MappingColumns In ColumnMappingSettings.ColumnMapping.Columns
                                UpdateMappingItem(mc.Destination, mc.Type, mc.Source, mc.DefaultValue, False)
                            Next
                        Case 1
                            ShowWizardPage(2)
                            ' The two Load flags differ per kind: (False, True) for domains,
                            ' (True, False) for users and (False, False) for permissions.
                            CurrentPermissionsMapping = PermissionsMappingSettings.Load(e.Node.Text.Trim(), False, True)  '--domain true
                            ' Both domain lists are emptied and hidden behind their link labels,
                            ' so they must be loaded again for each template. The grid is rebuilt
                            ' only from the saved pairs.
                            SourceDomainListview.Items.Clear()
                            Me.SourceDomainListview.Visible = False
                            lnksourceDomain.Visible = Not Me.SourceDomainListview.Visible
                            DestinationDomainListView.Items.Clear()
                            Me.DestinationDomainListView.Visible = False
                            lnkDestinationDomain.Visible = Not Me.DestinationDomainListView.Visible
                            DomainMappingDGV.Rows.Clear()
                            For Each md As MappingDomains In CurrentPermissionsMapping.PermissionsMapping.DomainsList
                                UpsertDomainRow(md.Source, md.Destination)
                            Next
                        Case 2
                            ShowWizardPage(3)
                            CurrentPermissionsMapping = PermissionsMappingSettings.Load(e.Node.Text.Trim(), True, False)  'User true
                            ' As with domains, both user lists are emptied and hidden behind their
                            ' load panels, and the grid is refilled from the saved user pairs.
                            SourceUsersListView.Items.Clear()
                            Me.SourceUsersListView.Visible = False
                            pnlLoadSource.Visible = Not Me.SourceUsersListView.Visible
                            DestinationUsersListView.Items.Clear()
                            Me.DestinationUsersListView.Visible = False
                            pnlLoadDestination.Visible = Not Me.DestinationUsersListView.Visible
                            UserMappingDGV.Rows.Clear()
                            For Each mu As MappingUsers In CurrentPermissionsMapping.PermissionsMapping.UsersList
                                UpsertUserRow(mu.Source, mu.Destination)
                            Next
                        Case 3
                            ShowWizardPage(4)
                            CurrentPermissionsMapping = PermissionsMappingSettings.Load(e.Node.Text.Trim(), False, False)
                            ' Both permission lists are emptied and hidden behind their load
                            ' panels, and the grid is refilled from the saved permission pairs.
                            SourcePermissionListView.Items.Clear()
                            Me.SourcePermissionListView.Visible = False
                            pnlLoadPermission.Visible = Not Me.SourcePermissionListView.Visible
                            DestinationPermissionListView.Items.Clear()
                            Me.DestinationPermissionListView.Visible = False
                            pnlLoadTargetPermission.Visible = Not Me.DestinationPermissionListView.Visible
                            PermissionMappingDGV.Rows.Clear()
                            For Each mp As MappingPermissions In CurrentPermissionsMapping.PermissionsMapping.PermissionsList
                                UpsertPermissionRow(mp.Source, mp.Destination)
                            Next
                            ' IsLoading is True only while the checkbox is set from the loaded
                            ' settings, which marks that change as programmatic.
                            IsLoading = True
                            chkMapDependents.Checked = CurrentPermissionsMapping.IsMapDependents()
                            IsLoading = False
                        Case 4
                            ShowWizardPage(5)
                            ' A new converter is created on each selection. The tree is built from
                            ' the untrimmed node text, whereas the other cases trim it.
                            ChMpExpUsrCrdntlObj = New CharacterConverter()
                            CharacterMappingControl1.EnableUnicode(True)
                            CharacterMappingControl1.ShowUnicodeList(True)
                            CharacterMappingControl1.CreateTree(ChMpExpUsrCrdntlObj.getaddCharacterMapping(e.Node.Text))
                            CharacterMappingControl1.GetCharacterMappingData("")
                            CharacterMappingControl1.SetExportEnabledBasedonTreeView()
                    End Select
                End If
                ' Focus is returned to the tree after the page switch, so keyboard navigation
                ' continues there.
                TemplateTreeView.Focus()
            Catch ex As Exception
                ' Any failure while loading a node is logged and not rethrown, so the form stays
                ' usable.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.FailedToProcessUserRequest(), UiText.ErrorMsgTitle(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Show wizard Page
        ''' </summary>
        Private Sub ShowWizardPage(ByVal Stepnumber As Integer)
            ' Every case clears the tabs and adds one page, so exactly one page is shown. Numbers
            ' outside 0 to 8 fall back to MigratePage, like 0.
            WizardPages.PerformLayout()
            Select Case Stepnumber
                Case 0
                    WizardPages.TabPages.Clear()
                    WizardPages.TabPages.Add(MigratePage)
                Case 1
                    WizardPages.TabPages.Clear()
                    WizardPages.TabPages.Add(MappingPage)
                Case 2
                    WizardPages.TabPages.Clear()
                    WizardPages.TabPages.Add(DomainMappingPage)
                Case 3
                    WizardPages.TabPages.Clear()
                    WizardPages.TabPages.Add(UserMappingPage)
                Case 4
                    WizardPages.TabPages.Clear()
                    WizardPages.TabPages.Add(PermissionMappingPage)
                Case 5
                    WizardPages.TabPages.Clear()
                    WizardPages.TabPages.Add(CharacterMappingPage)
                Case 6
                    WizardPages.TabPages.Clear()
                    WizardPages.TabPages.Add(ColumnMappingPage)
                Case 7
                    WizardPages.TabPages.Clear()
                    WizardPages.TabPages.Add(MappingToolPage)
                Case 8
                    WizardPages.TabPages.Clear()
                    WizardPages.TabPages.Add(UpgradePage)
                    ' Element 0 is True, so the SetColumn process loads every mapping file and
                    ' never reads the TreeNode slots.
                    statusUpdater.StartProcess(Me, UiText.SetColumn(), New Object() {True, Nothing, Nothing, Nothing, Nothing})
                Case Else
                    WizardPages.TabPages.Clear()
                    WizardPages.TabPages.Add(MigratePage)
            End Select
            WizardPages.ResumeLayout(False)


        End Sub

        ''' <summary>
        ''' Tree View Node Select Restrict Edit changes to another node
        ''' </summary>
        Private Sub OnTemplateNodeBeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
            Try
                ' Each edited kind is saved only when IsTemplateSame is True, and its flag is
                ' cleared after saving. If IsTemplateSame is False, the flag stays set. The kind
                ' numbers 0 to 4 match the parent indexes in OnTemplateNodeSelected.
                If ColumnMappingEdited And IsTemplateSame Then
                    SaveNodeMappings(TemplateName, 0, True)
                    ColumnMappingEdited = False
                End If
                If domainEdited And IsTemplateSame Then
                    SaveNodeMappings(TemplateName, 1, True)
                    domainEdited = False
                End If
                If usersEdited And IsTemplateSame Then
                    SaveNodeMappings(TemplateName, 2, True)
                    usersEdited = False
                End If
                If permissionEdited And IsTemplateSame Then
                    SaveNodeMappings(TemplateName, 3, True)
                    permissionEdited = False
                End If
                ' The character-mapping edit state is read from the control rather than kept in a
                ' field, and it is reset on the control after saving.
                chMapEdited = CharacterMappingControl1.GetEdited()
                If chMapEdited And IsTemplateSame Then
                    SaveNodeMappings(TemplateName, 4, True)
                    CharacterMappingControl1.SetEdited(False)
                End If
            Catch ex As Exception
                ' Save failures are only logged, and e.Cancel is never set, so the selection
                ' change still goes ahead.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.FailedToProcessUserRequest(), UiText.ErrorPermissionMapTitle(), ex.Message)
            End Try
        End Sub
    End Class
End Namespace
