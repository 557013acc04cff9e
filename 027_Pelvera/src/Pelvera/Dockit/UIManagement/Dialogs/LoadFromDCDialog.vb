' Lets the user name a domain controller and optionally pick a saved credential profile, then
' appends that domain's user and group account names to two string lists, which the caller reads
' back through UsersList and GroupsList. Clicking OK checks the controller name and starts a
' ProcessStatusUpdater run. Its ProcessStart handler reads the form controls through Invoke,
' resolves the profile's credential and calls DisplayAllUsers. DisplayAllUsers finds the domain's
' DNS name and NetBIOS name, then enumerates accounts, polling a stop flag that the cancel handler
' sets. DialogResult ends as OK after enumeration, or None on failure so the dialog stays open.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Net
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.DMS
Imports System.DirectoryServices.AccountManagement
Imports System.DirectoryServices
Imports ObjectFactory

Namespace Pelvera.Dockit.UIManagement.Dialogs

    Public Class LoadFromDCDialog

        ''' <summary>
        ''' Declared WithEvents so the Handles clauses below bind to whichever instance this field
        ''' currently holds.
        ''' </summary>
        Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
        Private _connectProcessError As String
        Private _web As Microsoft.SharePoint.Client.Web
        Private processindex As Integer
        Private processcount As Integer
        Private percentcomplete As Integer
        Private _url As String
        Private _ntfsAttributeReader As New NTFSAttributeReader
        Private _objectType As Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType = Nothing
        Private _remoteObject As Object = Nothing
        Private _credential As ICredentials
        Private Sharecredentials As New NetworkCredential
        Private _Destinationurl As String
        Private _webUrl As String
        ''' <summary>
        ''' Set by the cancel handler and reset at the start of each DisplayAllUsers run; both
        ''' enumeration loops check it before adding each entry.
        ''' </summary>
        Private _stopLoading As Boolean = False
        Private _loadSourceUsers As Boolean
        Private _loadSPUsers As Boolean
        Private _loadSourcepermissions As Boolean
        Private _loadSPpermissions As Boolean
        ''' <summary>
        ''' Results accumulate here across runs rather than being cleared, so a list assigned
        ''' through UsersList before the dialog is shown is appended to.
        ''' </summary>
        Private _UsersList As New List(Of String)
        ''' <summary>
        ''' Receives only group SamAccountName values, never prefixed with the NetBIOS domain name.
        ''' </summary>
        Private _groupList As New List(Of String)
        Private _destinationUsersList As New List(Of String)
        Private _destinationSecurityGroupList As New List(Of String)
        Private _destinationSharePointGroupList As New List(Of String)
        Private _destinationDistributionList As New List(Of String)
        Private _defaultPermissionsList As New List(Of String)
        Private _customPermissionsList As New List(Of String)

        Public Sub New()

            MyBase.New()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()


        End Sub

        ''' <summary>
        ''' Getter and setter hand over the list instance itself, so the caller sees entries added
        ''' later by DisplayAllUsers.
        ''' </summary>
        Public Property UsersList() As List(Of String)
            Get
                Return _UsersList
            End Get
            Set(ByVal Value As List(Of String))
                _UsersList = Value
            End Set
        End Property

        Public Property GroupsList() As List(Of String)
            Get

                Return _groupList
            End Get
            Set(ByVal Value As List(Of String))

                _groupList = Value
            End Set
        End Property
        Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
            Try
                If String.IsNullOrEmpty(txtDCName.Text) Then
                    MessageBox.Show(TextFactory.txt_571, TextFactory.txt_853, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Resetting DialogResult to None stops the OK button from closing the dialog
                    ' while the controller name is empty.
                    DialogResult = DialogResult.None
                Else
                    Me.ShowProcessStatusDialog(Nothing, TextFactory.txt_331)
                End If

            Catch ex As Exception
            End Try
        End Sub

        Private Sub ShowProcessStatusDialog(ByVal info As Object, ByVal processName As String)
            ' Assigning a WithEvents field detaches the handlers from the previous instance and
            ' attaches them to this one, so ProcessStart and ProcessCancel fire for this run.
            processStatusUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.CreateThread)
            Refresh()

            processStatusUpdater.StartProcess(Me, processName, info)
            processStatusUpdater = Nothing
        End Sub
#Region " ProcessStatusUpdater Control Events"


        ''' <summary>
        ''' Handles the process start event.
        ''' </summary>
        ''' <param name="sender">The sender.</param>
        ''' <param name="e">The <see cref="ProcessStartEventArgs" /> instance containing the event data.</param>
        Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

            ' This event handler is called when the background thread is started
            Select Case e.ProcessName
                Case TextFactory.txt_331
                    Try

                        ' Marquee mode is used because the number of accounts is not known before
                        ' the searches return; Finally turns it off even when loading fails.
                        processStatusUpdater.MarqueeStyle = True

                        Dim NC As NetworkCredential = Nothing
                        ' The handler is not on the UI thread, so each control value is read
                        ' through Invoke.
                        Dim selectedIndex As Integer = CInt(Me.Invoke(Function() ProfileList.SelectedIndex))
                        Dim profileName As String = CStr(Me.Invoke(Function() ProfileList.Text))
                        Dim dcName As String = CStr(Me.Invoke(Function() txtDCName.Text))
                        ' Index 0 is the empty profile that LoadProfiles inserts first, so only a
                        ' real profile supplies credentials; otherwise NC stays Nothing and the
                        ' directory calls run under the current process identity.
                        If selectedIndex > 0 Then

                            ' CType throws if the profile's credential is not a NetworkCredential,
                            ' and the Catch below reports that as a normal failure.
                            NC = CType(ProfileManagerBase.GetNetworkCredential(profileName), NetworkCredential)

                        End If
                        DisplayAllUsers(NC, dcName)

                    Catch ex As Exception
                        Me.Invoke(Function() MessageBox.Show(ex.Message, TextFactory.txt_220, MessageBoxButtons.OK, MessageBoxIcon.Error))
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TextFactory.txt_620, TextFactory.txt_320, ex.Message)
                        ' Keeps the dialog open so the user can change the controller name or
                        ' profile and try again.
                        DialogResult = DialogResult.None
                    Finally

                        processStatusUpdater.MarqueeStyle = False

                    End Try
            End Select

        End Sub
        Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
            ' Only raises the flag, so entries added before the next loop check stay in the lists,
            ' and DisplayAllUsers still sets DialogResult to OK once both loops exit.
            _stopLoading = True
        End Sub


