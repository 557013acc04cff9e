' Implements ICredentialDialog as a Windows Forms control where the user picks or types an account
' name from the stored credential profiles and enters a password. The password box starts with a
' placeholder string, plus a matching Tag, that stands for the Windows credential. Credential
' reads the combo and password text to choose among the current user's network credential, a
' stored profile's credential and a new NetworkCredential. Any change to the password text marks
' the credential as changed. The profile list is reloaded each time a CredentialDialog opened from
' here closes.
Imports App.FieldMapping
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging

Namespace App.CredentialPrompts
Partial Public Class CredentialPromptControl
    Implements ICredentialDialog

#Region " Properties "

    ''' <summary>
    ''' The getter returns the constant False and the setter discards the assigned value.
    ''' </summary>
    Public Property UseCurrentUserContext As Boolean Implements ICredentialDialog.UseCurrentUserContext
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    '''  It will return the domain/username or username
    ''' </summary>
    ''' <remarks></remarks>
    Public Property UserName As String Implements ICredentialDialog.UserName
        Get
            Return ProfileListCombo.Text
        End Get
        Set(ByVal value As String)
            ProfileListCombo.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Reads always return True; the setter discards the assigned value.
    ''' </summary>
    Public Property StoreCurrentUserCredential As Boolean Implements ICredentialDialog.StoreCurrentUserCredential
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    Public Property CredentialChanged As Boolean Implements ICredentialDialog.CredentialChanged
        Get
            Return _credentialChanged
        End Get
        Set(ByVal value As Boolean)
            _credentialChanged = value
        End Set
    End Property

#End Region

#Region " Private Declarations "

    ''' <summary>
    ''' Set to True by any change to the password text, including the placeholder assigned on load;
    ''' callers can reset it through CredentialChanged.
    ''' </summary>
    Private _credentialChanged As Boolean = False

#End Region

#Region " Methods "

    ''' <summary>
    ''' <para>Gets the credential.</para>
    ''' <para>If credentials are specified, returns a new NetworkCredential with the specified password.</para>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Credential As System.Net.ICredentials Implements ICredentialDialog.Credential
        Get
            If UseCurrentUserContext Then
                Return System.Net.CredentialCache.DefaultCredentials
            End If

            Dim domain As String = String.Empty
            Dim pwd As String
            Dim un As String = String.Empty
            pwd = txtPassword.Text

            ' The comparison ignores case: if the combo names the signed-in account as
            ' Environment.UserDomainName\Environment.UserName and the password box still holds the
            ' placeholder, the process's own network credential is returned and no password is
            ' used.
            If String.Equals(ProfileListCombo.Text, (Environment.UserDomainName & "\" & Environment.UserName), StringComparison.InvariantCultureIgnoreCase) AndAlso (String.Compare(FormulaStrings.WindowsCredential(), txtPassword.Text, StringComparison.InvariantCultureIgnoreCase) = 0) Then
                Return System.Net.CredentialCache.DefaultNetworkCredentials
            End If

            ' This runs only after the signed-in-account check, so a placeholder password together
            ' with a name found among the stored profiles returns that profile's saved credential,
            ' while the signed-in account still gets the default credential even if a profile has
            ' the same name.
            If String.Compare(FormulaStrings.WindowsCredential(), txtPassword.Text, StringComparison.InvariantCultureIgnoreCase) = 0 And AppUtilities.CredentialProfiles.Exists(ProfileListCombo.Text) Then
                Return AppUtilities.CredentialProfiles.GetCredential(ProfileListCombo.Text)
            End If

            ' Anything else is split into user and domain; if that split fails, it logs and passes
            ' the name on as entered, with no domain, together with the entered password.
            If AppUtilities.CredentialParser.GetUserNameToCache(ProfileListCombo.Text, un, domain) Then
                Return New System.Net.NetworkCredential(un, pwd, domain)
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.CredentialLogSource(), FormulaStrings.CredentialLogMethod(), FormulaStrings.CredentialLogMessage())
                Return New System.Net.NetworkCredential(ProfileListCombo.Text, pwd)
            End If
        End Get
    End Property

    Private Sub ShowCredentialHelp(ByVal sender As Object, ByVal e As EventArgs)
        ' The dialog is shown modally and its result is ignored; the list is reloaded afterwards
        ' so that profiles added or removed in the dialog appear.
        Dim dms As New CredentialDialog
        dms.ShowDialog(Me)
        FillProfilesList()
    End Sub

    Private Function ValidationOk() As Boolean
        ' The input is trimmed first, so a name made only of spaces counts as empty.
        Dim input As String = ProfileListCombo.Text.Trim()
        ' The first separator is tested against the start and the last one against the end. For
        ' "corp\" the slash is at 4, which equals maxLength 4, so the name is rejected.
        Dim slash As Integer = input.IndexOf("\"c), amp As Integer = input.IndexOf("@"c), maxLength As Integer = input.Length - 1
        If String.IsNullOrEmpty(input) Then
            MessageBox.Show(FormulaStrings.EmptyUserNameMessage(), FormulaStrings.EmptyUserNameCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        ElseIf slash = 0 OrElse input.LastIndexOf("\"c) = maxLength OrElse amp = 0 OrElse input.LastIndexOf("@"c) = maxLength Then
            MessageBox.Show(FormulaStrings.InvalidUserNameMessage(), Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        Return True
    End Function

    Private Sub CheckSharePointServerCredentials_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Refresh()
        ' The defaults are the signed-in account and the placeholder password, the pair that
        ' Credential maps to DefaultNetworkCredentials.
        ProfileListCombo.Text = (Environment.UserDomainName & "\" & Environment.UserName)
        ' Assigning Text raises TextChanged, which blanks Tag and sets the changed flag, so Tag is
        ' set after Text to keep the placeholder marker.
        txtPassword.Text = FormulaStrings.WindowsCredential()
        txtPassword.Tag = FormulaStrings.WindowsCredentialTag()
        FillProfilesList()
    End Sub

    Private Sub SelectComboValue(ByVal combo As ComboBox, ByVal spn As String)
        Try
            Dim index As Integer
            ' FindStringExact returns -1 when no item matches, and assigning -1 clears the
            ' selection without throwing.
            index = combo.FindStringExact(spn)

            ' On an empty list the index is not applied; any exception is logged and not passed
            ' on.
            If combo.Items.Count > 0 Then
                combo.SelectedIndex = index
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.SelectComboLogSource(), FormulaStrings.SelectComboLogMethod(), ex.Message)
        End Try
    End Sub

    Private Sub FillProfilesList()
        ' Clearing the items drops the current selection, which is why ProfileBrowseButtonClick
        ' reselects its entry after this call.
        ProfileListCombo.Items.Clear()
        ProfileListCombo.Items.AddRange(AppUtilities.CredentialProfiles.GetAll(False))
    End Sub

    Private Sub OnlyMembershipCredentialVisible(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' A key press wipes the password, placeholder included, so the typed text replaces it.
        txtPassword.Text = ""
    End Sub

    Private Sub OnlyMembershipCredentialVisible(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Reselects the typed name if it matches a list entry, then restores the placeholder so
        ' that Credential resolves the name as a stored profile or as the signed-in account.
        SelectComboValue(ProfileListCombo, ProfileListCombo.Text)
        txtPassword.Text = FormulaStrings.WindowsCredential()
        ' Tag is set after Text for the same reason as on load: the TextChanged handler blanks it.
        txtPassword.Tag = FormulaStrings.WindowsCredentialTag()
    End Sub

    Private Sub OnlyMembershipCredentialVisible1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        txtPassword.Text = ""
    End Sub

    Private Sub txtPassword_Textchanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
        ' Every change, including ones made in code, clears the Tag marker and flags the
        ' credential as changed.
        txtPassword.Tag = ""
        _credentialChanged = True
    End Sub

#End Region

#Region " GUI "

    ''' <summary>
    ''' <para>Default Constructor.</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' When the control is not embedded in the main settings, it is resized to 370 by 301; the
    ''' Point is converted to a Size with the same X and Y.
    ''' </summary>
    Public Sub New(ByVal integrateAtMainSettings As Boolean)
        Me.New()

        If Not integrateAtMainSettings Then
            Me.Size = CType(New System.Drawing.Point(370, 301), System.Drawing.Size)
        End If
    End Sub

    Private Sub ProfileBrowseButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileBrowseButton.Click
        Dim dms As New CredentialDialog

        Dim rs As String
        ' On OK the dialog's UserName is reselected, otherwise the name shown before is kept; in
        ' both cases the list is rebuilt first because the dialog may have changed the profiles.
        If dms.ShowDialog(Me) = DialogResult.OK Then
            rs = dms.UserName
        Else
            rs = ProfileListCombo.Text
        End If

        FillProfilesList()
        SelectComboValue(ProfileListCombo, rs)
    End Sub

    Private Sub LoginComboSelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileListCombo.SelectedIndexChanged

    End Sub

    Private Sub LoginComboPreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ProfileListCombo.KeyDown
        ' Any key pressed in the combo closes its open drop-down list.
        ProfileListCombo.DroppedDown = False
    End Sub

#End Region

End Class
End Namespace
