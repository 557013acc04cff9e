Imports Pelvera.Windows.Management


Namespace ItemImport
''' <summary>
''' Dialog listing the SharePoint logon profile names from the Windows credential store, with add
''' and remove. Loading and removal are started by key through processStatusUpdater and carried out
''' in UpdateStatusOrRefresh.
''' </summary>
Public Class ProfileManagerForm

    ''' <summary>
    ''' ProcessStatusUpdater component
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusReporter(False)

    ''' <summary>
    ''' Raised when the form is shown
    ''' </summary>
    ''' <param name="e">Standard event data</param>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        ' MyBase.OnShown sits in Finally so Shown handlers still run when loading the list fails.
        Try

            'Handling form shown event
            Me.Refresh()
            ' Refresh first so the dialog is painted before loading starts. The key must match a
            ' Case in UpdateStatusOrRefresh, otherwise nothing is loaded.
            processStatusUpdater.AskForStatus(Me, LoadProfilesKey, Nothing)

            'Updating UI status
            ChangeUIStatusByButtonStates()
        Catch ex As Exception

            'Error handling
            Logging.ErrorLogger.Instance.WriteToLog(FormNameText, OnShownExceptionCaption, ex.Message)

        Finally

            'Bypassing the call
            MyBase.OnShown(e)

        End Try
    End Sub

    ''' <summary>
    ''' Raised when the form is closed
    ''' </summary>
    ''' <param name="e">Standard event data</param>
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        ' Base OnClosed runs in Finally even if clearing the list throws.
        Try

            'Handling form closed event
            CleanupUI()

        Catch ex As Exception

            'Error handling
            Logging.ErrorLogger.Instance.WriteToLog(FormNameText, OnClosedExceptionCaption, ex.Message)

        Finally

            'Bypassing the call
            MyBase.OnClosed(e)

        End Try
    End Sub

    ''' <summary>
    ''' Loads all profile names from windows credential store
    ''' </summary>
    Private Sub LoadProfileNames()
        ' Any error is logged and the list is left with whatever was added. The Finally block
        ' still unlocks the window and reports 100%.
        Try

            ' Setting the status here
            processStatusUpdater.UpdateStatus(True)
            processStatusUpdater.UpdateSubStatus(PreparingSubStatusText, 0)

            'Locking the window update
            NativeWindowMethods.LockWindowUpdate(ProfileList.Handle)

            ' Clearing the item collection
            ProfileList.Items.Clear()

            'Adding logon profile credentials to list
            ProfileList.Items.AddRange(ConfigHelpers.CredentialStore.GetStoredProfileNames(False))

        Catch ex As Exception

            'Error handling
            Logging.ErrorLogger.Instance.WriteToLog(FormNameText, LoadProfilesExceptionCaption, ex.Message)

        Finally

            'Unlocking the window update
            NativeWindowMethods.LockWindowUpdate(IntPtr.Zero)

            ' The lock is released with IntPtr.Zero in Finally, so a failed load never leaves the
            ' list frozen and unpainted.
            ProfileList.Refresh()
            processStatusUpdater.UpdateSubStatus(PreparingSubStatusText, 100)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes logon profile credentials
    ''' </summary>
    ''' <returns>True if no exception found.</returns>
    Private Function DeletePasswordProfiles() As Boolean

        'Variable to store return value
        Dim retVal As Boolean = True

        ' Declared outside the Try so the Finally block can clear it.
        Dim itemArray As String()

        Try

            Dim counter As Integer = 0
            ' Taken before any removal, because each removal shrinks SelectedItems. It stays the
            ' denominator for the progress value.
            Dim itemCount As Integer = ProfileList.SelectedItems.Count

            ' Sharing process status
            processStatusUpdater.UpdateSubStatus(RemovingSubStatusText, 0)

            ' The selection is copied first because removing from Items while enumerating
            ' SelectedItems would change the collection during the loop. The caller only starts
            ' this with at least one selected item, so the loop never divides by zero.
            itemArray = New String(itemCount - 1) {}
            ProfileList.SelectedItems.CopyTo(itemArray, 0)

            ' Removing all profiles
            For Each profileName As String In itemArray

                ' One failing profile does not stop the others. It stays in the list and sets
                ' retVal to False.
                Try

                    ' Delete profile now
                    StoredCredential.Delete(profileName, StoredCredentialType.DomainPassword)

                    ' Removing item value
                    ProfileList.Items.Remove(profileName)

                    ' Counts only successful removals. For example, 2 done of 3 selected gives
                    ' 66.67, which CInt rounds to 67.
                    counter += 1

                    'Updating status
                    processStatusUpdater.UpdateSubStatus(RemovingSubStatusText, CInt(((counter / itemCount) * 100)))

                Catch ex As Exception

                    'Error handling
                    Logging.ErrorLogger.Instance.WriteToLog(FormNameText, RemoveProfileExceptionCaption, ex.Message)
                    ' A False result makes the Finally block reload the whole list from the store,
                    ' so the list again matches what is stored.
                    retVal = False

                End Try
            Next

        Catch ex As Exception

            'Error handling
            Logging.ErrorLogger.Instance.WriteToLog(FormNameText, RemoveProfilesExceptionCaption, ex.Message)
            retVal = False

        Finally

            ' Updating final sub status
            processStatusUpdater.UpdateSubStatus(RemovingSubStatusText, 100)

            'Checking return value
            If retVal = False Then

                'Loading profile names
                LoadProfileNames()

            End If

            itemArray = Nothing

        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Clears the UI elements
    ''' </summary>
    Private Sub CleanupUI()
        ' Errors are only logged, so closing still completes.
        Try

            'Clearing UI items
            ProfileList.Items.Clear()

        Catch ex As Exception

            'Error handling
            Logging.ErrorLogger.Instance.WriteToLog(FormNameText, CleanupUIExceptionCaption, ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Changes the UI status by button state
    ''' </summary>
    Private Sub ChangeUIStatusByButtonStates()

        ' The following status are the base status,
        ' 1. If there are no items, then disabling the remove button.

        'Checking whether the list contains items
        RemoveButton.Enabled = ProfileList.Items.Count > 0

    End Sub

    ''' <summary>
    ''' Handles add button click
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Using addProfileForm As New AddProfileDialog()

        ' Opening add profile dialog
        If (addProfileForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then

            ' This stays True on success, and then the name is only added to the sorted list
            ' without re-reading the store. Adding a name already listed gives a duplicate entry.
            ' A full reload runs only when the add fails.
            Dim refreshRequired As Boolean = True

            Try

                ' Simply adding to Listbox
                ProfileList.Items.Add(addProfileForm.UserName)

            Catch ex As System.Exception

                ' Showing error message
                Windows.Forms.MessageBox.Show(String.Concat(AddProfileFailedMessage, ex.Message), AddProfileFailedCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)

                'Maintaining variable
                refreshRequired = False

            End Try

            'Refresh the form
            Me.Refresh()

            'Checking refresh required status
            If refreshRequired = False Then

                ' Rebind from the profile
                processStatusUpdater.AskForStatus(Me, LoadProfilesKey, Nothing)

            End If

            ' Updating UI status based on userinput
            ChangeUIStatusByButtonStates()

        End If
        End Using
    End Sub

    ''' <summary>
    ''' Remove credential if item selected
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click

        ' Deleting profile
        If (ProfileList.SelectedItems.Count > 0) Then

            ' Getting user confirmation
            If Windows.Forms.MessageBox.Show(RemoveProfileConfirmMessage, RemoveProfilesCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' The button state is recomputed afterwards so Remove is disabled once the list is
                ' empty.
                processStatusUpdater.AskForStatus(Me, DeleteProfilesKey, Nothing)
                ' Updating UI status based on user input
                ChangeUIStatusByButtonStates()
            End If

        Else

            ' Asking user to select profile name
            Windows.Forms.MessageBox.Show(SelectProfileToRemoveMessage, RemoveProfilesCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If
    End Sub

    ''' <summary>
    ''' Handles status update and refresh calls based on key
    ''' </summary>
    ''' <param name="sender">Object calling the event</param>
    ''' <param name="e">Standard event data holding the key</param>
    Private Sub UpdateStatusOrRefresh(ByVal sender As Object, ByVal e As ActionEventArgs) Handles processStatusUpdater.UpdateStatusOrRefresh

        'Switching the key
        Select Case e.GetStatusKey()

            Case LoadProfilesKey

                ' Loading all stored profile names
                processStatusUpdater.UpdateStatus(True)
                ' LoadProfileNames reports 100% in its own Finally as well.
                LoadProfileNames()
                processStatusUpdater.UpdateSubStatus(PreparingSubStatusText, 100)

            ' The result is ignored here. DeletePasswordProfiles reloads the list itself on
            ' failure.
            Case DeleteProfilesKey

                'Invoking delete profile function
                DeletePasswordProfiles()

        End Select

    End Sub

#Region " Variables & Constants "

    ' Form name used for logging
    Private Const FormNameText As String = "ManageProfiles"

    ' Exception caption constants
    Private Const OnShownExceptionCaption As String = "OnShown Exception"
    Private Const OnClosedExceptionCaption As String = "OnClosed Exception"
    Private Const RemoveProfilesExceptionCaption As String = "RemoveProfiles"
    Private Const RemoveProfileExceptionCaption As String = "RemoveProfile"
    Private Const CleanupUIExceptionCaption As String = "CleanupUI"
    Private Const LoadProfilesExceptionCaption As String = "LoadProfiles"

    ' Manage profile status text
    Private Const PreparingSubStatusText As String = "Preparing..."
    Private Const RemovingSubStatusText As String = "Removing profiles..."

    ' Constants referring to key
    Private Const LoadProfilesKey As String = "LoadProfiles"
    ''' <summary>
    ''' Keys must stay distinct and match the Case labels in UpdateStatusOrRefresh.
    ''' </summary>
    Private Const DeleteProfilesKey As String = "DeleteProfiles"

    ' Display Message Constant
    Private Const RemoveProfileConfirmMessage As String = "This action will remove the selected profile(s). Do you want to continue ?."
    Private Const RemoveProfilesCaption As String = "Remove Profile(s)"
    Private Const SelectProfileToRemoveMessage As String = "Please select the profile to remove."
    Private Const AddProfileFailedMessage As String = "Unable to create SharePoint logon profile. Reason :"
    Private Const AddProfileFailedCaption As String = "Add profile failed."

#End Region

End Class ' End of ProfileManagerForm
End Namespace
