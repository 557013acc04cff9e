' Reads every user and group account from a domain controller the user names, optionally binding
' with a saved credential profile, and collects the account names into two lists that callers read
' through UsersList and GroupsList. Clicking Load checks the controller name and hands the work to
' a ProcessStatusUpdater, whose ProcessStart handler reads the form's controls and calls
' DisplayAllUsers. DisplayAllUsers finds the domain's DNS name, asks GetNetbiosDomainName for the
' NetBIOS name used to prefix user names, then enumerates users and groups. On success the dialog
' result becomes OK. On failure the lists are rolled back and the dialog stays open.
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports System.DirectoryServices.ActiveDirectory
Imports Microsoft.SharePoint.Client
Imports Pelvera.XPlica
Imports System.Net
Imports Pelvera.Windows.Application
Imports System.ServiceModel
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.SharePoint.Client

Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class LoadFromDCDialog
    ''' <summary>
    ''' Declared WithEvents so the ProcessStart handler follows whichever instance is assigned here.
    ''' ShowProcessStatusDialog replaces this initial instance before each run.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    Private _connectProcessError As String
    Private _web As Web

#Region "Member variables"
    Private processindex As Integer
    Private processcount As Integer
    Private percentcomplete As Integer
    Private _url As String
    Private _objectType As RemoteObjectType = Nothing
    Private _remoteObject As Object = Nothing
    Private _credential As ICredentials
    Private Sharecredentials As New NetworkCredential
    Private _Destinationurl As String
    Private _webUrl As String

    Private _loadSourceUsers As Boolean
    Private _loadSPUsers As Boolean

    Private _loadSourcepermissions As Boolean
    Private _loadSPpermissions As Boolean

    ''' <summary>
    ''' DisplayAllUsers appends to this list and the group list and never clears them, so callers
    ''' receive everything gathered by successful loads.
    ''' </summary>
    Private _UsersList As New List(Of String)
    Private _GroupList As New List(Of String)
    Private _destinationUsersList As New List(Of String)
    Private _destinationSecurityGroupList As New List(Of String)
    Private _destinationSharePointGroupList As New List(Of String)
    Private _destinationDistributionList As New List(Of String)
    Private _defaultPermissionsList As New List(Of String)
    Private _customPermissionsList As New List(Of String)

#End Region


    ''' <summary>
    ''' Returns the live list rather than a copy. Assigning a new list makes later loads append to
    ''' it.
    ''' </summary>
    Property UsersList() As List(Of String)
        Get
            Return _UsersList
        End Get
        Set(ByVal value As List(Of String))
            _UsersList = value
        End Set
    End Property

    Property GroupsList() As List(Of String)
        Get
            Return _GroupList
        End Get
        Set(ByVal value As List(Of String))
            _GroupList = value
        End Set
    End Property

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click
        Try
            If String.IsNullOrEmpty(txtDCName.Text) Then
                MessageBox.Show("B1100130", "B1100023", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Setting None stops a modal dialog from closing when the clicked button carries a
                ' dialog result.
                Me.DialogResult = System.Windows.Forms.DialogResult.None
            Else
                ShowProcessStatusDialog(Nothing, Constants._ProcessUserLoad)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ErrorLog, "B1100023", ex.Message)
        End Try
    End Sub

    Private Sub ShowProcessStatusDialog(ByVal info As Object, ByVal processName As String)
        ' Assigning to the WithEvents field rewires ProcessStart to this new instance.
        ' StartProcess passes the process name that the handler below matches on.
        Me.processStatusUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.Separate)
        Me.Refresh()
        processStatusUpdater.StartProcess(Me, processName, info)
        ' Setting a WithEvents field to Nothing detaches its handlers from the instance used for
        ' this run.
        processStatusUpdater = Nothing
    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Select Case e.ProcessName
            Case Constants._ProcessUserLoad
                Try
                    ' Marquee style is used because the number of accounts is unknown until
                    ' enumeration ends. Finally restores it even when loading throws.
                    processStatusUpdater.MarqueeStyle = True
                    Dim profile As NetworkCredential = Nothing
                    ' This runs on the process thread, so the controls are read on the form's thread.
                    Dim selectedIndex As Integer = CInt(Me.Invoke(Function() ProfileList.SelectedIndex))
                    Dim profileName As String = CStr(Me.Invoke(Function() ProfileList.Text))
                    Dim dcName As String = CStr(Me.Invoke(Function() txtDCName.Text))
                    ' Index 0 is the Constants.Select placeholder added by LoadProfiles, so only a
                    ' real profile choice looks up a credential.
                    If selectedIndex > 0 Then
                        profile = ProfileManagerBase.GetNetworkCredential(profileName)
                    End If
                    ' With a Nothing credential, DisplayAllUsers binds as the Windows identity of
                    ' the running process.
                    If profile Is Nothing Then
                        DisplayAllUsers(Nothing, dcName)
                    Else
                        DisplayAllUsers(profile, dcName)
                    End If
                Catch ex As Exception
                    ' DisplayAllUsers handles its own failures, so this mostly catches errors from
                    ' reading the controls or fetching the profile.
                    MessageBox.Show(ex.Message, "B1100129", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ErrorLog, "B1100129", ex.Message)
                    DialogResult = System.Windows.Forms.DialogResult.None
                Finally
                    processStatusUpdater.MarqueeStyle = False
                End Try
        End Select
    End Sub

    Private Sub cmdBrowse_Click(sender As Object, e As EventArgs) Handles cmdBrowse.Click
        ' The profile manager can change the stored profiles, so the list is rebuilt after it
        ' closes. Dispose is needed because a form shown with ShowDialog is not disposed when it
        ' closes.
        Dim dialog As New ProfileManagerDialog
        dialog.ShowDialog(Me)
        dialog.Dispose()
        LoadProfiles()
    End Sub
    Private Sub LoadProfiles()
        ' Clearing first keeps repeated reloads from duplicating entries. Selecting index 0 leaves
        ' no profile chosen.
        ProfileList.Items.Clear()
        ProfileList.Items.Add(Constants.Select)
        ProfileList.Items.AddRange(ProfileManagerBase.GetProfiles(False))
        ProfileList.SelectedIndex = 0
    End Sub
    Public Sub DisplayAllUsers(ByVal Credential As NetworkCredential, ByVal dcName As String)
        Dim context As PrincipalContext = Nothing
        Dim ps As PrincipalSearcher = Nothing
        Dim psearch As PrincipalSearchResult(Of System.DirectoryServices.AccountManagement.Principal) = Nothing
        Dim pgroupseachr As PrincipalSearcher = Nothing
        Dim groupsearch As PrincipalSearchResult(Of System.DirectoryServices.AccountManagement.Principal) = Nothing
        ' The starting counts mark where this attempt's entries begin, so the Catch block can
        ' remove only those.
        Dim usersStart As Integer = _UsersList.Count
        Dim groupsStart As Integer = _GroupList.Count
        Try
            Dim dnsRoot As String = String.Empty
            Dim netbiosName As String = ""
            ' Cancellation is checked only between users. The group loop always runs to
            ' completion.
            processStatusUpdater.CanCancel = True
            If Credential Is Nothing Then
                context = New PrincipalContext(ContextType.Domain, dcName)
                ' GetDomain queries this specific server, and dom.Name is the domain's DNS name,
                ' for example "corp.example.com". That name selects the matching cross-reference
                ' entry in GetNetbiosDomainName.
                Using dom As Domain = Domain.GetDomain(New DirectoryContext(DirectoryContextType.DirectoryServer, dcName))
                    dnsRoot = dom.Name
                End Using
                netbiosName = GetNetbiosDomainName(dcName, "", "", dnsRoot)
            Else
                context = New PrincipalContext(ContextType.Domain, dcName, Credential.UserName, Credential.Password)
                Using dom As Domain = Domain.GetDomain(New DirectoryContext(DirectoryContextType.DirectoryServer, dcName, Credential.UserName, Credential.Password))
                    dnsRoot = dom.Name
                End Using
                netbiosName = GetNetbiosDomainName(dcName, Credential.UserName, Credential.Password, dnsRoot)
            End If
            ' An empty UserPrincipal or GroupPrincipal used as a query filter matches every user
            ' or group in the context.
            Dim up = New UserPrincipal(context)
            Dim gp = New GroupPrincipal(context)
            ps = New PrincipalSearcher(up)
            psearch = ps.FindAll()
            pgroupseachr = New PrincipalSearcher(gp)
            groupsearch = pgroupseachr.FindAll()
            For Each obj As UserPrincipal In psearch
                If processStatusUpdater.IsCancelRequested Then
                    Exit For
                End If
                ' With netbiosName "CORP" and SamAccountName "jdoe", the entry is "CORP", then
                ' Constants.BackSlash, then "jdoe". An empty NetBIOS name leaves the bare account
                ' name. Group names never get a prefix.
                If Not String.IsNullOrEmpty(netbiosName) Then
                    _UsersList.Add(netbiosName + Constants.BackSlash + obj.SamAccountName)
                Else
                    _UsersList.Add(obj.SamAccountName)
                End If
                ' processindex only increases and is never reset or read here.
                processindex += 1
                processStatusUpdater.OnProcessStatusUpdate(Constants.GroupUserMessage)
            Next
            For Each obj As GroupPrincipal In groupsearch
                _GroupList.Add(obj.SamAccountName)
                processindex += 1
                processStatusUpdater.OnProcessStatusUpdate(Constants.GroupMessage)
            Next
            ' Also reached after a cancel, so a partial user list is still returned as OK.
            DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            MessageBox.Show(ex.Message, "B1100124", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ErrorLog, "B1100124", ex.Message)
            ' None keeps the dialog open for a retry. Entries added by the failed attempt are
            ' removed, so a retry does not append them again.
            _UsersList.RemoveRange(usersStart, _UsersList.Count - usersStart)
            _GroupList.RemoveRange(groupsStart, _GroupList.Count - groupsStart)
            DialogResult = System.Windows.Forms.DialogResult.None
        Finally
            ' Result sets are disposed before their searchers, and the context is disposed last
            ' because the searchers were built from it.
            If groupsearch IsNot Nothing Then groupsearch.Dispose()
            If pgroupseachr IsNot Nothing Then pgroupseachr.Dispose()
            If psearch IsNot Nothing Then psearch.Dispose()
            If ps IsNot Nothing Then ps.Dispose()
            If context IsNot Nothing Then context.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads defaultNamingContext from the controller's RootDSE and appends it to
    ''' Constants.LDAPPrefix. It opens the entry built from Constants.LDAPCrossRefPrefix, then
    ''' searches it for the entry matching dnsRoot and reads its NetBIOS name property. There is no
    ''' Catch, so errors propagate to DisplayAllUsers, whose rollback handles them.
    ''' </summary>
    Private Function GetNetbiosDomainName(ByVal DCName As String, ByVal UserName As String, ByVal Password As String, ByVal dnsRoot As String) As String
        Dim netbiosName As String = String.Empty
        Dim rootDSE As DirectoryEntry = Nothing
        Dim partitions As DirectoryEntry = Nothing
        Dim searchRoot As String = Constants.LDAPPrefix
        Dim searcher As DirectorySearcher = Nothing
        Try
        ' DisplayAllUsers passes empty strings when no credential is chosen, so this branch binds
        ' as the current identity. An explicit credential binds with Secure authentication.
        If String.IsNullOrEmpty(UserName) AndAlso String.IsNullOrEmpty(Password) Then
            rootDSE = New DirectoryEntry(String.Format(Constants.LDAPPartitionPrefix, DCName))
            ' Index (0) throws when the attribute has no value. That exception also reaches the
            ' caller's Catch block.
            searchRoot += rootDSE.Properties(Constants.defaultNamingContext)(0).ToString()
            partitions = New DirectoryEntry(String.Format(Constants.LDAPCrossRefPrefix, DCName, searchRoot))
        Else
            rootDSE = New DirectoryEntry(String.Format(Constants.LDAPPartitionPrefix, DCName), UserName, Password, AuthenticationTypes.Secure)
            searchRoot += rootDSE.Properties(Constants.defaultNamingContext)(0).ToString()
            partitions = New DirectoryEntry(String.Format(Constants.LDAPCrossRefPrefix, DCName, searchRoot), UserName, Password, AuthenticationTypes.Secure)
        End If
        searcher = New DirectorySearcher(partitions) With { _
            .SearchScope = SearchScope.Subtree, _
            .Filter = String.Format(Constants.netbiosNameSearchFilter, dnsRoot) _
        }
        searcher.PropertiesToLoad.Add(Constants.netbiosNameProperty)
        Dim results As SearchResult = searcher.FindOne()
        ' FindOne returns Nothing when no entry matches, leaving the empty string, and callers
        ' then store unprefixed user names.
        If Not results Is Nothing Then
            netbiosName = results.Properties.Item(Constants.netbiosNameProperty)(0).ToString()
        End If
        Return netbiosName
        Finally
            If searcher IsNot Nothing Then searcher.Dispose()
            If partitions IsNot Nothing Then partitions.Dispose()
            If rootDSE IsNot Nothing Then rootDSE.Dispose()
        End Try
    End Function

    Private Sub LoadFromDC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Fills the profile list when the form first loads, so the placeholder is selected by
        ' default.
        LoadProfiles()
    End Sub
End Class
End Namespace
