' A Windows Forms dialog that collects a SharePoint credential: the user types or picks a user
' name in ProfileList, enters a password, and confirms with OK. Callers set it up through the
' ICredentialDialogAdvanced properties and ShowCredentialPrompt. The password box's Tag carries a
' "CURRENTUSER" marker. Several handlers set it, Password_TextChanged clears it, and both
' UseCurrentUserContext and SaveCredential read it. On OK, ProceedSavingCredential validates the
' input, SaveCredential adds or edits a profile through Utility, and only then is DialogResult set
' to OK. The browse button opens SiteBrowserDialog and then reloads ProfileList from Utility.
Imports Pelvera.SharePoint.Remoting.UI.Utilities

Namespace CollectRequests
Partial Public Class CredentialDialog
    Implements ICredentialDialogAdvanced

#Region "Variables"

    Private _profileName As String
    Private _storeCurrentUserCredentials As Boolean
    Private _isInitialized As Boolean

#End Region

#Region "Constructor"

    Public Sub New()
        Me.InitializeComponent()
        AddHandler Me.Shown, AddressOf CredentialDialog_Shown
    End Sub

#End Region

#Region "Methods"

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Reads and writes the combo box's free text rather than its selection, so the value can be a
    ''' name that is not in the list; this same trimmed text is later validated and saved as the
    ''' profile name.
    ''' </summary>
    Public Property UserName() As String Implements ICredentialDialogAdvanced.UserName
        Get
            Return ProfileList.Text
        End Get
        Set(ByVal value As String)
            ProfileList.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the selected list item, which is Nothing when the typed text matches no
    ''' item. The setter only stores the value in _profileName and does not change the selection.
    ''' </summary>
    Public Property SelectedProfile() As String Implements ICredentialDialogAdvanced.SelectedProfile
        Get
            Return CType(ProfileList.SelectedItem, String)
        End Get
        Set(ByVal value As String)
            _profileName = value
        End Set
    End Property

    Public Property Url() As String Implements ICredentialDialogAdvanced.Url
        Get
            Return UrlTextBox.Text
        End Get
        Set(ByVal value As String)
            UrlTextBox.Text = value
        End Set
    End Property

    Public Property UseCurrentUserContext() As Boolean Implements ICredentialDialogAdvanced.UseCurrentUserContext
        Get
            Dim currentUser As String = Environment.UserDomainName & "\" & Environment.UserName
            ' Both conditions must hold. A matching name whose marker was cleared by a password
            ' edit returns False.
            If (String.Compare(currentUser, Me.ProfileList.Text, StringComparison.InvariantCultureIgnoreCase) = 0) AndAlso (String.Compare(Me.PasswordTextBox.Tag, "CURRENTUSER", StringComparison.InvariantCultureIgnoreCase) = 0) Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If (value = True) Then
                ' Text must be set before Tag, because the TextChanged handler clears Tag and
                ' would otherwise wipe the marker.
                Me.PasswordTextBox.Text = "CURRENTUSER"
                Me.PasswordTextBox.Tag = "CURRENTUSER"
            Else
                ' Clearing the text raises TextChanged, which empties Tag, so the getter then
                ' returns False.
                Me.PasswordTextBox.Text = String.Empty
            End If
        End Set
    End Property

    Public WriteOnly Property BannerText() As String Implements ICredentialDialogAdvanced.BannerText
        Set(ByVal value As String)
            BannerLabel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the title and banner for one of three cases and shows or hides the URL row. A blank
    ''' product name takes precedence over isAnonymousLogin.
    ''' </summary>
    Public Sub ShowCredentialPrompt(ByVal productName As String, ByVal productVersion As String, ByVal url As String, ByVal connectionHint As String, ByVal Optional isAnonymousLogin As Boolean=false) Implements ICredentialDialogAdvanced.ShowCredentialPrompt
        Dim tip As String = String.Empty
        If (String.IsNullOrWhiteSpace(connectionHint)) Then
            tip = "Use this account to connect to the SharePoint instance."
        Else
            tip = String.Format("Use this account to connect to \{0}.", connectionHint)
        End If
        ' With a blank product name, isAnonymousLogin is not looked at, and the generic title and
        ' banner are used.
        If (String.IsNullOrWhiteSpace(productName)) Then
            Me.Text = "Credentials for SharePoint instance"
            BannerLabel.Text = "Specify the credentials to connect to the SharePoint instance."
        Else
            If (isAnonymousLogin) Then
                Me.Text = "Credentials for " & productName
                BannerLabel.Text = String.Format("Use anonymous login to use {0} SharePoint instance.", productName)
            Else
                Me.Text = "Credentials for " & productName
                BannerLabel.Text = String.Format("Specify the credential to use to connect to the {0} SharePoint instance.", productName)
            End If
        End If
        ' The URL row is shown only when both the url and the product name are non-blank.
        If (String.IsNullOrWhiteSpace(url) OrElse String.IsNullOrWhiteSpace(productName)) Then
            UrlPanel.Visible = False
            Me.UrlTextBox.Text = String.Empty
            ' The height is 208 + 31 = 239 in both branches.
            Me.Height = 208 + 31
        Else
            UrlPanel.Visible = True
            Me.UrlTextBox.Text = url
            Me.Height = 208 + 31
        End If

    End Sub

    Public Property StoreCurrentUserCredential() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            _storeCurrentUserCredentials = value
        End Set
    End Property

#End Region

#Region "Form Events"

    Private Sub ProfileList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        ' Typing in the user name clears the password, which through TextChanged also drops the
        ' current-user marker.
        Me.PasswordTextBox.Text = ""
    End Sub

    ''' <summary>
    ''' Re-selects the item that exactly matches the current text, then puts the dialog into
    ''' current-user mode by filling the password box with the marker.
    ''' </summary>
    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        SelectStringInComboBox(Me.ProfileList, Me.ProfileList.Text)
        ' Text is set before Tag here too, so the marker survives the TextChanged handler.
        Me.PasswordTextBox.Text = "CURRENTUSER"
        Me.PasswordTextBox.Tag = "CURRENTUSER"
    End Sub

    ''' <summary>
    ''' Clears the password, which through TextChanged also removes the marker.
    ''' </summary>
    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        Me.PasswordTextBox.Text = ""
    End Sub

    Private Sub Password_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        ' Any edit to the password, including the one made by code, clears the current-user
        ' marker.
        Me.PasswordTextBox.Tag = ""
    End Sub

    Private Sub ProfileBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileBrowseButton.Click
        ' The Using block disposes the browser dialog when it closes, before the list is reloaded.
        Using wizardIns = New SiteBrowserDialog
            wizardIns.ShowDialog(Me)
        End Using
        ' The list is reloaded after the browser closes, whatever its result.
        GetCredentialProfiles()
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' OKButton has no DialogResult of its own, so the form stays open when validation fails.
        If ProceedSavingCredential() Then
            SaveCredential()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Returns False and shows a message at the first failed check, so the user sees only one
    ''' problem at a time.
    ''' </summary>
    Private Function ProceedSavingCredential() As Boolean

        ' Trimming means a name made only of spaces counts as empty and is rejected.
        Dim profileName As String = Me.ProfileList.Text.Trim

        If String.IsNullOrEmpty(profileName) Then
            System.Windows.Forms.MessageBox.Show("Username cannot be empty.", "Credential", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        If (profileName.StartsWith("\") Or profileName.EndsWith("\") Or profileName.StartsWith(".") Or profileName.EndsWith(".")) Then
            System.Windows.Forms.MessageBox.Show("The domain name cannot begin or end with a period or back slash." & _
                                                     System.Environment.NewLine & _
                                                     System.Environment.NewLine & _
                                                     "User name cannot contain following characters: /[]:;|=,+*?<>", "Credential", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        ' In current-user context the box holds "CURRENTUSER", so this check passes.
        If String.IsNullOrEmpty(Me.PasswordTextBox.Text) Then
            System.Windows.Forms.MessageBox.Show("Password cannot be empty.", "Credential", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Only selects an entry on an exact match. Setting SelectedIndex to -1 on no match keeps a
    ''' stale item from remaining selected.
    ''' </summary>
    Private Sub SelectStringInComboBox(ByVal comboBox As Windows.Forms.ComboBox, ByVal value As String)
        Try
            Dim index As Integer = comboBox.FindStringExact(value)
            ' FindStringExact returns -1 when there is no exact match, which clears the selection.
            ' Errors are logged and not rethrown.
            If (comboBox.Items.Count > 0) Then
                comboBox.SelectedIndex = index
            End If

        Catch ex As Exception
            Utility.WriteToLog("CredentialDialog", "SelectStringInComboBox", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces all items with the list from Utility. Clearing first keeps entries from being
    ''' duplicated on each reload.
    ''' </summary>
    Private Sub GetCredentialProfiles()
        Me.ProfileList.Items.Clear()
        Me.ProfileList.Items.AddRange(Utility.GetCredentialProfileList())
    End Sub

    ''' <summary>
    ''' Runs only after ProceedSavingCredential has returned True, so the name is non-empty and the
    ''' password box is non-empty.
    ''' </summary>
    Private Sub SaveCredential()
        Dim profileName As String
        ' The name is trimmed, matching the check in ProceedSavingCredential, but the password is
        ' saved exactly as typed. In current-user mode that is the literal marker text.
        profileName = Me.ProfileList.Text.Trim
        Dim password As String
        password = Me.PasswordTextBox.Text

        ' The profile is edited only when it exists and the current-user marker is absent.
        ' Otherwise, including an existing profile with the marker, it is added.
        If (Utility.DidSharePointCredentialProfileExist(profileName) AndAlso (String.Compare("CURRENTUSER", Me.PasswordTextBox.Tag, StringComparison.InvariantCultureIgnoreCase) <> 0)) Then
            Utility.EditSharePointCredentialProfile(profileName, password)
        Else
            Utility.AddSharePointCredentialProfile(profileName, password)
        End If
    End Sub


#End Region


End Class
End Namespace
