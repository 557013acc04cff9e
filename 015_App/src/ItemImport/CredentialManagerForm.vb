Imports System.IO
Imports System.Xml.Serialization
Imports App.Strings
Imports Pelvera.SPListX.Exporting.Model

Namespace ItemImport
''' <summary>
''' Lists the saved directory-service entries from the settings file. An entry whose profile is not
''' among the saved profile names is still listed, but its profile cell is flagged.
''' </summary>
Public Class CredentialManagerForm

    ''' <summary>
    ''' Its StatusChanged event is handled by UpdateClassContext, which treats certain status
    ''' messages as commands to reload or delete.
    ''' </summary>
    Private WithEvents processStatusUpdater As New WizardViews.ProcessStatusReporter(False)

    ''' <summary>
    ''' Replaced from the settings file on every load and delete, so the file is what counts, not
    ''' this copy.
    ''' </summary>
    Dim activeDirectorySettings As New ADSettings()

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

#Region "Events"
    ''' <summary>
    ''' Delete button click event function.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DeleteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteButton.Click
        '' Delete button click event
        Try
            If (ActiveDirectoryDataGridView.SelectedRows.Count > 0) Then
                If MessageBox.Show("Do you want to delete the selected Active Directory profile", StringTable.DecodeAt6256Len28(), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ' Nothing is deleted here. The deletion runs in UpdateClassContext when this
                    ' same message reaches it, so the two strings must stay identical.
                    processStatusUpdater.UpdateProcessStatus(Me, StringTable.DecodeAt5810Len30(), Nothing)
                    '' Show/Hide buttons
                    SetGridButtons()
                End If
            Else
                ' Nothing is selected, so the user is only told and no status message is sent.
                MessageBox.Show(StringTable.DecodeAt5224Len62(), StringTable.DecodeAt6256Len28(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Errors are only logged. The user sees no message.
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt84466Len40(), StringTable.ButtonStateErrorText(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Close button click event function.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseButton.Click
        '' Set the dialog result
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Add button click event function.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click
        '' Get active directory credentials information
        Dim adCredentialInformation As New AdCredentialForm(Nothing)
        If adCredentialInformation.ShowDialog = DialogResult.OK Then
            ' Set to False only when the reload throws. That failure then triggers a second reload
            ' request below.
            Dim isActiveDirectoryCredentialLoaded As Boolean = True
            Try
                '' Load grid with updated information
                LoadActiveDirectoryGrid()
            Catch ex As Exception
                '' If the process is not completed then show
                '' that corresponding message
                MessageBox.Show(StringTable.RefreshProfilesFailedText() & Environment.NewLine & Environment.NewLine & ex.Message, StringTable.DecodeAt3312Len22(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                isActiveDirectoryCredentialLoaded = False
            End Try
            '' If all process are not performed then 
            '' update the message
            If (Not isActiveDirectoryCredentialLoaded) Then
                ' Requests the reload again through the same message that UpdateClassContext
                ' matches, rather than calling LoadActiveDirectoryGrid directly.
                processStatusUpdater.UpdateProcessStatus(Me, StringTable.DecodeAt3042Len26(), Nothing)
            End If
            '' Show/Hide buttons
            SetGridButtons()
        End If
        '' Free resources
        adCredentialInformation.Dispose()
    End Sub

    ''' <summary>
    ''' class context update function 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UpdateClassContext(ByVal sender As Object, ByVal e As WizardViews.ActionEventArgs) Handles processStatusUpdater.StatusChanged
        '' Update the class process
        Select Case e.GetMessage()
            ' Select Case matches on the message text. A message that matches no Case is ignored.
            Case StringTable.DecodeAt3042Len26()
                '' Reload the grid and report completion
                processStatusUpdater.SetProcessTime(True)
                LoadActiveDirectoryGrid()
                ' LoadActiveDirectoryGrid has already reported 100 under its own message. This
                ' reports completion under this message.
                processStatusUpdater.UpdateProcessStatus(StringTable.DecodeAt2744Len38(), 100)
            Case StringTable.DecodeAt5810Len30()
                '' Delete selected row
                DeleteSelectedRow()
        End Select
    End Sub

    ''' <summary>
    ''' Edit button click event function.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub EditButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditButton.Click, ActiveDirectoryDataGridView.CellDoubleClick
        '' Edit button click event
        Try
            ' The handler also runs on CellDoubleClick and ignores the event arguments, so it
            ' always edits CurrentRow, not the clicked cell.
            If ActiveDirectoryDataGridView.Rows.Count > 0 Then
                '' Initialize Active directory object
                Dim adCredentialInformation As New ADCredentialsInformaitons

                '' Update selected infromation
                adCredentialInformation.DomainName = CStr(ActiveDirectoryDataGridView.CurrentRow.Cells(0).Value)
                ' Cell indexes follow the column order set in the designer: 0 domain, 1 server, 2
                ' profile. Reordering the columns breaks this mapping.
                adCredentialInformation.ProfileName = CStr(ActiveDirectoryDataGridView.CurrentRow.Cells(2).Value)
                adCredentialInformation.ServerName = CStr(ActiveDirectoryDataGridView.CurrentRow.Cells(1).Value)

                ' Passing the existing entry opens the form for editing. AddButton passes Nothing
                ' to open it empty.
                Dim aDInformation As New AdCredentialForm(adCredentialInformation)

                '' Show active directory information
                If (aDInformation.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
                    Dim isActiveDirectoryLoaded As Boolean = True
                    Try
                        '' Reload the active directory information
                        LoadActiveDirectoryGrid()
                    Catch ex As Exception
                        '' Update error message
                        MessageBox.Show(ex.Message, StringTable.ErrorCaptionText(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        isActiveDirectoryLoaded = False
                    End Try

                End If
                '' Free resources
                aDInformation.Dispose()
            End If
        Catch ex As Exception
            '' Write error log
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt84466Len40(), StringTable.EditProfileErrorText(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Form shown override function.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        Try
            ' Paints the form before the load starts, so the dialog is visible while it runs.
            Refresh()
            '' Update proces status
            processStatusUpdater.UpdateProcessStatus(Me, StringTable.DecodeAt3042Len26(), Nothing)
            '' Show or hide grid buttons
            SetGridButtons()
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.FormLogSourceText(), StringTable.DecodeAt52000Len14(), ex.Message)
        Finally
            ' In Finally, so the Shown event is still raised when loading fails.
            MyBase.OnShown(e)
        End Try

    End Sub

    ''' <summary>
    ''' Form closed override function.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        Try
            '' Clear grid information
            ClearGrid()
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.FormLogSourceText(), StringTable.DecodeAt125524Len16(), ex.Message)
        Finally
            ' In Finally, so base close handling runs even if clearing the grid fails.
            MyBase.OnClosed(e)
        End Try

    End Sub
#End Region

#Region "Functions"


    ''' <summary>
    ''' Load active directory listing function.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadActiveDirectoryGrid()
        Try
            '' Update the message
            processStatusUpdater.SetProcessTime(True)
            processStatusUpdater.UpdateProcessStatus(StringTable.LoadProfilesStatusText(), 0)

            ' Cleared before refilling, so repeated reloads do not duplicate rows.
            ActiveDirectoryDataGridView.Rows.Clear()
            '' Get the saved profile names
            Dim profileNameList As List(Of String) = New List(Of String)()
            Dim filesList() As String = ConfigHelpers.CredentialStore.GetProfileNames(False)
            Dim fileName As String = String.Empty
            For Each fileName In filesList
                ' Both sides of the comparison go through ProperCase, so letter case does not
                ' matter. For example, "sales TEAM" and "Sales team" both become "Sales Team".
                profileNameList.Add(StrConv(fileName, VbStrConv.ProperCase))
            Next
            '' get active directory information
            activeDirectorySettings = ConfigHelpers.SettingsFileStore(Of ADSettings).Deserialize(ConfigHelpers.AppDataPaths.GetSettingsFolder() & StringTable.AdCredentialsFileName())

            ' When the settings come back as Nothing, the grid stays empty.
            If Not activeDirectorySettings Is Nothing Then
                If activeDirectorySettings.ActiveDirectoryCredential.Count > 0 Then
                    For Each selectedData As ADCredentialsInformaitons In activeDirectorySettings.ActiveDirectoryCredential
                        '' Add new row if found profile
                        If profileNameList.Contains(StrConv(selectedData.ProfileName, VbStrConv.ProperCase)) Then
                            ActiveDirectoryDataGridView.Rows.Add(selectedData.DomainName, selectedData.ServerName, selectedData.ProfileName)
                        Else
                            '' Add new row and mark it if not found profile
                            Dim index As Integer = ActiveDirectoryDataGridView.Rows.Add(selectedData.DomainName, selectedData.ServerName, selectedData.ProfileName)
                            ' The profile cell's ErrorText flags the missing profile. The row is
                            ' kept so the user can still edit or delete it.
                            ActiveDirectoryDataGridView.Rows.Item(index).Cells(2).ErrorText = StringTable.MissingProfileText()
                        End If

                    Next
                End If

            End If
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.FormLogSourceText(), StringTable.GetTableText353(), ex.Message)
        Finally
            ' Runs even after an error, so the grid is redrawn and 100 is reported whether or not
            ' the load succeeded.
            ActiveDirectoryDataGridView.Refresh()
            '' Show scroll bars
            ActiveDirectoryDataGridView.ScrollBars = Windows.Forms.ScrollBars.Both
            processStatusUpdater.UpdateProcessStatus(StringTable.LoadProfilesStatusText(), 100)
        End Try
    End Sub

    ''' <summary>
    ''' Delete selected row
    ''' </summary>
    ''' <remarks></remarks>
    Private Function DeleteSelectedRow() As Boolean
        ' Any failure clears this flag, and Finally then reloads the grid from the file so the
        ' grid shows what is actually saved.
        Dim isUpdated As Boolean = True
        Dim files() As String = Nothing

        Try

            '' Get Selected row 
            Dim selectedRowCount As Integer
            Dim index As Integer = 0

            selectedRowCount = ActiveDirectoryDataGridView.SelectedRows.Count
            processStatusUpdater.UpdateProcessStatus(StringTable.DecodeAt127736Len40(), 0)

            Try
                '' get active directory information
                activeDirectorySettings = ConfigHelpers.SettingsFileStore(Of ADSettings).Deserialize(ConfigHelpers.AppDataPaths.GetSettingsFolder() & StringTable.AdCredentialsFileName())
                ' Matches are collected first and removed afterwards, because removing items from
                ' the collection while enumerating it would break the For Each.
                Dim deletedListOfCredential As List(Of ADCredentialsInformaitons) = New List(Of ADCredentialsInformaitons)()

                '' Find deleted list of AD credential from the settings
                If Not activeDirectorySettings Is Nothing Then
                    For Each adCredential As ADCredentialsInformaitons In activeDirectorySettings.ActiveDirectoryCredential
                        ' Matches only on profile name, so every entry sharing the current row's
                        ' profile name is removed, whatever its domain or server.
                        If adCredential.ProfileName = ActiveDirectoryDataGridView.CurrentRow.Cells(2).Value Then
                            deletedListOfCredential.Add(adCredential)
                        End If
                    Next
                End If

                '' Remove credentials 
                For Each adCredentialInfo As ADCredentialsInformaitons In deletedListOfCredential
                    activeDirectorySettings.ActiveDirectoryCredential.Remove(adCredentialInfo)
                Next

                ''Serialize active directory credential information
                Dim serializer As New XmlSerializer(GetType(ADSettings))
                ' The StreamWriter overwrites the file with the whole remaining settings object.
                Dim writer As New StreamWriter(ConfigHelpers.AppDataPaths.GetSettingsFolder() & StringTable.AdCredentialsFileName())
                serializer.Serialize(writer, activeDirectorySettings)
                writer.Flush()
                writer.Close()

                '' ReLoad active directory credential once a row deleted
                LoadActiveDirectoryGrid()
                processStatusUpdater.UpdateProcessStatus(StringTable.DecodeAt127736Len40(), CInt(index / selectedRowCount * 100))
            Catch ex As Exception
                Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DeleteProfileLogSourceText(), StringTable.DecodeAt126540Len22(), ex.Message)
                isUpdated = False
            End Try

        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DeleteRowLogSourceText(), StringTable.DecodeAt5810Len12(), ex.Message)
            isUpdated = False
        Finally
            processStatusUpdater.UpdateProcessStatus(StringTable.DecodeAt127736Len40(), 100)
            If Not isUpdated Then
                LoadActiveDirectoryGrid()
            End If
            files = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Clear contents in grid
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearGrid()
        Try
            '' Clear grid rows
            ActiveDirectoryDataGridView.Rows.Clear()
        Catch ex As Exception
            '' Write error log
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.FormLogSourceText(), StringTable.DecodeAt126050Len18(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enable or disable buttons based on the row count function.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetGridButtons()
        Try
            '' Set Delete and Edit buttonstate based on rowcount
            DeleteButton.Enabled = ActiveDirectoryDataGridView.Rows.Count > 0
            EditButton.Enabled = ActiveDirectoryDataGridView.Rows.Count > 0
        Catch ex As Exception
            '' Write error log
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.FormLogSourceText(), StringTable.ButtonStateErrorText(), ex.Message)
        End Try
    End Sub
#End Region

End Class
End Namespace
