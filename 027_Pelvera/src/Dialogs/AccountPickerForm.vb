' Collects domain user account names for a caller. On OK, the form checks that a domain name was
' typed, then starts a background task. That task's status callback picks up the chosen credential
' profile and queries the domain for every user principal. Results are appended to the Accounts
' list as "DOMAIN\name" strings. The dialog result ends as OK on success, or None on failure so
' the form stays open. LoadProfileList fills the profile combo box with a default-credentials
' entry at index 0, followed by the stored profiles, and is rerun after the profile manager dialog
' closes.
Imports System.Net
Imports System.DirectoryServices.AccountManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.DocKIT


Namespace Dialogs
Public Class AccountPickerForm

    ''' <summary>
    ''' Declared WithEvents so UpdateStatusMessage is attached to whatever task sits in this field;
    ''' assigning a new task or Nothing moves or removes that handler.
    ''' </summary>
    Private WithEvents _stop As BackgroundTask = New BackgroundTask(False)

    Dim [lib] As String

    Dim currentWeb As Microsoft.SharePoint.Client.Web
    Dim total_count As Integer
    Dim success_count As Integer
    Dim taskid As Integer
    Dim user As String
    Dim security_type As RemoteObjectType = 0
    Dim security_object As Object = Nothing
    Private m_credentials As ICredentials
    Private cred As NetworkCredential = New NetworkCredential
    Private sitename As String
    Private DomainName As String
    Private IsClicked As Boolean
    Private IsShareCltr As Boolean
    Private IsSiteColl As Boolean
    Private IsFile As Boolean
    Private grdFileAccLst As New List(Of String)
    Private objinfolst As New List(Of String)
    Private drplistname As New List(Of String)
    Private itmslst As New List(Of String)
    Private grdSteamLst As New List(Of String)
    Private grdPropLst As New List(Of String)
    Private DisplayName_lst As New List(Of String)
    ''' <summary>
    ''' Exposes grdFileAccLst directly; LoadAccounts appends to it without clearing, so a second
    ''' lookup adds to entries already present.
    ''' </summary>
    Public Property Accounts() As List(Of String)
        Get
            Return grdFileAccLst
        End Get
        Set(ByVal value As List(Of String))
            grdFileAccLst = value
        End Set
    End Property

