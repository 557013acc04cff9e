' Wizard page that collects database sign-in choices: either the default account or a named
' profile with a password, optionally stored in the profile store. Every edit handler clears the
' validation mark, resets locationTextBox.Tag to Nothing and marks the page changed, so any
' earlier connection result no longer counts. The background-task handler disposes any previous
' connection, then creates and opens a new one from importSource and ChosenCredentials, recording
' ApplicationException messages as warnings and other failures as errors. Update writes the
' choices into the project settings' site, stores or updates the profile, and passes the
' connection and credentials to the wizard host and the parent form.
Imports Pelvera.Windows.Application.UI
Imports WizardViews
Imports Dialogs
Namespace App.Credentials
Partial Friend Class DatabaseSettingsPage


    Private itemList As List(Of String) = New List(Of String)
    Private WithEvents connectionTask As BackgroundTask = New BackgroundTask(False, ProcessStartThreadUsage.IndicationLabel)
    Public ReadOnly Property StatusMessage() As String
        Get
            Return Me.LastConnectionMessage
        End Get
    End Property
    Public ReadOnly Property LastErrorMessage() As String
        Get
            Return Me.lastError
        End Get
    End Property

    Public ReadOnly Property SelectedProfileId() As Integer
        Get
          return CInt(me.profileId)
        End Get

    End Property

    Private isLoaded As Boolean = False

    Private errorMessage As String = String.Empty
    Private warningMessage As String = String.Empty


    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    Public ReadOnly Property ActiveConnection() As DataConnections.DatabaseConnection
        Get
            Return connection
        End Get
    End Property

    Public Overrides Sub Update()

        MyBase.Update()
        ' The URL is taken from locationTextBox.Tag, not from the box's text, and every edit
        ' handler on this page resets that tag to Nothing.
        settings.GetSite().SetUrl(CStr(Me.locationTextBox.Tag))

        ' With the default account, the user name is cleared and credential saving is turned off,
        ' so no profile name from an earlier choice stays in the site settings.
        If (useDefaultRadioButton.Checked = True) Then

            settings.GetSite().SetUseDefaultAccount(True)
            settings.GetSite().SetDomainUserName(String.Empty)
            settings.GetSite().SetSaveCredentials(False)

        Else

            settings.GetSite().SetUseDefaultAccount(False)
            ' The trimmed combo text is used both as the domain user name and as the key in the
            ' profile store.
            settings.GetSite().SetDomainUserName(Trim(ProfileComboBox.Text))

            Dim dbName As String = Trim(ProfileComboBox.Text)

            Dim pwd As String = passwordTextBox.Text

            If (ProtectCheckBox.Checked = True) Then

                settings.GetSite().SetSaveCredentials(True)

                If ApplicationHost.ProfileStore.ProfileExists(dbName) = True Then

                    ' Selecting a profile fills the password box with the Strings2.crz() value, so
                    ' when that value is still there (compared ignoring case) the stored password
                    ' is kept and not overwritten.
                    If pwd.Equals(Global.App.Wizard.Strings2.crz(), StringComparison.InvariantCultureIgnoreCase) = False Then

                        ApplicationHost.ProfileStore.UpdateProfilePassword(dbName, pwd)

                    End If


                Else

                    ApplicationHost.ProfileStore.StoreProfile(dbName, pwd)

                End If


                ' Reloaded so a profile stored just above appears in the list.
                LoadProfiles()

            Else

                settings.GetSite().SetSaveCredentials(False)

            End If


        End If


        ' The host receives the pending connection and the form receives the credentials before
        ' SetDirty is called.
        CType(GetWizardHost(), ActivityExport.ProjectSettings).Pending = connection

        CType(Me.ParentForm, Global.App.Wizard.WizardForm).ChosenCredential = Me.ChosenCredentials

        GetWizardHost().SetDirty(Me)


    End Sub
    Private settings As ActivityExport.ProjectSettings
    Dim lastError As String
    Dim profileId As String
    Private Sub DatabaseOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles useProfileRadioButton.CheckedChanged, useDefaultRadioButton.CheckedChanged


        profilePanel.Enabled = useProfileRadioButton.Checked
        ClearValidationMark()
        Me.locationTextBox.Tag = Nothing
        MyBase.MarkChanged(True)

        If (useProfileRadioButton.Checked = True) Then

            Me.SampleFilesIcon.Visible = True
            Me.HelpToolTip.SetToolTip(Me.SampleFilesIcon, Global.App.Wizard.Strings2.ekk())

        Else
            Me.SampleFilesIcon.Visible = False

        End If

    End Sub
    Private Sub Settings_Changed(ByVal sender As Object, ByVal e As System.EventArgs)

        ClearValidationMark()
        Me.locationTextBox.Tag = Nothing
        MyBase.MarkChanged(True)


    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles passwordTextBox.TextChanged

        ClearValidationMark()
        Me.locationTextBox.Tag = Nothing
        MyBase.MarkChanged(True)

        ' A typed password replaces the Strings2.csa() value that a profile selection puts in this
        ' tag.
        Me.passwordTextBox.Tag = ""


    End Sub

    Private Sub LocationTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles locationTextBox.TextChanged

        ClearValidationMark()
        Me.locationTextBox.Tag = Nothing
        MyBase.MarkChanged(True)


    End Sub

    Dim connection As DataConnections.DatabaseConnection

    Private importSource As Pelvera.DocKIT.Importing.SourceLocation
    Private Sub ConnectionTask_Run(ByVal sender As Object, ByVal e As ProgressEventArgs) Handles connectionTask.BackgroundTaskCompleted

        connectionTask.SetMarqueeStyle(True)


        Try

            Me.errorMessage = String.Empty
            Me.warningMessage = String.Empty

            Me.connectionTask.ShowStatusText(Global.App.Wizard.Strings2.cuz())


            ' The old connection is disposed first, so the page never holds more than one
            ' connection.
            If Not Me.connection Is Nothing Then

                Me.connection.Dispose()

                Me.connection = Nothing

            End If

            Me.connection = DataConnections.DatabaseConnection.Create(Me.importSource, Me.ChosenCredentials)

            ' If this throws, the new connection is released and cleared.
            Try
                connection.Open()
            Catch
                Me.connection.Dispose()
                Me.connection = Nothing
                Throw
            End Try


            ' Reached only when Open succeeded.
            MarkChanged(True)

        Catch appEx As ApplicationException


            Me.warningMessage = appEx.Message


        Catch ex As Exception

            errorMessage = ex.Message


        Finally

            ' Runs on success and failure alike, so the marquee is always turned off.
            connectionTask.SetMarqueeStyle(False)
        End Try

    End Sub

    Private Sub LoadProfiles()
        Me.ProfileComboBox.Items.Clear()
        Me.ProfileComboBox.Items.AddRange(ApplicationHost.ProfileStore.GetStoredProfileNames())

    End Sub


    Private Sub SelectItem(ByVal sender As ComboBox, ByVal dbName As String)

        Try

            Dim myIndex As Integer = -1

            ' FindStringExact returns -1 when no item matches, and with a non-empty list that -1
            ' clears the selection.
            myIndex = sender.FindStringExact(dbName)

            If sender.Items.Count > 0 Then
                sender.SelectedIndex = myIndex
            End If


        Catch ex As Exception

            ' Failures are only logged, so a bad selection never interrupts the caller.
            LoggerProvider.LogManager.GetErrorLogWriter().WriteToLog(Global.App.Wizard.Strings2.ekj(), Global.App.Wizard.Strings2.eal(), ex.Message)

        End Try

    End Sub

    Private Sub ManageButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageButton.Click

        Using dialog As New ManageProfilesDialog()

            dialog.ShowDialog(Me)

        End Using

        ' The list is reloaded after the dialog closes so it matches the profile store.
        Me.LoadProfiles()

    End Sub

    Private Sub ProfileComboBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ProfileComboBox.KeyPress

        ' Typing a name clears the password, so a password left from another profile is not paired
        ' with the new name.
        Me.passwordTextBox.Text = ""

        Me.locationTextBox.Tag = Nothing

    End Sub


    Private Sub ProfileComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ProfileComboBox.SelectedIndexChanged

        SelectItem(Me.ProfileComboBox, Me.ProfileComboBox.Text)
        ' This value is what Update compares against to decide that the stored password should be
        ' left unchanged.
        Me.passwordTextBox.Text = Global.App.Wizard.Strings2.crz()
        Me.passwordTextBox.Tag = Global.App.Wizard.Strings2.csa()

        Me.locationTextBox.Tag = Nothing


    End Sub

    Private Sub ProtectCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ProtectCheckBox.CheckedChanged

        MyBase.MarkChanged(True)



    End Sub

    Private Sub ProfileComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileComboBox.SelectionChangeCommitted
        ' Only selections made by the user raise this event, and they empty the password box.
        Me.passwordTextBox.Text = ""

    End Sub
    Private Sub SampleFilesIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SampleFilesIcon.Click

        ' Starts a process whose argument includes the application's startup folder.
        System.Diagnostics.Process.Start(Global.App.Wizard.Strings2.ekg(), Global.App.Wizard.Strings2.ekh() + System.Windows.Forms.Application.StartupPath + Global.App.Wizard.Strings2.eki())


    End Sub
End Class
End Namespace
