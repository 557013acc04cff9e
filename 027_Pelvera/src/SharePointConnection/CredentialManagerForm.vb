' Manages the user's stored generic credentials, shown as a list of user names in ProfileList.
' Loading and deleting both begin with processStatusUpdater.StartProcess and a process name, and
' ProcessStartEventHandler matches that name against the constants to run ShowControlPanel or
' DeleteProfiles. Both report progress from 0 to 100 through the same updater. Adding goes through
' RunAsDialog and appends the entered name directly. A failed add or delete falls back to a full
' reload from ProfileHelper, and after each action SetUIControlsState enables Remove only while
' the list has entries.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Management

Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace SharePointConnection
Public Class CredentialManagerForm

    ''' <summary>
    ''' The process names are the keys that ProcessStartEventHandler switches on, so each must match
    ''' its Case exactly.
    ''' </summary>
    Private Const ShowControlPanelProcess As String = "ShowControlPanel"
    Private Const ShowControlPanelStatus As String = "Loading profiles..."
    Private Const DeleteProfileProcess As String = "DeleteProfile"
    Private Const DeleteProfileStatus As String = "Deleting profiles..."

    ''' <summary>
    ''' WithEvents lets ProcessStartEventHandler attach to ProcessStart through its Handles clause.
    ''' </summary>
    Private WithEvents processStatusUpdater As New Pelvera.Windows.Application.UI.ProcessStatusUpdater(False)

    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        Try
            ' Repainting first lets the form appear fully drawn before the profile load begins.
            Me.Refresh()
            processStatusUpdater.StartProcess(Me, ShowControlPanelProcess, Nothing)
            SetUIControlsState()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ControlPanelForm", "OnShown", ex.Message)
        Finally
            ' Calling the base in Finally means the Shown event is still raised when loading
            ' throws.
            MyBase.OnShown(e)
        End Try
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        Try
            CleanUpResources()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ControlPanelForm", "OnControlPanelFormClosed", ex.Message)
        Finally
            MyBase.OnClosed(e)
        End Try
    End Sub

#Region "Populate Control Panel on demand"


    Private Sub ShowControlPanel()
        Try
            ' Progress here is only 0 then 100, so a marquee style stands in for real percentages.
            Me.processStatusUpdater.MarqueeStyle = True
            Me.processStatusUpdater.OnProcessStatusUpdate(ShowControlPanelStatus, 0)
            ' Updates to the list are locked while it is cleared and refilled. The lock is
            ' released in Finally with IntPtr.Zero so that it is lifted even when loading fails.
            Pelvera.Windows.Application.UI.UIManagement.LockWindowUpdate(Me.ProfileList.Handle)
            Me.ProfileList.Items.Clear()

            Me.ProfileList.Items.AddRange(AppEnvironmentHost.ProfileHelper.GetUserNames(False))

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ControlPanelForm", "LoadProfilesITarget", ex.Message)
        Finally
            Pelvera.Windows.Application.UI.UIManagement.LockWindowUpdate(IntPtr.Zero)
            Me.ProfileList.Refresh()
            processStatusUpdater.OnProcessStatusUpdate(ShowControlPanelStatus, 100)
        End Try
    End Sub

#End Region

#Region "Remove Profiles on demand"

    Private Function DeleteProfiles() As Boolean
        Dim operationStatus As Boolean = True

        Dim selectedItems As String() = Nothing
        Try
            Dim totalSettingsItems As Integer
            Dim removedProfiles As Integer

            totalSettingsItems = 0
            ' This is the divisor for the progress percentage as well as the size of the snapshot
            ' array.
            removedProfiles = Me.ProfileList.SelectedItems.Count

            processStatusUpdater.OnProcessStatusUpdate(DeleteProfileStatus, 0)
            ' The selection is copied into an array first, because removing items inside the loop
            ' changes SelectedItems while it is being enumerated.
            ReDim selectedItems(removedProfiles - 1)
            Me.ProfileList.SelectedItems.CopyTo(selectedItems, 0)

            For Each currentUserName As String In selectedItems
                ' Each deletion has its own Try, so one failure is logged and marks the result
                ' false while the remaining names are still processed.
                Try
                    StoredCredential.Delete(currentUserName, StoredCredentialType.Generic)
                    Me.ProfileList.Items.Remove(currentUserName)
                    totalSettingsItems += 1
                    ' With 3 selected, the second deletion gives 2/3*100 = 66.67, which CInt
                    ' rounds to 67. The last deletion reaches 100.
                    processStatusUpdater.OnProcessStatusUpdate(DeleteProfileStatus, CInt((totalSettingsItems / removedProfiles) * 100))
                Catch e As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ControlPanelForm", "RemoveProfilesITarget.DeleteProfileSettingsITarget", e.Message)
                    operationStatus = False
                End Try
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ControlPanelForm", "RemoveProfilesITarget", ex.Message)
            operationStatus = False
        Finally
            ' Sending 100 here closes the progress display whether the loop finished, partly
            ' failed or never started.
            processStatusUpdater.OnProcessStatusUpdate(DeleteProfileStatus, 100)
            If (Not operationStatus) Then
                'Since a reload would not be triggered in case of a failure
                'during profile removal, force a refresh now.
                ShowControlPanel()
            End If
            selectedItems = Nothing
        End Try

        Return operationStatus
    End Function

#End Region

#Region "Clean up resources"

    Private Sub CleanUpResources()
        Try
            Me.ProfileList.Items.Clear()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ControlPanelForm", "CleanUpResources", ex.Message)
        End Try
    End Sub

#End Region

#Region "Handle UI controls' states"

    Private Sub SetUIControlsState()
        ' Remove stays disabled on an empty list, though RemoveProfiles still checks the selection
        ' on its own.
        Me.RemoveButton.Enabled = Me.ProfileList.Items.Count > 0
    End Sub

#End Region

    Private Sub AddProfile(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click
        Using addProfileForm As RunAsDialog = New RunAsDialog()
        If addProfileForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim operationStatus As Boolean = True

            Try
                Me.ProfileList.Items.Add(addProfileForm.UserName)
            Catch ex As Exception
                ' The dialog result was OK but the name could not be added, so the user is told
                ' and a reload follows.
                System.Windows.Forms.MessageBox.Show("Unable to add profile. " & ex.Message, "Profile Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                operationStatus = False
            End Try
            Me.Refresh()
            If (Not operationStatus) Then
                ' Reloading restores the list from stored credentials when the direct add failed.
                processStatusUpdater.StartProcess(Me, ShowControlPanelProcess, Nothing)
            End If
            SetUIControlsState()
        End If
        End Using
    End Sub

    Private Sub RemoveProfiles(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveButton.Click
        ' The selection is checked before asking for confirmation, so the delete process is never
        ' started with nothing selected.
        If Me.ProfileList.SelectedItems.Count > 0 Then
            If System.Windows.Forms.MessageBox.Show("Are you sure you want to delete the selected profile(s)?", "Delete Profile", MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                processStatusUpdater.StartProcess(Me, DeleteProfileProcess, Nothing)
                SetUIControlsState()
            End If
        Else
            System.Windows.Forms.MessageBox.Show("Please select a profile to delete!", "Delete Profile", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub ProcessStartEventHandler(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Select Case e.ProcessName
            Case ShowControlPanelProcess
                processStatusUpdater.MarqueeStyle = True
                ShowControlPanel()
                ' ShowControlPanel already reports 100 in its Finally, so this second report
                ' repeats the completed state.
                processStatusUpdater.OnProcessStatusUpdate(ShowControlPanelStatus, 100)
            Case DeleteProfileProcess
                DeleteProfiles()
        End Select
    End Sub

End Class

End Namespace
