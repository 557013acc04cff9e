Imports Contracts
Imports ListingNamespace
Imports Pelvera.Windows.Management
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports ActivityDialogs

Namespace MappingWizard
Partial Public Class MappingWizardForm
    Inherits System.Windows.Forms.Form
    Implements IDesignerSupport, IDesignerLayout, IDesignerBinding, IMappingCommands


#Region "Login Profiles"
    Private Sub BuildCheckedSourceList()
        Dim sb As New System.Text.StringBuilder
        If isSourceDomainEnabled Then
            For Each itm As ListViewItem In SourceDomainListview.CheckedItems
                ' Each checked item is written as its text followed by the separator resource, so
                ' the last entry also ends with a separator.
                sb.AppendFormat(TaskWizard.ResourceStrings.DomainListItemFormat, itm.Text, TaskWizard.ResourceStrings.DomainSeparator)
            Next
            ' Trim runs before TrimEnd so that trailing whitespace is gone and a final comma can
            ' be dropped. While source domains are disabled the text box keeps whatever it held.
            Me.txtSourceDomain.Text = sb.ToString.Trim.TrimEnd(","c)
        End If
    End Sub

    ''' <summary>
    ''' The first column of each row holds a comma-separated domain list. Entries and the argument
    ''' are trimmed and compared without regard to case, so " BETA" matches a row of "alpha, beta".
    ''' An empty table returns False.
    ''' </summary>
    Private Function IsDomainListed(ByVal domain As String) As Boolean

        Dim lstDomains As New List(Of String)
        For Each row As DataRow In profileDomainTable.Rows
            Dim strRows As String = row(0).ToString
            Dim domains() As String = strRows.Split(","c)
            lstDomains.AddRange(domains)
        Next

        For Each item As String In lstDomains
            If String.Equals(item.Trim, domain.Trim, StringComparison.InvariantCultureIgnoreCase) Then
                Return True
            End If
        Next

        Return False
    End Function

    Private Sub OnItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs)

        BuildCheckedSourceList()
    End Sub
    Private Sub OnItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)

        ' Selecting a row flips its check state, so clicking the label acts like clicking the
        ' checkbox. Deselecting leaves the check as it is.
        If e.IsSelected Then
            If e.Item.Checked Then
                e.Item.Checked = False
            Else
                e.Item.Checked = True
            End If
        End If
        BuildCheckedSourceList()
    End Sub
    Private Sub OnHelpLinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        LoadDomainList()
    End Sub
    Private Sub LoadProfiles()
        Try
            processStatusUpdater.MarqueeStyle = True
            processStatusUpdater.OnProcessStatusUpdate(TaskWizard.ResourceStrings.LoadingProfilesStatus, 0)
            ' Repainting of the profile list is suspended while it is cleared and refilled. The
            ' Finally block unlocks with IntPtr.Zero even on failure, because the Win32 lock
            ' allows only one locked window at a time.
            UI.UIManagement.LockWindowUpdate(ProfileList.Handle)
            ProfileList.Items.Clear()


            ProfileList.Items.AddRange(AccountValidator.GetProfiles(False))

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.ProfilesLogSource, TaskWizard.ResourceStrings.LoadProfilesErrorMessage, ex.Message)

        Finally
            UI.UIManagement.LockWindowUpdate(IntPtr.Zero)
            ProfileList.Refresh()
            ' Progress is reported as complete even after an error, so the status indicator never
            ' stays at 0.
            processStatusUpdater.OnProcessStatusUpdate(TaskWizard.ResourceStrings.LoadingProfilesStatus, 100)
        End Try

    End Sub

    Private Sub OnAddProfileClicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim lp As New UserNameDialog
        If lp.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim result As Boolean = True

            Try
                ' Only the name is added to the list here. If the add throws, the list is rebuilt
                ' through a status-updater task.
                Me.ProfileList.Items.Add(lp.UserName)
            Catch ex As Exception
                MessageBox.Show(TaskWizard.ResourceStrings.AddProfileErrorMessage + ex.Message, TaskWizard.ResourceStrings.AddProfileCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                result = False
            End Try

            Me.Refresh()

            If Not result Then processStatusUpdater.StartProcess(Me, TaskWizard.ResourceStrings.LoadProfilesTask, Nothing)

            UpdateRemoveButtonState()
        End If
    End Sub

    Private Sub OnRemoveProfileClicked(ByVal sender As Object, ByVal e As EventArgs)


        If ProfileList.SelectedItems.Count > 0 Then
            Dim dr As DialogResult = MessageBox.Show(TaskWizard.ResourceStrings.ConfirmRemoveProfilesMessage, TaskWizard.ResourceStrings.RemoveProfilesCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If dr = Windows.Forms.DialogResult.Yes Then
                ' The deletion runs as a status-updater task, not directly in this handler.
                processStatusUpdater.StartProcess(Me, TaskWizard.ResourceStrings.RemoveProfilesTask, Nothing)
                UpdateRemoveButtonState()
            End If
        Else
            MessageBox.Show(TaskWizard.ResourceStrings.SelectProfileToRemoveMessage, TaskWizard.ResourceStrings.RemoveProfilesCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

    End Sub
    Private Function DeleteSelectedProfiles() As Boolean
        Dim result As Boolean = True

        Dim arrProfiles() As String = Nothing

        Try
            Dim i As Integer = 0

            Dim _count As Integer = ProfileList.SelectedItems.Count

            processStatusUpdater.OnProcessStatusUpdate(TaskWizard.ResourceStrings.DeletingProfilesStatus, 0)

            ' The selection is copied into an array first, because removing items from the list
            ' changes SelectedItems during the loop. With no selection the array is empty and
            ' nothing is deleted.
            ReDim arrProfiles(_count - 1)
            ProfileList.SelectedItems.CopyTo(arrProfiles, 0)

            For Each str As String In arrProfiles

                Try
                    StoredCredential.Delete(str, StoredCredentialType.Generic)
                    ' The list entry is removed only after its stored credential is deleted, so a
                    ' failed delete leaves the name visible.
                    ProfileList.Items.Remove(str)
                    i += 1
                    ' For example, after the 1st of 4 deletions this reports 25.
                    processStatusUpdater.OnProcessStatusUpdate(TaskWizard.ResourceStrings.DeletingProfilesStatus, CInt(i / _count * 100))
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.ProfilesLogSource, TaskWizard.ResourceStrings.DeleteProfileErrorMessage, ex.Message)
                    result = False
                End Try

            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.ProfilesLogSource, TaskWizard.ResourceStrings.DeleteProfilesErrorMessage, ex.Message)
            result = False
        Finally
            processStatusUpdater.OnProcessStatusUpdate(TaskWizard.ResourceStrings.DeletingProfilesStatus, 100)
            ' After any failure the list is reloaded from stored profiles, so it matches what was
            ' actually deleted.
            If Not result Then LoadProfiles()
            arrProfiles = Nothing
        End Try

        Return result
    End Function
    Private Sub ClearProfiles()
        Try

            ProfileList.Items.Clear()

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.ProfilesLogSource, TaskWizard.ResourceStrings.ClearProfilesErrorMessage, ex.Message)
        End Try

    End Sub
    Private Sub UpdateRemoveButtonState()
        RemoveButton.Enabled = ProfileList.Items.Count > 0
    End Sub
#End Region

#Region " Import Options "

    Private Sub ApplyColumnSettings(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' While settings are being loaded, filling the text boxes must not rewrite the column
        ' lists.
        If Not isLoadingSettings Then
            ' Each list is rebuilt from the text lines, skipping empty lines and duplicates.
            ' Columns and file properties compare without regard to case, while metadata columns
            ' use the case-sensitive default. ApplyColumnChanges runs only after all three lists
            ' are rebuilt.
            importSettings.ColumnManager.Columns.Clear()
            For Each col As String In RtxtSharePointColumns.Lines
                If Not String.IsNullOrEmpty(col) And _
                    Not importSettings.ColumnManager.Columns.Contains(col, StringComparer.InvariantCultureIgnoreCase) Then
                    importSettings.ColumnManager.Columns.Add(col)
                End If
            Next
            importSettings.ColumnManager.MetadataColumns.Clear()
            For Each col As String In RtxtMetadataColumns.Lines
                If Not String.IsNullOrEmpty(col) And _
                   Not importSettings.ColumnManager.MetadataColumns.Contains(col) Then
                    importSettings.ColumnManager.MetadataColumns.Add(col)
                End If
            Next
            importSettings.ColumnManager.FilePropertyColumns.Clear()
            For Each col As String In RtxtCustomProperties.Lines
                If Not importSettings.ColumnManager.FilePropertyColumns.Contains(col, StringComparer.InvariantCultureIgnoreCase) _
                   And Not String.IsNullOrEmpty(col) Then
                    importSettings.ColumnManager.FilePropertyColumns.Add(col)
                End If
            Next
            importSettings.ApplyColumnChanges()

        End If


    End Sub

    Private Sub RedrawTemplateNodeIfMissingImage(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        ' A node whose image index lies past the end of the image list is repainted within its
        ' bounds. This happens only when checkboxes are off.
        If Not TemplateTreeView.CheckBoxes AndAlso TemplateImageList IsNot Nothing AndAlso e.Node.ImageIndex >= TemplateImageList.Images.Count Then
            TemplateTreeView.Invalidate(e.Node.Bounds)
        End If
    End Sub

    Private Sub MarkChangedOnEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The flags are set only after loading has finished, so the initial population does not
        ' mark the form as changed.
        If isLoaded Then
            importOptionsChanged = True
            isDirty = True
            isLoaded = True
        End If
    End Sub

    ''' <summary>
    ''' Receives listing results and adds each one to the list view. In root mode, lists go to group
    ''' 0, documents to group 1 and anything else to group 2, so the view needs at least three
    ''' groups. Otherwise each file name goes to group 0.
    ''' </summary>
    Public Class ListLoadRequest
        Implements ListingCollectorBase

        Public Delegate Function AddItemDelegate(ByVal item As ListViewItem) As ListViewItem

        Private ddStreUrl As String
        Private ddSType As Definitions.DefinitionType
        Private ddAllInsUI As MappingWizardForm
        Private ddSFa As Pelvera.SharePoint.Remoting.SPVersionFamily
        Private ddListView As ListView
        Private ddRoot As Boolean = False
        Private _count As Integer = 0
        Public Sub New(ByVal ddStreUrl As String, ByVal ddFa As Pelvera.SharePoint.Remoting.SPVersionFamily, ByVal ddSType As Definitions.DefinitionType, ByVal _ddInsUI As MappingWizardForm, ByVal ddListView As ListView, ByVal ddRoot As Boolean)
            Me.ddStreUrl = ddStreUrl
            Me.ddSFa = ddFa
            Me.ddSType = ddSType
            Me.ddAllInsUI = _ddInsUI
            Me.ddRoot = ddRoot
            Me.ddListView = ddListView
        End Sub

        Public Sub OnCollect(ByVal result As CollectResult) Implements ListingCollectorBase.OnCollect

            Dim i As Integer = 1

            ' The first result switches the status bar from marquee to percentage display.
            ddAllInsUI.processStatusUpdater.MarqueeStyle = False


            If Not result Is Nothing Then


                Try
                    Dim miItm As ListViewItem

                    If ddRoot Then

                        Dim ddItemR As ListingItem = DirectCast(result, ListingItem)

                        If ddItemR.ItemType = ListingItem.MemberType.List Then

                            Dim ddListName As String = ddItemR.Title

                            ' Only the text after the first separator is kept. If the separator is
                            ' absent, IndexOf returns -1 and Substring(0) keeps the whole title.
                            If ddListName.StartsWith(TaskWizard.ResourceStrings.ListNamePrefix) Then
                                ddListName = ddListName.Substring(ddListName.IndexOf(TaskWizard.ResourceStrings.ListNameSeparator) + 1)
                            End If

                            miItm = DirectCast(ddListView.Invoke(New Func(Of ListViewItem)(Function() ddListView.Items.Add(ddItemR.Id.ToString, ddListName, 3))), ListViewItem)
                            ddListView.Invoke(New AddItemDelegate(AddressOf ddListView.Groups(0).Items.Add), miItm)
                        ElseIf ddItemR.ItemType = ListingItem.MemberType.Document Then

                            Dim miPagesLib As ListViewItem = DirectCast(ddListView.Invoke(New Func(Of ListViewItem)(Function() ddListView.Items.Add(ddItemR.Id.ToString, ddItemR.Title, 3))), ListViewItem)
                            ddListView.Invoke(New AddItemDelegate(AddressOf ddListView.Groups(1).Items.Add), miPagesLib)

                        Else
                            Dim miDocumentLibrary As ListViewItem = DirectCast(ddListView.Invoke(New Func(Of ListViewItem)(Function() ddListView.Items.Add(ddItemR.Id.ToString, ddItemR.Title, 3))), ListViewItem)
                            ddListView.Invoke(New AddItemDelegate(AddressOf ddListView.Groups(2).Items.Add), miDocumentLibrary)
                        End If

                    Else

                        Dim ddAte As FileListingItem = DirectCast(result, FileListingItem)

                        miItm = DirectCast(ddListView.Invoke(New Func(Of ListViewItem)(Function() ddListView.Items.Add(ddAte.FileName, ddAte.FileName, 0))), ListViewItem)

                        ddListView.Invoke(New AddItemDelegate(AddressOf ddListView.Groups(0).Items.Add), miItm)

                    End If

                    ddAllInsUI.processStatusUpdater.OnProcessStatusUpdate(TaskWizard.ResourceStrings.LoadingListsStatus, CInt(Math.Min(100, _count / i * 100)))

                Catch ex As Exception

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.ErrorTitle, TaskWizard.ResourceStrings.LoadListsErrorMessage, ex.Message)
                Finally
                    ' The count advances in Finally, so results that failed to add are counted
                    ' too.
                    _count += 1
                End Try
            End If
        End Sub

        Public ReadOnly Property Name() As String Implements ListingCollectorBase.Name
            Get
                Return String.Empty
            End Get

        End Property
        Public ReadOnly Property Type() As Definitions.DefinitionType Implements ListingCollectorBase.Type
            Get
                Return Me.ddSType
            End Get

        End Property

        Public ReadOnly Property Family() As Pelvera.SharePoint.Remoting.SPVersionFamily Implements ListingCollectorBase.Family
            Get
                Return ddSFa
            End Get
        End Property



        Public ReadOnly Property Url() As String Implements ListingCollectorBase.Url
            Get
                Return ddStreUrl
            End Get
        End Property

    End Class
    Private Sub ImportCustomProperties(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim lstExistingPro As New List(Of String)
        For Each col As String In RtxtCustomProperties.Lines
            lstExistingPro.Add(col)
        Next

        Dim oTeamMarketing As New ColumnSelectionDialog

        If oTeamMarketing.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            For Each col As String In oTeamMarketing.ColumnsList.Keys
                ' Names already present are compared case-sensitively against the existing lines.
                ' Each new name is appended followed by the newline resource.
                If Not lstExistingPro.Contains(col) Then
                    RtxtCustomProperties.AppendText(col & TaskWizard.ResourceStrings.NewLineText)
                End If
            Next
        End If

    End Sub

    'MANUAL MAPPINGS
    Private Sub EditPrimaryGrid(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The primary grid sets mappingChanged, while the secondary grid sets
        ' importOptionsChanged. Both only change flags when the dialog returns OK and reports
        ' edits.
        Dim objMappingColumns As GridEditorDialog = New GridEditorDialog(primaryMappings, True)
        Dim dr As DialogResult = objMappingColumns.ShowDialog(Me)

        If dr = Windows.Forms.DialogResult.OK Then
            If objMappingColumns.IsGridDirty Then
                mappingChanged = True
                isDirty = True
            End If
        End If

    End Sub

    Private Sub EditSecondaryGrid(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objMappingColumns As New GridEditorDialog(secondaryMappings, False)
        Dim dr As DialogResult = objMappingColumns.ShowDialog(Me)
        If dr = Windows.Forms.DialogResult.OK Then
            If objMappingColumns.IsGridDirty Then
                importOptionsChanged = True
                isDirty = True
            End If
        End If
    End Sub


#End Region

End Class
End Namespace