#Region "Change Management"

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            'Validation
            If String.IsNullOrEmpty(DomainNameTextBox.Text) Then
                MessageBox.Show("Kindly enter the distribution group name.", "Package Deploy Manager Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' None stops the form from closing while the domain name is empty.
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            Else
                ProcessGroupCreation(Nothing, DictionaryConstants.DISTRIBUTION_INFO)
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub ProcessGroupCreation(ByVal drid As Object, ByVal displayMessage As String)
        ' Assigning to the WithEvents field hooks UpdateStatusMessage to this new task before
        ' Start runs.
        _stop = New BackgroundTask(True, Pelvera.Windows.Application.UI.ProcessStartThreadUsage.AllThreads)
        Me.Refresh()
        _stop.Start(Me, displayMessage, drid)
        ' Clearing the field detaches the UpdateStatus handler from the task.
        _stop = Nothing
    End Sub


    Private Sub UpdateStatusMessage(ByVal sender As Object, ByVal e As ProgressEventArgs) Handles _stop.UpdateStatus
        Dim msg As String = e.StatusMessage
        ' Only the DISTRIBUTION_INFO message passed to Start by cmdOK_Click triggers the lookup;
        ' other status messages are ignored.
        If msg = DictionaryConstants.DISTRIBUTION_INFO Then
            Try
                _stop.IsStartConversion(True)
                Dim credentials As NetworkCredential = Nothing
                ' Index 0 is the default-credentials entry, so only a stored profile yields
                ' explicit credentials; if the store returns Nothing, the lookup falls back to the
                ' current user.
                If ProfileComboBox.SelectedIndex > 0 Then
                    credentials = CType(ApplicationHost.ProfileStore.GetCredentials(ProfileComboBox.Text), NetworkCredential)
                End If
                If credentials Is Nothing Then
                    LoadAccounts(Nothing, DomainNameTextBox.Text)
                Else
                    LoadAccounts(credentials, DomainNameTextBox.Text)

                End If
            Catch ex As Exception
            Finally
                ' Runs even when the lookup throws, so the conversion flag set above is always
                ' turned back off.
                _stop.IsStartConversion(False)
            End Try
        End If
    End Sub


    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Using fm As New ManageProfilesDialog()
            fm.ShowDialog(Me)
        End Using
        ' Rebuilt because profiles may have been added or removed in the dialog; this also resets
        ' the selection to default credentials.
        LoadProfileList()

    End Sub

    Private Sub LoadProfileList()
        ProfileComboBox.Items.Clear()
        ProfileComboBox.Items.Add(DictionaryConstants.DEFAULT_CREDENTIALS)
        ProfileComboBox.Items.AddRange(ApplicationHost.ProfileStore.GetStoredProfiles())
        ProfileComboBox.SelectedIndex = 0
    End Sub

    Public Sub LoadAccounts(ByVal credential As System.Net.NetworkCredential, ByVal DCName As String)
        Dim dPprinContext As PrincipalContext = Nothing
        Dim UserPrin As UserPrincipal = Nothing
        Dim GrupPrin As GroupPrincipal = Nothing
        Dim findallUser As PrincipalSearcher = Nothing
        Dim GrupPrinResult As PrincipalSearchResult(Of Principal) = Nothing
        Dim UserPrinResult As PrincipalSearchResult(Of Principal) = Nothing
        Dim findallgroup As PrincipalSearcher = Nothing

        Try
            Dim aclReader As ApplicationHost.AclReader = New ApplicationHost.AclReader()
            Dim DomanuserName As String = ""

            ' Without credentials, the context binds as the current Windows user and the prefix is
            ' that user's domain; with credentials, both the login and the prefix come from the
            ' credential, and an empty Domain leaves names unprefixed.
            If credential Is Nothing Then
                dPprinContext = New PrincipalContext(ContextType.Domain, DCName)
                DomanuserName = Environment.UserDomainName
            Else
                dPprinContext = New PrincipalContext(ContextType.Domain, DCName, credential.UserName, credential.Password)
                DomanuserName = credential.Domain
            End If

            UserPrin = New UserPrincipal(dPprinContext)
            GrupPrin = New GroupPrincipal(dPprinContext)
            findallUser = New PrincipalSearcher(UserPrin)
            UserPrinResult = findallUser.FindAll()

            findallgroup = New PrincipalSearcher(GrupPrin)

            GrupPrinResult = findallgroup.FindAll()

            ' For example, prefix "CORP" and SamAccountName "jsmith" add "CORP\jsmith".
            For Each u As UserPrincipal In UserPrinResult
                If Not String.IsNullOrEmpty(DomanuserName) Then
                    Accounts.Add(DomanuserName + "\" + u.SamAccountName)
                Else
                    Accounts.Add(u.SamAccountName)
                End If
                total_count = total_count + 1
                ' Progress is advanced once per enumerated user, matching total_count.
                _stop.UpdateCount(DictionaryConstants.DISTRIBUTION_COUNT)
            Next

            ' Setting OK closes the modal dialog; the catch sets None instead, keeping it open
            ' after the error is shown and logged.
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Package Deploy Manager Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            LoggerProvider.LogManager.GetSPLogger().WriteToLog("7", DictionaryConstants.DEFAULT_CATEGORY, ex.Message)
            Me.DialogResult = Windows.Forms.DialogResult.None
        Finally
            ' Results and searchers are released before the principals and the context they were
            ' built on, which is disposed last.
            If GrupPrinResult IsNot Nothing Then GrupPrinResult.Dispose()
            If UserPrinResult IsNot Nothing Then UserPrinResult.Dispose()
            If findallgroup IsNot Nothing Then findallgroup.Dispose()
            If findallUser IsNot Nothing Then findallUser.Dispose()
            If GrupPrin IsNot Nothing Then GrupPrin.Dispose()
            If UserPrin IsNot Nothing Then UserPrin.Dispose()
            If dPprinContext IsNot Nothing Then dPprinContext.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Filling the combo on load ensures SelectedIndex is 0 before OK can be pressed.
    ''' </summary>
    Private Sub CreateNewLibrary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadProfileList()
    End Sub

#End Region
End Class
End Namespace
