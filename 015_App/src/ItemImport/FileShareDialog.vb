' Collects a file share name, a profile and a password, then adds them as a new row to a DataTable
' supplied by the caller. On OK, ValidateInfo must pass before the row is added. The whole table
' is then written to a new timestamped XML file in the temp folder, and the profile's credentials
' are registered if none are stored yet. On load, the combo box is filled with registered
' profiles. Picking a profile copies its stored password into the password box.
Imports Pelvera.Windows.Management
Imports App.Strings
Imports ConfigHelpers
Imports Logging
Namespace ItemImport
Public Class FileShareDialog
    ''' <summary>
    ''' Owned by the caller, so a row added here stays visible after the dialog closes. It needs
    ''' FileShare and ProfileName columns and a primary key, because ValidateInfo looks rows up with
    ''' Rows.Find.
    ''' </summary>
    Private dt As DataTable = Nothing
    Public Sub New(ByVal dt As DataTable)
        InitializeComponent()
        Me.dt = dt
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim newRow As DataRow = Nothing
        Try
            If (ValidateInfo()) Then
                ' The row is created only after validation succeeds, so newRow stays Nothing when
                ' validation fails and the catch block has nothing to remove.
                newRow = dt.NewRow()
                newRow("FileShare") = tbFileShareName.Text.Trim()
                newRow("ProfileName") = ProfileNameComboBox.Text.Trim()
                dt.Rows.Add(newRow)
                ' The file name comes from a format string filled with a date-time stamp, so each
                ' save targets a fresh file. The folder is created before the write if it is
                ' missing.
                Dim filePath As String = System.IO.Path.Combine(AppDataPaths.TempFolderPath(), [String].Format(StringTable.DecodeAt78480Len48(), AppDataPaths.GetDateTimeStamp()))
                If (Not System.IO.Directory.Exists(AppDataPaths.TempFolderPath())) Then
                    System.IO.Directory.CreateDirectory(AppDataPaths.TempFolderPath())
                End If

                #Region "Write to file"
                ' The entire table is written, not just the new row, and FileMode.Create
                ' overwrites a file that already has the same name.
                Using fs As New System.IO.FileStream(filePath, System.IO.FileMode.Create, IO.FileAccess.ReadWrite)
                    dt.WriteXml(fs)
                End Using
                #End Region


                ' An existing stored credential for the profile is left as it is, so the password
                ' typed here is only registered for a profile that has none.
                If Not StoredCredential.Exists(ProfileNameComboBox.Text.Trim(), StoredCredentialType.DomainPassword) Then
                    CredentialStore.RegisterCredentials(ProfileNameComboBox.Text.Trim(), tbPassword.Text)
                End If
                ' Setting DialogResult closes the modal dialog. If any step above throws, the
                ' dialog stays open.
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            ' Failures are logged and shown; the new row is taken back out and the dialog stays open.
            ErrorLogger.Instance.WriteToLog("FileShareDialog", "OK_Button_Click", ex.Message)
            If newRow IsNot Nothing AndAlso newRow.RowState <> DataRowState.Detached Then
                dt.Rows.Remove(newRow)
            End If
            MessageBox.Show(ex.Message, "Information", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Function ValidateInfo() As Boolean
        Try
            ' Checks run in order: name, password, then profile. The first empty field shows a
            ' message, takes focus when it can, and stops validation.
            If String.IsNullOrEmpty(tbFileShareName.Text) Then
                MessageBox.Show("Enter File Share Name", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If tbFileShareName.CanFocus Then
                    tbFileShareName.Focus()
                End If
                Return False
            End If

            If String.IsNullOrEmpty(tbPassword.Text) Then
                MessageBox.Show("Enter the password", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If tbPassword.CanFocus Then
                    tbPassword.Focus()
                End If
                Return False
            End If

            If String.IsNullOrEmpty(ProfileNameComboBox.Text) Then
                MessageBox.Show("Select a profile", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If ProfileNameComboBox.CanFocus Then
                    ProfileNameComboBox.Focus()
                End If
                Return False
            End If

            ' A match on the primary key means this share is already configured.
            Dim row As DataRow = dt.Rows.Find(tbFileShareName.Text)
            If row IsNot Nothing Then
                MessageBox.Show("The File Share Configuration already exists", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            Dim strErrorMessage As [String] = String.Empty
            ' The location is checked with the entered name, profile and password. On failure, the
            ' message left in strErrorMessage is shown to the user.
            Dim success As Boolean = CredentialStorage.CredentialStore.ValidateLocation(tbFileShareName.Text, ProfileNameComboBox.Text, tbPassword.Text, strErrorMessage, False)
            If Not success Then
                MessageBox.Show(strErrorMessage, "Information", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            ElseIf success Then
                CredentialStorage.CredentialStore.LogRemoved(tbFileShareName.Text)
            End If

        Catch ex As Exception
            ' Exceptions raised during validation are logged but never shown, and they count as a
            ' failed validation.
            ErrorLogger.Instance.WriteToLog("FileShareDialog", "ValidateInfo", ex.Message)
            Return False
        End Try
        Return True
    End Function

    Private Sub AddNewSecurityProfile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ProfileNameComboBox.Items.AddRange(CredentialStore.GetRegisteredCredentials(False))
    End Sub

    Private Sub ProfileNameComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileNameComboBox.SelectedIndexChanged

        ' Fills the password from the credential stored for the selected profile, so an existing
        ' profile needs no retyping.
        Dim networkCredentials As Net.NetworkCredential = CredentialStore.GetCredential(ProfileNameComboBox.Text)
        tbPassword.Text = networkCredentials.Password

    End Sub
End Class
End Namespace
