' Shows the stored username/password credential profiles in a list box and lets the user add or
' remove them. Loading and deleting are started by calling PerformTask on the progress reporter
' with a task name. Its RunTask event then dispatches on that name to LoadProfiles or
' DeleteProfiles, which report percentages back through ChangeText. Profiles load when the form is
' first shown and are cleared when it closes. A failed add or delete reloads the list from the
' store so it matches what still exists.
#Region " Imports directives "
Imports ExportWizard
Imports Pelvera.Windows.Management
#End Region

Namespace MetadataViewer

Public Class ProfileManagerForm

    ''' <summary>
    ''' Declared WithEvents so that its RunTask event reaches processStatusUpdater_RunTask, which is
    ''' where all load and remove work is carried out.
    ''' </summary>
    Private WithEvents processStatusUpdater As New WizardViews.ProgressReporter(False)

#Region " Construction "

    Public Sub New()
        ' Initialize form
        InitializeComponent()
    End Sub

#End Region

#Region " Overridden methods "

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        Try
            ' Repaints the form before loading starts, so the window is drawn while profiles load.
            Me.Refresh()
            ' The task name must match a Case in processStatusUpdater_RunTask; otherwise no
            ' profiles are loaded.
            processStatusUpdater.PerformTask(Me, Strings2.GetLoadProfilesTask(), Nothing)
            ' Do post initialize
            UpdateRemoveButton()

        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetProfileManagerFormName(), Strings2.GetOnShownLogSource(), ex.Message)
        Finally
            ' Called in Finally so the base Shown handling still runs when loading throws.
            MyBase.OnShown(e)
        End Try
    End Sub

    Protected  Overrides Sub OnClosed(e As System.EventArgs)
        Try
            ClearProfiles()
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetProfileManagerFormName(), Strings2.GetOnClosedLogSource(), ex.Message)
        Finally
            MyBase.OnClosed(e)
        End Try
    End Sub

#End Region

#Region " Private methods "

    ''' <summary>
    ''' Replaces the whole list with every entry from AppHost.CredentialStore.GetAll(False). Errors
    ''' are logged rather than raised, so the list can be left empty. The Finally block always
    ''' releases the window lock and reports 100 percent.
    ''' </summary>
    Private Sub LoadProfiles()
        Try
            processStatusUpdater.SetDisplayMarquee(True)
            processStatusUpdater.ChangeText(Strings2.GetLoadingProfilesText(), 0)

            ' Lock the control to avoid flickering.
            WizardViews.NativeMethods.LockWindowUpdate(ProfileList.Handle)

            ' Clear the items if they exist.
            ProfileList.Items.Clear()
            ' Add the collection of profiles to the list.
            ProfileList.Items.AddRange(AppHost.CredentialStore.GetAll(False))

        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetProfileManagerFormName(), Strings2.GetLogSource(), ex.Message)
        Finally
            ' Remove lock.
            WizardViews.NativeMethods.LockWindowUpdate(IntPtr.Zero)
            ProfileList.Refresh()
            processStatusUpdater.ChangeText(Strings2.GetLoadingProfilesText(), 100)
        End Try
    End Sub

    ''' <summary>
    ''' Removes each selected profile from the credential store and from the list, and returns False
    ''' if any removal failed. Progress is deletedCount out of totalCount; for example, after 3 of 4
    ''' removals it reports CInt(3 / 4 * 100) = 75.
    ''' </summary>
    Private Function DeleteProfiles() As Boolean
        Dim succeeded As Boolean = True

        Dim selectedProfiles() As String = Nothing
        Try
            Dim deletedCount, totalCount As Integer
            Dim profileName As String
            Dim deleteError As Exception
            Dim generalError As Exception
            Try
                deletedCount = 0
                totalCount = ProfileList.SelectedItems.Count
                processStatusUpdater.ChangeText(Strings2.GetDeletingProfilesText(), 0)
                ' Copies the selected names into an array first, because removing items from the
                ' list changes SelectedItems while the loop is running. RemoveButton_Click only
                ' starts this task when at least one item is selected.
                ReDim selectedProfiles(totalCount - 1)
                ProfileList.SelectedItems.CopyTo(selectedProfiles, 0)
                For Each profileName In selectedProfiles
                    Try
                        ' A failed delete is logged and marks the result as failed, but the loop
                        ' carries on with the remaining names.
                        StoredCredential.Delete(profileName, StoredCredentialType.UsernamePassword)
                        ProfileList.Items.Remove(profileName)
                        deletedCount += 1
                        processStatusUpdater.ChangeText(Strings2.GetDeletingProfilesText(), CInt(CDbl(deletedCount) / CDbl(totalCount) * 100))
                    Catch deleteError
                        Logging.LogManager.GetLogger().WriteToLog(Strings2.GetProfileManagerFormName(), Strings2.GetDeleteProfileLogSource(), deleteError.Message)
                        succeeded = False
                    End Try

                Next profileName
            Catch generalError
                Logging.LogManager.GetLogger().WriteToLog(Strings2.GetProfileManagerFormName(), Strings2.GetDeleteProfilesLogSource(), generalError.Message)
                succeeded = False
            End Try
        Finally
            processStatusUpdater.ChangeText(Strings2.GetDeletingProfilesText(), 100)

            If Not succeeded Then
                ' After any failure the list is rebuilt from the store, so names whose delete
                ' failed, or that were removed before an error, show their real state.
                LoadProfiles()
            End If

            selectedProfiles = Nothing
        End Try

        Return succeeded
    End Function

    Private Sub ClearProfiles()
        Try
            ' Remove all items in the list box.
            ProfileList.Items.Clear()

        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetProfileManagerFormName(), Strings2.GetClearProfilesLogSource(), ex.Message)
        End Try
    End Sub

    Private Sub UpdateRemoveButton()
        ' Disable the Remove button if the list of profiles is empty.
        RemoveButton.Enabled = ProfileList.Items.Count > 0

    End Sub

