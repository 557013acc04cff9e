' A dialog for editing HTTP proxy settings, kept in the proxySettings field. On load it fills the
' profile combo from the credential store and copies the held settings into the radio buttons,
' text boxes and check box. On OK it validates the inputs and writes the choices back into the
' same settings object. It then sets WebRequest.DefaultWebProxy for the whole process and
' serializes the object to HttpProxySettings.xml in the app settings folder. DialogResult becomes
' OK only when all of these steps succeed.
Imports System.Windows.Forms
Imports Pelvera.XPlica

Namespace MetadataViewer
Public Class ProxySettingsForm

    ''' <summary>
    ''' Holds the settings being edited. The overloaded constructor replaces this instance with the
    ''' caller's object, so a save changes that object in place. It can be Nothing if the caller
    ''' passed Nothing; Load then skips it and Save creates a new one.
    ''' </summary>
    Private proxySettings As New HttpProxySettings

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' The caller's object is stored as is, not copied, so the caller sees every change that
    ''' SaveProxySettingsInformation makes.
    ''' </summary>
    Public Sub New(ByVal htProxy As HttpProxySettings)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        proxySettings = htProxy

    End Sub

#Region "Event"

    ''' <summary>
    ''' DialogResult is set only when saving succeeds, so a validation failure or a caught exception
    ''' leaves the dialog open for correction.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        If (SaveProxySettingsInformation()) Then
            DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ManualProxyRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ManualProxyRadioButton.CheckedChanged
        ' The manual address, port and bypass controls are usable only while the manual option is
        ' checked, and focus moves to the address box when it becomes checked.
        ProxySettingsGroupBox.Enabled = ManualProxyRadioButton.Checked
        If (ManualProxyRadioButton.Checked) Then
            ProxyAddressTextBox.Select()
        End If
    End Sub

    ''' <summary>
    ''' Both credential radio buttons share this handler, so the profile panel is enabled exactly
    ''' when specific credentials are chosen.
    ''' </summary>
    Private Sub specificCredentialRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpecificCredentialRadioButton.CheckedChanged, DefaultCredentialRadioButton.CheckedChanged
        Me.SpecificCredentialPanel.Enabled = SpecificCredentialRadioButton.Checked
    End Sub

    Private Sub userNameComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserNameComboBox.SelectedIndexChanged
        If Not UserNameComboBox.SelectedItem Is Nothing Then
            Dim proxyCredential As System.Net.NetworkCredential = AppHost.CredentialStore.CreateCredentials(UserNameComboBox.SelectedItem.ToString())
        End If
    End Sub

    Private Sub profileManagerButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileManagerButton.Click
        Dim profileManager As New ProfileManagerForm
        If profileManager.ShowDialog() = DialogResult.OK Then
            ' The list is rebuilt from the store after the profile manager closes with OK, so
            ' added or removed profiles show up at once.
            UserNameComboBox.Items.Clear()

            Dim stProfileName As String
            For Each stProfileName In AppHost.CredentialStore.GetProfileNames(False)
                UserNameComboBox.Items.Add(stProfileName)
            Next
        End If
    End Sub

    Private Sub ProxySettingsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Load User profile names in combobox
        Dim stProfileName As String
        ' The combo must be filled before LoadProxySettings runs, because that method picks the
        ' saved profile by matching SelectedItem against these items.
        For Each stProfileName In AppHost.CredentialStore.GetProfileNames(False)
            UserNameComboBox.Items.Add(stProfileName)
        Next

        If (Not proxySettings Is Nothing) Then
            LoadProxySettings(proxySettings)
        End If
    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' Only empty fields are checked. The port check runs only when an address is given, and the
    ''' profile check runs whatever proxy kind is chosen. One click can therefore show up to two
    ''' messages.
    ''' </summary>
    Private Function ValidateFormFields() As Boolean
        Dim validate As Boolean = True

        If Me.ManualProxyRadioButton.Checked Then
            If String.IsNullOrEmpty(Me.ProxyAddressTextBox.Text) Then
                MessageBox.Show("Proxy server address must be specified.", "Proxy Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
                validate = False
            ElseIf String.IsNullOrEmpty(Me.ProxyPortTextBox.Text) Then
                MessageBox.Show("Proxy server port number must be specified.", "Proxy Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
                validate = False
            End If
        End If

        If Me.SpecificCredentialRadioButton.Checked And String.IsNullOrEmpty(UserNameComboBox.Text) Then
            MessageBox.Show("Proxy authentication profile must be specified.", "Proxy Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
            validate = False
        End If

        Return validate
    End Function

    Private Function SaveProxySettingsInformation() As Boolean
        Dim isSuccess As Boolean = True
        If (ValidateFormFields()) Then
            Try

                ' Covers a caller that passed Nothing to the constructor.
                If proxySettings Is Nothing Then
                    proxySettings = New HttpProxySettings
                End If

                If NoProxyRadioButton.Checked Then
                    ' With no proxy, the manual fields are cleared, and DefaultWebProxy set to
                    ' Nothing makes requests go direct. CredentialKind and ProfileName keep their
                    ' old values.
                    proxySettings.Kind = ProxyKind.NotUsed
                    CleanUP()
                    System.Net.WebRequest.DefaultWebProxy = Nothing
                ElseIf IeProxySettingsRadioButton.Checked Then
                    proxySettings.Kind = ProxyKind.IE
                    CleanUP()
                    ' Uses the system proxy settings, and the chosen credentials are then set on
                    ' that proxy object.
                    System.Net.WebRequest.DefaultWebProxy = System.Net.WebProxy.GetDefaultProxy()
                    If DefaultCredentialRadioButton.Checked Then

                        proxySettings.CredentialKind = ProxyCredentialKind.UseDefaultCredentials
                        System.Net.WebRequest.DefaultWebProxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials

                    ElseIf SpecificCredentialRadioButton.Checked Then

                        proxySettings.CredentialKind = ProxyCredentialKind.UseSpecificCredentials
                        proxySettings.ProfileName = UserNameComboBox.Text

                        System.Net.WebRequest.DefaultWebProxy.Credentials = AppHost.CredentialStore.CreateCredentials(proxySettings.ProfileName)
                    End If

                ElseIf ManualProxyRadioButton.Checked Then

                    proxySettings.Kind = ProxyKind.Manual

                    proxySettings.Address = ProxyAddressTextBox.Text
                    ' The port is stored as trimmed text, while the address is stored untrimmed.
                    proxySettings.Port = ProxyPortTextBox.Text.Trim()

                    If Not String.IsNullOrEmpty(ProxyExceptionTextBox.Text) Then

                        ' For example, "a.com;b.com" gives two entries. "a.com;" gives "a.com" and
                        ' an empty trailing entry, and that empty entry is kept in the list.
                        Dim exceptions() As String = ProxyExceptionTextBox.Text.Split(";"c)

                        Dim lstExceptions As New List(Of String)
                        For Each exceptionAddress As String In exceptions
                            lstExceptions.Add(exceptionAddress)
                        Next

                        proxySettings.BypassAddresses = lstExceptions
                    Else

                        proxySettings.BypassAddresses = Nothing
                    End If

                    proxySettings.BypassOnLocal = BypassLocalCheckBox.Checked

                    If DefaultCredentialRadioButton.Checked Then
                        proxySettings.CredentialKind = ProxyCredentialKind.UseDefaultCredentials

                        ' GetWebProxy builds the proxy from the fields set above, including
                        ' CredentialKind and ProfileName.
                        System.Net.WebRequest.DefaultWebProxy = proxySettings.GetWebProxy()

                    ElseIf SpecificCredentialRadioButton.Checked Then

                        proxySettings.CredentialKind = ProxyCredentialKind.UseSpecificCredentials
                        proxySettings.ProfileName = UserNameComboBox.Text
                        System.Net.WebRequest.DefaultWebProxy = proxySettings.GetWebProxy()
                    End If
                End If


                ' Save Proxy Settings
                If Not IO.Directory.Exists(AppHost.AccountSettingsStore.GetAppSettingsFolder()) Then
                    IO.Directory.CreateDirectory(AppHost.AccountSettingsStore.GetAppSettingsFolder())
                End If
                ' The folder is created first so that Save has a place to write. If Save throws,
                ' the catch below logs it and returns False, but DefaultWebProxy has already been
                ' changed above.
                AppHost.SettingsSerializer(Of HttpProxySettings).Save(proxySettings, AppHost.AccountSettingsStore.GetAppSettingsFolder() & "\HttpProxySettings.xml")
                isSuccess = True

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog("Saving proxy settings information", "ProxySettings", ex.Message)
                isSuccess = False
            End Try

        Else
            isSuccess = False
        End If

        Return isSuccess
    End Function

    ''' <summary>
    ''' An exception is logged and swallowed, and controls set before the failure keep their new
    ''' values.
    ''' </summary>
    Private Sub LoadProxySettings(ByVal proxySetting As HttpProxySettings)
        Try

            Select Case proxySetting.Kind
                Case ProxyKind.NotUsed
                    NoProxyRadioButton.Checked = True
                Case ProxyKind.IE
                    IeProxySettingsRadioButton.Checked = True
                Case ProxyKind.Manual
                    ' Setting Checked raises ManualProxyRadioButton_CheckedChanged, which enables
                    ' the manual group box.
                    ManualProxyRadioButton.Checked = True
                    ' Network Address
                    ProxyAddressTextBox.Text = proxySetting.Address
                    ' Network Port
                    ProxyPortTextBox.Text = proxySetting.Port

                    ' BypassAddress
                    Dim strExcepts As String = String.Empty
                    If proxySetting.BypassAddresses IsNot Nothing Then
                        For Each exceptionAddress As String In proxySetting.BypassAddresses
                            strExcepts = String.Concat(strExcepts, exceptionAddress, ";")
                        Next
                    End If
                    ' The addresses are joined with a trailing separator, which is then trimmed:
                    ' ["a","b"] gives "a;b;" and then "a;b". TrimEnd removes every trailing ";",
                    ' so a saved ["a",""] shows as "a".
                    ProxyExceptionTextBox.Text = strExcepts.TrimEnd(";"c)

                    ' BypassLocal
                    BypassLocalCheckBox.Checked = proxySetting.BypassOnLocal
            End Select

            Select Case proxySetting.CredentialKind
                Case ProxyCredentialKind.UseDefaultCredentials
                    DefaultCredentialRadioButton.Checked = True
                Case ProxyCredentialKind.UseSpecificCredentials
                    SpecificCredentialRadioButton.Checked = True
                    ' This works only if the profile name is among the items loaded in
                    ' ProxySettingsForm_Load.
                    UserNameComboBox.SelectedItem = proxySetting.ProfileName
            End Select
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog("Loading proxy settings information", "ProxySettings", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the fields that only the manual mode uses, so that a switch to no proxy or the system
    ''' proxy does not keep stale values in the saved file.
    ''' </summary>
    Private Sub CleanUP()
        proxySettings.Address = String.Empty
        proxySettings.BypassAddresses = Nothing
        proxySettings.Port = String.Empty
        proxySettings.BypassOnLocal = False
    End Sub

#End Region


End Class
End Namespace
