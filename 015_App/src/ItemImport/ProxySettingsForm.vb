' Shows and edits the HTTP proxy choice for item import, using one HttpProxySettings object held
' in _proxySettings. On Load, the credential profile names from CredentialStore fill the user
' combo box first. Only then does LoadProxySettings copy the stored settings into the radio
' buttons and text boxes, so a saved profile name can be selected. OK runs SaveConfigurations,
' which validates the controls, writes them back into _proxySettings, applies them to
' WebRequest.DefaultWebProxy for the process and serializes them into the configuration folder.
Imports Pelvera.SPListX.UIManagement.Common
Imports System.Net
Imports System.IO
Imports ConfigHelpers
Imports Logging
Imports App.Strings


Namespace ItemImport
Public Class ProxySettingsForm
    ''' <summary>
    ''' Starts as a fresh default instance unless the second constructor replaces it;
    ''' SaveConfigurations creates a new one if it is Nothing.
    ''' </summary>
    Private _proxySettings As New HttpProxySettings


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Keeps a reference to the caller's object, so a successful save changes that same instance in
    ''' place.
    ''' </summary>
    Public Sub New(ByVal httpProxySettings As HttpProxySettings)

        ' This call is required by the designer.
        InitializeComponent()

        Me._proxySettings = httpProxySettings

    End Sub


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' DialogResult stays unset when validation or saving fails, which keeps the dialog open
        ' for correction; the failure has already been shown in a message box or written to the
        ' log.
        If Me.SaveConfigurations Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub manualProxyRadioButton_CheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManualProxyRadioButton.CheckedChanged
        ' Address, port and bypass controls are editable only for a manual proxy. This handler
        ' also fires when the button is cleared, which disables them again.
        Me.ProxySettingsGroupBox.Enabled = Me.ManualProxyRadioButton.Checked
        If Me.ManualProxyRadioButton.Checked Then
            Me.ProxyAddressTextBox.Select()
        End If
    End Sub

    ''' <summary>
    ''' Both credential radio buttons share this handler, so whichever of the pair changes, the
    ''' panel follows the specific-credential button.
    ''' </summary>
    Private Sub specificCredentialRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles specificCredentialRadioButton.CheckedChanged, defaultCredentialRadioButton.CheckedChanged
        Me.specificCredentialPanel.Enabled = Me.specificCredentialRadioButton.Checked
    End Sub

    Private Sub userNameComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles userNameComboBox.SelectedIndexChanged
        If Me.userNameComboBox.SelectedItem IsNot Nothing Then
            Dim profileCredential As NetworkCredential = CredentialStore.GetCredentialProfile(Me.userNameComboBox.SelectedItem.ToString())
        End If
    End Sub

    Private Sub profileManagerButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles profileManagerButton.Click
        Using dialog As New ProfileManagerForm
        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The list is rebuilt only when the profile manager closes with OK. Clearing it first
            ' stops names that are still present from being listed twice.
            Me.userNameComboBox.Items.Clear()

            For Each profileName As String In CredentialStore.GetProfileNames(False)
                Me.userNameComboBox.Items.Add(profileName)
            Next

        End If
        End Using
    End Sub

    Private Sub proxySettingsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Profile names must be in Items before LoadProxySettings runs, because setting a
        ' ComboBox's SelectedItem to an object not in its list selects nothing.
        For Each profileName As String In CredentialStore.GetProfileNames(False)
            userNameComboBox.Items.Add(profileName)
        Next

        ' This is Nothing only if the caller passed Nothing to the second constructor; the
        ' controls then keep their designer defaults.
        If Me._proxySettings IsNot Nothing Then
            LoadProxySettings(Me._proxySettings)
        End If
    End Sub

    ''' <summary>
    ''' Every rule is checked and each failure shows its own message box, so an empty profile name
    ''' together with an empty address gives two messages. The address is tested before the port, so
    ''' only one of those two is reported. The port is only tested for presence.
    ''' </summary>
    Private Function IsValidConfig() As Boolean
        Dim result As Boolean = True


        If ManualProxyRadioButton.Checked Then
            If String.IsNullOrEmpty(ProxyAddressTextBox.Text) Then
                MessageBox.Show("'Address' should not be empty.", "Proxy Server", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                result = False
            ElseIf String.IsNullOrEmpty(ProxyPortTextBox.Text) Then
                MessageBox.Show("'Port' should not be empty.", "Proxy Server", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                result = False
            End If
        End If


        ' This runs for every proxy kind whenever the specific-credential button is checked.
        If Me.specificCredentialRadioButton.Checked And String.IsNullOrEmpty(userNameComboBox.Text) Then
            MessageBox.Show("'User Profile' should not be empty.", "Proxy Server", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            result = False
        End If


        Return result
    End Function


    ''' <summary>
    ''' Returns True only when validation passes and both applying the proxy and writing the file
    ''' finish without an exception. An exception is logged with its message and gives False,
    ''' leaving any changes made before it in place.
    ''' </summary>
    Private Function SaveConfigurations() As Boolean
        Dim result As Boolean = True
        If Me.IsValidConfig Then
            Try
                If Me._proxySettings Is Nothing Then
                    Me._proxySettings = New HttpProxySettings
                End If
                ' For this kind the credential choice is neither read nor saved, and
                ' WebRequest.DefaultWebProxy is cleared.
                If Me.DonotProxyRadioButton.Checked Then
                    ' ExcludeInformations blanks the manual-only fields, so a stale address or
                    ' port is not saved with a non-manual kind.
                    Me._proxySettings.Kind = ProxyKind.DoNotUseProxy
                    ExcludeInformations()
                    WebRequest.DefaultWebProxy = Nothing
                ElseIf Me.IEProxySettingsRadioButton.Checked Then
                    Me._proxySettings.Kind = ProxyKind.UseBrowserSettings
                    ExcludeInformations()
                    ' The credentials below are set on this proxy object built from the system
                    ' proxy configuration.
                    WebRequest.DefaultWebProxy = WebProxy.GetDefaultProxy()
                    If Me.defaultCredentialRadioButton.Checked Then
                        Me._proxySettings.CredentialKind = ProxyCredentialKind.UseDefaultNetworkCredentialCache
                        WebRequest.DefaultWebProxy.Credentials = CredentialCache.DefaultNetworkCredentials
                    ElseIf Me.specificCredentialRadioButton.Checked Then
                        Me._proxySettings.CredentialKind = ProxyCredentialKind.UseProfile
                        ' The name comes from the combo box Text rather than SelectedItem.
                        Me._proxySettings.ProfileName = Me.userNameComboBox.Text
                        WebRequest.DefaultWebProxy.Credentials = CredentialStore.GetCredentialProfile(Me._proxySettings.ProfileName)
                    End If
                ElseIf Me.ManualProxyRadioButton.Checked Then
                    Me._proxySettings.Kind = ProxyKind.UseCustom
                    Me._proxySettings.Address = Me.ProxyAddressTextBox.Text
                    ' The port is trimmed but the address is stored exactly as typed.
                    Me._proxySettings.Port = Me.ProxyPortTextBox.Text.Trim
                    If Not String.IsNullOrEmpty(Me.ProxyExceptionTextBox.Text) Then
                        ' Semicolon-separated entries are kept untrimmed and empty ones are
                        ' included; for example "a.local;;b" yields three entries, the middle one
                        ' empty.
                        Dim values() As String = Me.ProxyExceptionTextBox.Text.Split(";"c)
                        Dim byPassList As New List(Of String)
                        For Each value As String In values
                            byPassList.Add(value)
                        Next
                        Me._proxySettings.BypassAddresses = byPassList
                    Else
                        ' An empty box stores Nothing rather than an empty list, and
                        ' LoadProxySettings treats Nothing as having no exceptions.
                        Me._proxySettings.BypassAddresses = Nothing
                    End If

                    Me._proxySettings.BypassOnLocal = Me.BypassLclAddressCheckBox.Checked
                    If Me.defaultCredentialRadioButton.Checked Then
                        Me._proxySettings.CredentialKind = ProxyCredentialKind.UseDefaultNetworkCredentialCache
                        ' CredentialKind is stored before CreateWebProxy builds the process-wide
                        ' proxy from the settings object.
                        WebRequest.DefaultWebProxy = Me._proxySettings.CreateWebProxy()
                    ElseIf Me.specificCredentialRadioButton.Checked Then
                        Me._proxySettings.CredentialKind = ProxyCredentialKind.UseProfile
                        Me._proxySettings.ProfileName = Me.userNameComboBox.Text
                        WebRequest.DefaultWebProxy = Me._proxySettings.CreateWebProxy()
                    End If
                End If


                ' The configuration folder is created on first save, so serialization has a
                ' directory to write into.
                If Not Directory.Exists(AppDataPaths.ConfigurationFolder()) Then
                    Directory.CreateDirectory(AppDataPaths.ConfigurationFolder())
                End If

                ' The settings are serialized to a file in the configuration folder, whose name
                ' comes from StringTable.
                If File.Exists(AppDataPaths.ConfigurationFolder() & StringTable.DecodeAt18652Len36()) Then
                    SettingsFileStore(Of HttpProxySettings).Serialize(Me._proxySettings, AppDataPaths.ConfigurationFolder() & StringTable.DecodeAt18652Len36())
                Else
                    SettingsFileStore(Of HttpProxySettings).Serialize(Me._proxySettings, AppDataPaths.ConfigurationFolder() & StringTable.DecodeAt18652Len36())
                End If
                result = True

            Catch ex As Exception
                ErrorLogger.GetLogger().WriteToLog(StringTable.DecodeAt18162Len14(), StringTable.DecodeAt21830Len34(), ex.Message)
                result = False
            End Try

        Else
            result = False
        End If

        Return result
    End Function

    ''' <summary>
    ''' Setting a radio button's Checked raises its CheckedChanged handler, which enables or
    ''' disables the matching controls, so no separate enabling is needed here. An exception is
    ''' logged and can leave the controls partly filled.
    ''' </summary>
    Private Sub LoadProxySettings(ByVal httpProxysettings As HttpProxySettings)
        Try
            Select Case httpProxysettings.Kind
                Case ProxyKind.DoNotUseProxy
                    DonotProxyRadioButton.Checked = True
                Case ProxyKind.UseBrowserSettings
                    IEProxySettingsRadioButton.Checked = True
                Case ProxyKind.UseCustom
                    ManualProxyRadioButton.Checked = True
                    ProxyAddressTextBox.Text = httpProxysettings.Address
                    ProxyPortTextBox.Text = httpProxysettings.Port
                    Dim proxyException As String = String.Empty
                    If httpProxysettings.BypassAddresses IsNot Nothing Then
                        For Each exceptionAddress As String In httpProxysettings.BypassAddresses
                            ' Each entry is followed by a separator from StringTable, and trailing
                            ' semicolons are trimmed off afterwards.
                            proxyException = proxyException & exceptionAddress & StringTable.DecodeAt884Len2()
                        Next
                    End If
                    ProxyExceptionTextBox.Text = proxyException.TrimEnd(";"c)
                    BypassLclAddressCheckBox.Checked = httpProxysettings.BypassOnLocal
            End Select

            Select Case httpProxysettings.CredentialKind
                Case ProxyCredentialKind.UseDefaultNetworkCredentialCache
                    defaultCredentialRadioButton.Checked = True
                Case ProxyCredentialKind.UseProfile
                    specificCredentialRadioButton.Checked = True
                    ' This selects an entry only if the name is among the profiles added in Load;
                    ' otherwise the combo box has no selection.
                    userNameComboBox.SelectedItem = httpProxysettings.ProfileName
            End Select
        Catch ex As Exception
            ErrorLogger.GetLogger().WriteToLog(StringTable.DecodeAt17756Len14(), StringTable.DecodeAt21830Len34(), ex.Message)
        End Try

        Return
    End Sub


    ''' <summary>
    ''' Resets only the manual-proxy fields and leaves the credential fields unchanged.
    ''' </summary>
    Private Sub ExcludeInformations()
        Me._proxySettings.Address = String.Empty
        Me._proxySettings.BypassAddresses = Nothing
        Me._proxySettings.Port = String.Empty
        Me._proxySettings.BypassOnLocal = False
    End Sub

End Class
End Namespace