#End Region

#Region " Evenements "

    ''' <summary>
    ''' Adds the name returned by the dialog directly to the list. If adding it throws, the error is
    ''' shown and the full load task runs so the list matches the store again.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As Object, _
        ByVal e As EventArgs) Handles AddButton.Click

        ' Creates an instance of the add profile dialog.
        Using profileDialog As New RunAsPasswordDialog()
        ' Open the Add Profile form.
        If profileDialog.ShowDialog(Me) = DialogResult.OK Then
            Dim added As Boolean = True
            Try
                ' Add the profile to the list.
                ProfileList.Items.Add(profileDialog.UserName)

            Catch ex As Exception
                MessageBox.Show(Strings2.GetAddProfileErrorText() & ex.Message, Strings2.GetAddProfileCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                added = False
            End Try
            Me.Refresh()
            If Not added Then
                processStatusUpdater.PerformTask(Me, Strings2.GetLoadProfilesTask(), Nothing)
            End If
            ' Enable or disable the remove profiles button based on the number
            ' of items in the list.
            UpdateRemoveButton()

        End If
        End Using

    End Sub

    ''' <summary>
    ''' Does nothing until the user answers Yes to the confirmation. With nothing selected, the user
    ''' is asked to select a profile first.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveButton.Click
        ' Check if some items are selected.
        If ProfileList.SelectedItems.Count > 0 Then
            ' Displays the comfirmation message box.
            Dim answer As DialogResult = MessageBox.Show(Strings2.GetRemoveConfirmText(), Strings2.GetRemoveProfilesCaption(), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' Deletes the Profile.
            If answer = DialogResult.Yes Then
                processStatusUpdater.PerformTask(Me, Strings2.GetRemoveProfilesTask(), Nothing)
                ' Enable or disable remove profile button based on the number
                ' of items in the list.
                UpdateRemoveButton()
            End If
        Else
            MessageBox.Show(Strings2.GetSelectProfileText(), Strings2.GetRemoveProfilesCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' Receives the task name passed to PerformTask and compares it against the Strings2 task
    ''' names; a name that matches no Case does nothing.
    ''' </summary>
    Private Sub processStatusUpdater_RunTask(ByVal sender As Object, ByVal e As WizardViews.StatusEventArgs) Handles processStatusUpdater.RunTask

        Dim task As String = e.GetTaskName()
        Select Case task

            Case Strings2.GetLoadProfilesTask()
                ' Show the marquee progress bar.
                processStatusUpdater.SetDisplayMarquee(True)

                ' Load the profiles.
                LoadProfiles()
                processStatusUpdater.ChangeText(Strings2.GetLoadingProfilesText(), 100)

            Case Strings2.GetRemoveProfilesTask()
                ' The Boolean result is ignored here; DeleteProfiles already reloads the list
                ' itself when a delete fails.
                DeleteProfiles()
        End Select
    End Sub

#End Region

End Class
End Namespace
