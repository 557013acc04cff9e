' A dialog that takes an Active Directory domain, server, credential profile and password, checks
' the login against that server, and adds or updates a matching entry in a settings file under the
' app data folder. The field currentCredential sets the mode for every handler: when it is Nothing
' the form adds a new entry, and otherwise it edits that entry, whose fields the Load handler
' fills in and whose domain and server boxes it locks. Picking a profile loads that profile's
' stored password into the password box. The OK click first calls ValidAndSuccess, which makes
' sure the settings file exists and, when adding, rejects an entry with the same domain and
' server. Only after that does the click save the password to the credential store and write the
' entry to the file.
Imports Pelvera.SPListX.Exporting.Model
Imports System.DirectoryServices.AccountManagement
Imports System.IO
Imports Pelvera.Windows.Management
Imports System.Net


Namespace ItemImport
Public Class AdCredentialForm
    Private WithEvents processStatusUpdater As New WizardViews.ProcessStatusReporter(False)
    ''' <summary>
    ''' The entry being edited, or Nothing in add mode. Every handler branches on it, and on save
    ''' its original domain and server names are used to find the entry to replace.
    ''' </summary>
    Private currentCredential As ADCredentialsInformaitons


    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The edit-mode constructor keeps the passed entry. The Load handler later copies it into the
    ''' fields and looks up its stored password.
    ''' </summary>
    Public Sub New(ByVal ADDetails As ADCredentialsInformaitons)
        InitializeComponent()
        currentCredential = ADDetails
        DomainNameTextBox.Select()
    End Sub
    ''' <summary>
    ''' Nothing is saved unless ValidAndSuccess returns True, which has already created the settings
    ''' file if it was missing and, in add mode, ruled out a duplicate domain and server.
    ''' </summary>
    Private Sub ok_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If ValidAndSuccess() Then
            Try
                Dim AD_Obj As ADSettings = New ADSettings
                If ((currentCredential Is Nothing) = True) Then
                    ' The password is written only when no generic credential exists under the
                    ' profile name. Choosing an existing profile therefore keeps its stored
                    ' password, even if the password box was changed.
                    If (Not Pelvera.Windows.Management.StoredCredential.Exists(Me.ProfileManagerComboBox.Text, StoredCredentialType.GenericCredential)) Then
                        ConfigHelpers.CredentialStore.SaveCredential(Me.ProfileManagerComboBox.Text, Me.PasswordTextBox.Text.Trim())
                    End If
                    ' This is set before the file is written. If Load or Save throws, the error is
                    ' logged and the result is reset so the dialog does not return OK.
                    DialogResult = Windows.Forms.DialogResult.OK
                    AD_Obj = ConfigHelpers.SettingsFileStore(Of ADSettings).Load(ConfigHelpers.AppDataPaths.GetAppDataPath() & "\" & ADFILENAME)
                    ' If Load returns Nothing, empty settings are used instead, so the new entry
                    ' can still be added and saved.
                    If AD_Obj Is Nothing Then
                        AD_Obj = New ADSettings()
                    End If
                    ' The password is kept only in the credential store, never in this file. The
                    ' profile name is stored untrimmed here and SSL is always off.
                    AD_Obj.ActiveDirectoryCredential.Add(New ADCredentialsInformaitons() With {
                        .DomainName = Me.DomainNameTextBox.Text.Trim(),
                        .ProfileName = Me.ProfileManagerComboBox.Text.ToString(),
                        .ServerName = Me.ServerNameTextBox.Text.Trim(),
                        .SSLValue = False
                    })
                    ConfigHelpers.SettingsFileStore(Of ADSettings).Save(AD_Obj, ConfigHelpers.AppDataPaths.GetAppDataPath() & "\" & ADFILENAME)
                ElseIf ((currentCredential IsNot Nothing) = True) Then
                    If (Not Pelvera.Windows.Management.StoredCredential.Exists(Me.ProfileManagerComboBox.Text, StoredCredentialType.GenericCredential)) Then
                        ConfigHelpers.CredentialStore.SaveCredential(Me.ProfileManagerComboBox.Text, Me.PasswordTextBox.Text.Trim())
                    End If
                    DialogResult = Windows.Forms.DialogResult.OK
                    AD_Obj = ConfigHelpers.SettingsFileStore(Of ADSettings).Load(ConfigHelpers.AppDataPaths.GetAppDataPath() & "\" & ADFILENAME)
                    ' The entry is found by the original domain and server names, and only the first
                    ' match is changed. Both boxes are disabled on edit, so this key does not change.
                    For Each x As ADCredentialsInformaitons In AD_Obj.ActiveDirectoryCredential
                        If currentCredential.DomainName = x.DomainName AndAlso currentCredential.ServerName = x.ServerName Then
                            x.DomainName = Me.DomainNameTextBox.Text.Trim
                            ' Unlike the add path, the profile name is trimmed before it is
                            ' stored.
                            x.ProfileName = Me.ProfileManagerComboBox.Text.Trim
                            x.ServerName = Me.ServerNameTextBox.Text.Trim
                            x.SSLValue = False
                            Exit For
                        End If
                    Next
                    ' If no entry matched, the loaded settings are saved back unchanged.
                    ConfigHelpers.SettingsFileStore(Of ADSettings).Save(AD_Obj, ConfigHelpers.AppDataPaths.GetAppDataPath() & "\" & ADFILENAME)
                Else
                    MessageBox.Show("TestObjectisNothing", App.Strings.StringTable.DecodeAt30676Len22(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                Logging.ErrorLogger.GetInstance().WriteToLog(Me.Text, "Add credential updating scenario.", ex.Message)
                DialogResult = Windows.Forms.DialogResult.None
            End Try
        End If
    End Sub
    ''' <summary>
    ''' In edit mode this fills the fields from the entry and its stored password, then lists every
    ''' stored credential name in the profile box. Both steps share one Try, so a failure while
    ''' loading the password also leaves the profile list empty.
    ''' </summary>
    Private Sub AD_OBJ_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If (Not (currentCredential Is Nothing) = True) Then
                Me.DomainNameTextBox.Text = currentCredential.DomainName
                Me.ProfileManagerComboBox.Text = currentCredential.ProfileName
                Me.ServerNameTextBox.Text = currentCredential.ServerName
                Dim credential As NetworkCredential = Nothing
                credential = ConfigHelpers.CredentialStore.Load(currentCredential.ProfileName)
                Me.PasswordTextBox.Text = credential.Password
                Me.DomainNameTextBox.Enabled = False
                Me.ServerNameTextBox.Enabled = False
            End If
            ' Each stored credential name becomes a choice in the profile box, and picking one
            ' runs the handler below, which loads that profile's password.
            For Each _CredentialValue As String In ConfigHelpers.CredentialStore.GetAllCredentials(False)
                ProfileManagerComboBox.Items.Add(_CredentialValue)
            Next
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(App.Strings.StringTable.DecodeAt84466Len40(), "Add credential loading scenario.", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The password box is overwritten with the chosen profile's stored password. The value that is
    ''' validated and saved is that stored one unless the user edits it afterwards.
    ''' </summary>
    Private Sub ProfileManagerComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileManagerComboBox.SelectedIndexChanged
        Dim credential As NetworkCredential = Nothing
        credential = ConfigHelpers.CredentialStore.Load(Me.ProfileManagerComboBox.Text)
        Me.PasswordTextBox.Text = credential.Password
    End Sub
    ''' <summary>
    ''' Returns True only when the required fields are filled, the login against the server
    ''' succeeds, the settings file exists or could be created, and, when adding, no stored entry
    ''' has the same server and domain. Each failed check shows a message and makes the result
    ''' False.
    ''' </summary>
    Private Function ValidAndSuccess() As Boolean
        Dim val As Boolean = True
        Try
            ' Domain and server are required only when adding. In edit mode those boxes are
            ' disabled and already filled from the entry.
            If (((Trim(DomainNameTextBox.Text) = "") And (currentCredential Is Nothing)) = True) Then
                MessageBox.Show("Please enter the Active directory domain name!", "Attention", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If (DomainNameTextBox.CanFocus) Then
                    DomainNameTextBox.Focus()
                End If
                val = False
            ElseIf (((Trim(ServerNameTextBox.Text) = "") And (currentCredential Is Nothing)) = True) Then
                MessageBox.Show("Please enter the Active directory server name!", "Attention", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If (ServerNameTextBox.CanFocus) Then
                    ServerNameTextBox.Focus()
                End If
                val = False
            ElseIf (ProfileManagerComboBox.SelectedValue Or (Trim(ProfileManagerComboBox.Text) = "")) Then
                MessageBox.Show("Please enter the Active directory Credential Profile!", "Attention", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If (ProfileManagerComboBox.CanFocus) Then
                    ProfileManagerComboBox.Focus()
                End If
                val = False
            End If
            If (val = True) Then
                Try
                    Dim _SelectedItem As String = String.Empty
                    ' Text typed by hand is used when no list item is selected, so a profile name
                    ' need not come from the store.
                    If ProfileManagerComboBox.SelectedItem Is Nothing Then
                        _SelectedItem = ProfileManagerComboBox.Text
                    Else
                        _SelectedItem = ProfileManagerComboBox.SelectedItem.ToString()
                    End If
                    ' Only the second backslash-separated segment is passed as the user name. For
                    ' example, CORP\jsmith gives jsmith, and a\b\c gives b.
                    If _SelectedItem.Contains("\"c) Then
                        _SelectedItem = _SelectedItem.Split(New Char() {CChar("\")})(1)
                    End If


                    If (val = True) Then
                        ' The context binds to the trimmed server name as a domain context. If the
                        ' server is unreachable or invalid, an exception is thrown, and the Catch
                        ' below shows its message and returns False.
                        Dim context As New PrincipalContext(ContextType.Domain, Me.ServerNameTextBox.Text.Trim)
                        Using context
                            If context.ValidateCredentials(_SelectedItem, PasswordTextBox.Text.Trim) Then
                                val = True
                            Else
                                MessageBox.Show("Credential Login Failed!", "Attention", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                val = False
                            End If
                        End Using
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Attention", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    val = False
                End Try
            End If

            If (val = True) Then
                Dim AD_Obj As ADSettings = New ADSettings()
                Try
                    ' The folder and file are created if missing, and empty settings are written
                    ' so that the Load calls here and in the click handler read a valid file. The
                    ' stream from File.Create is closed first, so it does not hold the file open
                    ' while Save writes.
                    If (System.IO.Directory.Exists(ConfigHelpers.AppDataPaths.GetAppDataPath()) = False) Then
                        System.IO.Directory.CreateDirectory(ConfigHelpers.AppDataPaths.GetAppDataPath())
                    End If
                    If (System.IO.Directory.Exists(ConfigHelpers.AppDataPaths.GetAppDataPath()) = True) Then
                        'fail safe in the case if the user broke/deleted the file
                        If (System.IO.File.Exists(ConfigHelpers.AppDataPaths.GetAppDataPath() & "\" & ADFILENAME) = False) Then
                            System.IO.File.Create(ConfigHelpers.AppDataPaths.GetAppDataPath() & "\" & ADFILENAME).Close()
                            ConfigHelpers.SettingsFileStore(Of ADSettings).Save(AD_Obj, ConfigHelpers.AppDataPaths.GetAppDataPath() & "\" & ADFILENAME)
                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Attention", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    val = False
                End Try
                ' Load runs even if the creation step above failed, which is why its result is
                ' checked against Nothing before the scan.
                AD_Obj = ConfigHelpers.SettingsFileStore(Of ADSettings).Load(ConfigHelpers.AppDataPaths.GetAppDataPath() & "\" & ADFILENAME)
                Try
                    ' The duplicate scan runs only in add mode. An entry whose server and domain
                    ' both equal the trimmed box values blocks the add, while matching only one of
                    ' them is allowed.
                    If (((AD_Obj Is Nothing) = False) And ((currentCredential) Is Nothing) = True And val = True) Then
                        For Each x As ADCredentialsInformaitons In AD_Obj.ActiveDirectoryCredential
                            If (Me.ServerNameTextBox.Text.Trim = x.ServerName And Me.DomainNameTextBox.Text.Trim = x.DomainName) Then
                                MessageBox.Show(String.Format("Found domain entry for the same domain name and server name '{0}'!", SecureStrings.ServerNameFormatter.Format(x.ServerName)), "Attention", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                val = False
                                Return val
                            End If
                        Next
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Attention", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    val = False
                End Try
            End If
        Catch ex As Exception
            ' Any exception the inner blocks do not catch is logged and makes the result False.
            Logging.ErrorLogger.GetInstance().WriteToLog("Add credential validating scenario.", "validate and check", ex.Message)
            val = False
        End Try
        Return val
    End Function
End Class
End Namespace