#End Region


        Private Sub cmdBrowse_Click(sender As Object, e As EventArgs) Handles cmdBrowse.Click
            Dim profileDialog As ProfileManagerDialog
            profileDialog = New ProfileManagerDialog()
            Call profileDialog.ShowDialog(Me)
            profileDialog.Dispose()
            ' Reloading after the profile manager closes lets profiles added or removed there
            ' appear at once; the selection returns to the empty profile.
            LoadProfiles()
        End Sub
        ''' <summary>
        ''' Loads all the profiles.
        ''' </summary>
        Private Sub LoadProfiles()
            ProfileList.Items.Clear()

            ' Insert the empty profile
            ProfileList.Items.Add(TextFactory.txt_020)

            ' Insert the other profiles
            ProfileList.Items.AddRange(ProfileManagerBase.GetProfiles(False))
            ProfileList.SelectedIndex = 0
        End Sub

        Public Sub DisplayAllUsers(ByVal Credential As NetworkCredential, ByVal dcName As String)

            Dim sourcePrincipalContext As PrincipalContext = Nothing
            Dim UserSearch As PrincipalSearcher = Nothing
            Dim SourceUser As PrincipalSearchResult(Of Principal) = Nothing
            Dim groupSearch As PrincipalSearcher = Nothing
            Dim groups As PrincipalSearchResult(Of Principal) = Nothing
            ' Start counts let the Catch remove only this run's entries: with 3 users already
            ' listed and a failure after 5 more are added, Count is 8 and RemoveRange(3, 5) leaves
            ' the original 3.
            Dim usersStart As Integer = _UsersList.Count
            Dim groupsStart As Integer = _groupList.Count
            Try
                Dim NTFSAttributes As New NTFSAttributeReader
                Dim PathBuilder As String = String.Empty
                Dim NetbiosDomainName As String = ""

                _stopLoading = False
                ' Cancellation is enabled only after the worker has started and the stop flag is
                ' cleared, so an earlier cancel cannot end a new run.
                processStatusUpdater.CanCancel = True

                If Credential Is Nothing Then
                    sourcePrincipalContext = New PrincipalContext(ContextType.Domain, dcName)
                    ' The domain is resolved through the named controller to get its DNS name,
                    ' which GetNetbiosDomainName needs for its search filter.
                    Using dom As ActiveDirectory.Domain = ActiveDirectory.Domain.GetDomain(New ActiveDirectory.DirectoryContext(ActiveDirectory.DirectoryContextType.DirectoryServer, dcName))
                        PathBuilder = dom.Name
                    End Using
                    NetbiosDomainName = GetNetbiosDomainName(dcName, "", "", PathBuilder)

                Else
                    sourcePrincipalContext = New PrincipalContext(ContextType.Domain, dcName, Credential.UserName, Credential.Password)
                    Using dom As ActiveDirectory.Domain = ActiveDirectory.Domain.GetDomain(New ActiveDirectory.DirectoryContext(ActiveDirectory.DirectoryContextType.DirectoryServer, dcName, Credential.UserName, Credential.Password))
                        PathBuilder = dom.Name
                    End Using
                    NetbiosDomainName = GetNetbiosDomainName(dcName, Credential.UserName, Credential.Password, PathBuilder)

                End If
                ' Principals built with only a context and no property values act as
                ' query-by-example templates, so each searcher matches every user or every group
                ' in the domain.
                Dim usrPrincipal As New UserPrincipal(sourcePrincipalContext)
                Dim groupprincipal As New GroupPrincipal(sourcePrincipalContext)

                UserSearch = New PrincipalSearcher(usrPrincipal)
                SourceUser = UserSearch.FindAll()

                groupSearch = New PrincipalSearcher(groupprincipal)
                groups = groupSearch.FindAll()

                For Each User As UserPrincipal In SourceUser
                    If _stopLoading Then
                        Exit For
                    End If
                    If Not String.IsNullOrEmpty(NetbiosDomainName) Then
                        ' With a NetBIOS name each user is stored as DOMAIN\samAccountName; if the
                        ' lookup found nothing, the bare account name is stored.
                        _UsersList.Add(NetbiosDomainName + "\" + User.SamAccountName)
                    Else
                        _UsersList.Add(User.SamAccountName)
                    End If

                    ' The counter is only incremented; it feeds no displayed value in this class.
                    processindex += 1

                    processStatusUpdater.OnProcessStatusUpdate(TextFactory.txt_306)
                Next

                For Each groupname As GroupPrincipal In groups
                    If _stopLoading Then
                        Exit For
                    End If
                    _groupList.Add(groupname.SamAccountName)
                    processindex += 1

                    processStatusUpdater.OnProcessStatusUpdate(TextFactory.txt_578)

                Next
                DialogResult = DialogResult.OK

            Catch ex As Exception

                Me.Invoke(Function() MessageBox.Show(ex.Message, TextFactory.txt_220, MessageBoxButtons.OK, MessageBoxIcon.Error))

                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextFactory.txt_620, TextFactory.txt_320, ex.Message)
                ' Keeps the dialog open after a failure so the user can correct the controller or
                ' profile and retry. Entries added by the failed attempt are removed, so a retry
                ' does not append them again.
                _UsersList.RemoveRange(usersStart, _UsersList.Count - usersStart)
                _groupList.RemoveRange(groupsStart, _groupList.Count - groupsStart)
                DialogResult = DialogResult.None
            Finally
                ' Search results, searchers and the context are disposed in reverse order of
                ' creation, including after a failure partway through.
                If groups IsNot Nothing Then groups.Dispose()
                If groupSearch IsNot Nothing Then groupSearch.Dispose()
                If SourceUser IsNot Nothing Then SourceUser.Dispose()
                If UserSearch IsNot Nothing Then UserSearch.Dispose()
                If sourcePrincipalContext IsNot Nothing Then sourcePrincipalContext.Dispose()
            End Try

        End Sub

        ''' <summary>
        ''' Empty UserName and Password both select the constructors without credentials, so the
        ''' bind uses the current identity. If either one is set, both are passed with Secure
        ''' authentication. Returns an empty string when the search finds no entry.
        ''' </summary>
        Private Function GetNetbiosDomainName(ByVal DCName As String, ByVal UserName As String, ByVal Password As String, ByVal dnsRoot As String) As String

            Dim NetBiosDomain As String = String.Empty

            Dim DE As DirectoryEntry = Nothing
            Dim searchRoot As DirectoryEntry = Nothing
            Dim strSearchRoot As String = TextFactory.txt_303
            Dim Directorysearch As DirectorySearcher = Nothing

            Try

            If String.IsNullOrEmpty(UserName) AndAlso String.IsNullOrEmpty(Password) Then

                DE = New DirectoryEntry(String.Format(TextFactory.txt_179, DCName))
                ' Indexing (0) throws if the entry lacks this property; the exception reaches
                ' DisplayAllUsers, which reports it and rolls back the lists.
                strSearchRoot += DE.Properties(TextFactory.txt_629)(0).ToString()
                searchRoot = New DirectoryEntry(String.Format(TextFactory.txt_341, DCName, strSearchRoot))

            Else

                DE = New DirectoryEntry(String.Format(TextFactory.txt_179, DCName), UserName, Password, AuthenticationTypes.Secure)
                strSearchRoot += DE.Properties(TextFactory.txt_629)(0).ToString()
                searchRoot = New DirectoryEntry(String.Format(TextFactory.txt_341, DCName, strSearchRoot), UserName, Password, AuthenticationTypes.Secure)

            End If

            ' Subtree scope searches every level below the search root, and FindOne takes only the
            ' first match.
            Directorysearch = New DirectorySearcher(searchRoot) With {.SearchScope = SearchScope.Subtree}
            ' Only the property read below is loaded, so the result carries just that value.
            Directorysearch.PropertiesToLoad.Add(TextFactory.txt_836)
            Directorysearch.Filter = String.Format(TextFactory.txt_462, dnsRoot)

            Dim result As SearchResult = Directorysearch.FindOne

            If result IsNot Nothing Then
                NetBiosDomain = result.Properties(TextFactory.txt_836)(0).ToString()
            End If

            Return NetBiosDomain
            Finally
                ' Disposal runs in the Finally block, so the search objects and directory entries
                ' are released even when a property read or the search throws.
                If Directorysearch IsNot Nothing Then Directorysearch.Dispose()
                If searchRoot IsNot Nothing Then searchRoot.Dispose()
                If DE IsNot Nothing Then DE.Dispose()
            End Try
        End Function


        Private Sub LoadFromDC_Load(sender As Object, e As EventArgs) Handles Me.Load
            ' Fills the profile list when the form opens, so the empty profile is selected by
            ' default.
            LoadProfiles()
        End Sub

    End Class
End Namespace
