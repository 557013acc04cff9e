' Shows the stored profiles in a list, lets the user add or remove them, and reports the one
' picked with OK. Loading and removal both go through processStatusUpdater. StartProcess raises
' its ProcessStart event with a name, and the handler dispatches "Load" or "Remove" while progress
' goes out through OnProcessStatusUpdate. The first load starts when the form is shown. A failed
' add or a partly failed removal reloads the list from ProfileManagerBase. After the dialog
' closes, callers read UserName for the chosen profile and RemovedUserName for the profiles that
' were deleted.
Imports Pelvera.Windows.Application.Logging
Imports System.IO.IsolatedStorage
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class ProfileManagerDialog

    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region "Form Event"

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        Try
            Me.Refresh()
            ' The form is refreshed first so it is painted before loading starts. Invalidate then
            ' runs on the loaded item count to set the Remove button state.
            processStatusUpdater.StartProcess(Me, "Load", Nothing)
            Invalidate()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerDialog", "Failed to load data", ex.Message)
        Finally
            MyBase.OnShown(e)
        End Try
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As EventArgs)
        Try
            ' The list is emptied on close. Its profile names are not kept after the dialog is
            ' gone, but UserName and RemovedUserName remain readable.
            ClearList()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerDialog", "On close profile manager", ex.Message)
        Finally
            MyBase.OnClosed(e)
        End Try
    End Sub

    Private Sub Load()
        Try
            processStatusUpdater.MarqueeStyle = True
            processStatusUpdater.OnProcessStatusUpdate("Retrieving Profiles", 0)
            ' List redraw is locked while the items are cleared and refilled. The Finally block
            ' passes IntPtr.Zero to release the lock whether or not GetProfiles throws.
            Global.Pelvera.Windows.Application.UI.UIManagement.LockWindowUpdate(ProfileList.Handle)
            ProfileList.Items.Clear()
            ProfileList.Items.AddRange(ProfileManagerBase.GetProfiles(False))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerDialog", "Loading profiles", ex.Message)
            System.Windows.Forms.MessageBox.Show("Could not load profiles. " & ex.Message, "Profile Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Global.Pelvera.Windows.Application.UI.UIManagement.LockWindowUpdate(IntPtr.Zero)
            ProfileList.Refresh()
            processStatusUpdater.OnProcessStatusUpdate("Retrieving Profiles", 100)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False if any single removal or the setup itself throws. In that case the Finally
    ''' block reloads the list so it matches what is actually stored.
    ''' </summary>
    Private Function Remove() As Boolean
        Dim bRemoved As Boolean = True
        Dim strProfileName As String()
        Try
            Dim nProgress As Integer = 0
            Dim nTotal As Integer = ProfileList.SelectedItems.Count

            processStatusUpdater.OnProcessStatusUpdate("Removing Profiles", 0)
            Debug.Print(String.Format("No of profile {0}", nTotal))

            ' The selection is copied into an array before the loop, because removing items from
            ' ProfileList changes SelectedItems while it is being walked. RemoveButton_Click
            ' starts this only when at least one item is selected, so nTotal is at least 1 here.
            ReDim strProfileName(nTotal - 1)
            ProfileList.SelectedItems.CopyTo(strProfileName, 0)
            For Each profile As String In strProfileName
                Try
                    ProfileManagerBase.RemoveProfile(profile)
                    ProfileList.Items.Remove(profile)
                    ' Only names whose RemoveProfile call returned normally are recorded. A
                    ' throwing call skips the list removal, the record and the progress step.
                    _removedUserName.Add(profile)
                    nProgress += 1
                    ' The / operator divides as floating point before the scaling. For example,
                    ' with 3 selected, the second success gives CInt(2 / 3 * 100) = CInt(66.67) =
                    ' 67.
                    processStatusUpdater.OnProcessStatusUpdate("Removing Profiles", CInt((nProgress / nTotal) * 100))
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerDialog", "Removing profile", ex.Message)
                    bRemoved = False
                End Try
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerDialog", "Failed to remove profiles", ex.Message)
            bRemoved = False
        Finally
            processStatusUpdater.OnProcessStatusUpdate("Removing Profiles", 100)
            If Not bRemoved Then
                Load()
            End If
            strProfileName = Nothing
        End Try
    End Function

    Private Sub ClearList()
        Try
            ProfileList.Items.Clear()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerDialog", "Clear profile list", ex.Message)
        End Try
    End Sub

    Private Sub Invalidate()
        RemoveButton.Enabled = ProfileList.Items.Count > 0
    End Sub

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Using objProfileDialog As New ProfileDialog()
        If objProfileDialog.ShowDialog(Me) = DialogResult.OK Then
            Dim isSuccess As Boolean = True
            Try
                ' If adding the new name to the list fails, the list is reloaded below from the
                ' stored profiles.
                ProfileList.Items.Add(objProfileDialog.UserName)
                ProfileList.SelectedItem = objProfileDialog.UserName
            Catch exp As Exception
                System.Windows.Forms.MessageBox.Show("Could not add profile. " & exp.Message, "Add Profile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                isSuccess = False
            End Try
            Me.Refresh()
            If Not isSuccess Then
                processStatusUpdater.StartProcess(Me, "Load", Nothing)
            End If
            Invalidate()
        End If
        End Using
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        If Me.ProfileList.SelectedItems.Count > 0 Then
            If (System.Windows.Forms.MessageBox.Show("Do you want to remove the selected profiles?", "Remove Profile", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                processStatusUpdater.StartProcess(Me, "Remove", Nothing)
                Invalidate()
            End If
        Else
            System.Windows.Forms.MessageBox.Show("Choose a profile to remove.", "Remove Profile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Select Case e.ProcessName
            Case "Load"
                processStatusUpdater.MarqueeStyle = True
                Load()
                processStatusUpdater.OnProcessStatusUpdate("Retrieving Profiles", 100)
            Case "Remove"
                Remove()
        End Select
    End Sub

    Private _userName As String = String.Empty
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' With nothing selected, OK still closes the dialog, and UserName is then the empty
        ' string.
        Dim username As String = CStr(If(ProfileList.SelectedItem Is Nothing, "", ProfileList.SelectedItem))
        _userName = username
        Me.DialogResult = DialogResult.OK
    End Sub

    Public ReadOnly Property UserName() As String
        Get
            Return _userName
        End Get
    End Property

    ''' <summary>
    ''' Collects names across every removal made while the dialog is open. The property returns this
    ''' same list, so the caller sees the dialog's own instance.
    ''' </summary>
    Private _removedUserName As New List(Of String)

    Public ReadOnly Property RemovedUserName() As List(Of String)
        Get
            Return _removedUserName
        End Get
    End Property

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        ' Setting DialogResult closes the modal dialog, and UserName keeps whatever value it
        ' already had.
        Me.DialogResult = DialogResult.Cancel
    End Sub

#End Region
End Class
End Namespace
