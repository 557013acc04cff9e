' Collects user and group account names from an Active Directory domain controller into two public
' lists that the caller reads after the dialog closes. Clicking OK checks that a controller name
' was typed, then hands the work to a ProcessStatusUpdater, which raises ProcessStart. The handler
' takes credentials from the chosen stored profile, or none for the first entry, and calls
' ImportAccounts. ImportAccounts binds to the domain, gets a name prefix from GetDiveDomainGroup,
' then enumerates every user and group until the flag set by ProcessCancel stops the loops.
' DialogResult becomes OK when both loops end and None after an error.
Imports System
Imports System.Collections.Generic
Imports System.Security.Permissions
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports System.DirectoryServices
Imports System.Windows.Forms
Imports System.DirectoryServices.AccountManagement
Imports System.DirectoryServices.ActiveDirectory
Imports System.Net
Imports TaskWizard

Namespace SharePointConnection
Public Class UserImportForm
    ''' <summary>
    ''' Because the field is declared WithEvents, the ProcessStart and ProcessCancel handlers below
    ''' attach to whichever instance it currently holds.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(False)
    Private objCustomRegex As AppEnvironmentHost.AclHelper = New AppEnvironmentHost.AclHelper()
    Private siteCollectionLocation As String

    Private currentWeb As Microsoft.SharePoint.Client.Web

    Dim currentAttributeCount As Integer
    Private totalAttributeFieldCount As Integer
    Private totalAttributeCountPercentageRatio As Integer
    Dim selectedOperationName As String
    Dim currentObjectType As RemoteObjectType = 0
    Dim listListItems As Object = Nothing
    Private credential As System.Net.ICredentials
    Private credContainer As System.Net.NetworkCredential = New System.Net.NetworkCredential()
    Private login As String
    Private DCName As String
    ''' <summary>
    ''' The cancel handler sets this flag and the loops in ImportAccounts read it; ImportAccounts
    ''' resets it to False at the start of each import.
    ''' </summary>
    Private CancelOperation As Boolean = False
    Private IsCustomUserAdded As Boolean

    Private IsUserAdded As Boolean
    Private IsGroupAdded As Boolean
    Private IsCustomgroupAdded As Boolean
    Private listProfileUserList As List(Of String) = New List(Of String)()
    Private listProfileGroupList As List(Of String) = New List(Of String)()
    Private adUsers As List(Of String) = New List(Of String)()
    Private adGroups As List(Of String) = New List(Of String)()
    Private customusers As List(Of String) = New List(Of String)()
    Private customgroups As List(Of String) = New List(Of String)()

    ''' <summary>
    ''' Holds either a prefix, a separator and a sAMAccountName, or the bare name. ImportAccounts
    ''' only appends to it, so a second run adds to the names already present.
    ''' </summary>
    Private _UsersList As List(Of String) = New List(Of String)()

    ''' <summary>
    ''' Checking for users to add in listuserlist
    ''' </summary>
    Public Property UsersList() As List(Of String)
        Get
            Return _UsersList
        End Get
        Set(ByVal value As List(Of String))
            _UsersList = value
        End Set
    End Property

    ''' <summary>
    ''' Holds group sAMAccountNames, always without the domain prefix that user names may carry.
    ''' </summary>
    Private _GroupsList As List(Of String) = New List(Of String)()

    ''' <summary>
    ''' Checking for Groups to add in listgroupslist
    ''' </summary>
    Public Property GroupsList() As List(Of String)
        Get
            Return _GroupsList
        End Get
        Set(ByVal value As List(Of String))
            _GroupsList = value
        End Set
    End Property

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Try
            ' Setting DialogResult to None here keeps the form open, so the user can enter a
            ' controller name and try again.
            If String.IsNullOrEmpty(txtDCName.Text) Then
                MessageBox.Show(UiText.dwk(), UiText.dwl(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If
            StartFlowOfProcessing(Nothing, UiText.dwj())

        Catch ex As Exception

        End Try

    End Sub

    Private Sub StartFlowOfProcessing(ByVal obj As Object, ByVal ProcessName As String)
        ' A new updater is created for each run and set to use a new thread, and the WithEvents
        ' field attaches the handlers to this instance.
        processStatusUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.NewThread)
        Me.Refresh()
        processStatusUpdater.StartProcess(Me, ProcessName, obj)
        processStatusUpdater = Nothing
    End Sub

    Private Sub Subprocess_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

        ' Only the process name passed in from cmdOK is handled; any other name does nothing.
        Select Case e.ProcessName
            Case UiText.dwj()
                Try


                    processStatusUpdater.MarqueeStyle = True
                    Dim creden As System.Net.NetworkCredential

                    creden = Nothing

                    ' Index 0 is the placeholder entry added by FillProfileList, so it leaves
                    ' creden as Nothing and ImportAccounts binds with the current Windows
                    ' identity.
                    If (ProfileList.SelectedIndex > 0) Then
                        creden = AppEnvironmentHost.ProfileHelper.GetProfileCredential(ProfileList.Text)
                    End If


                    ImportAccounts(creden, txtDCName.Text)

                Catch ex As Exception
                    ' This handler runs off the UI thread, so the message box is shown through
                    ' Invoke on the form.
                    Me.Invoke(New ResultDelegate(Of DialogResult)(Function() MessageBox.Show(ex.Message, UiText.eyc(), MessageBoxButtons.OK, MessageBoxIcon.Error)))
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dwh(), UiText.dwi(), ex.Message)
                    Me.DialogResult = Windows.Forms.DialogResult.None
                Finally
                    ' The marquee is turned off whether the import succeeded or failed.
                    processStatusUpdater.MarqueeStyle = False
                End Try
        End Select

    End Sub

    Private Sub Subprocess_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel

        ' Only sets the flag. The loops in ImportAccounts check it before each principal, so names
        ' added before the cancel stay in the lists.
        CancelOperation = True
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Using credentialManager As CredentialManagerForm = New CredentialManagerForm()
            credentialManager.ShowDialog(Me)
        End Using
        ' The list is refilled after the credential manager closes, so profiles added or removed
        ' there show up.
        FillProfileList()
    End Sub

    Private Sub SharePointADddUserGroupForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        FillProfileList()
    End Sub
    Private Sub FillProfileList()
        ' After each refill the placeholder sits at index 0, then the stored profile names follow.
        ' Index 0 is then selected, so every refill resets the choice to no profile.
        ProfileList.Items.Clear()
        ProfileList.Items.Add(UiText.dtb())
        ProfileList.Items.AddRange(AppEnvironmentHost.ProfileHelper.GetStoredProfileNames(False))
        ProfileList.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Two contexts bind to the same controller: a PrincipalContext for the searches, and a
    ''' DirectoryContext used only to get the domain name through Domain.GetDomain. Both use the
    ''' caller's identity when cred is Nothing, or else the profile's user name and password.
    ''' </summary>
    Public Sub ImportAccounts(ByVal cred As System.Net.NetworkCredential, ByVal DName As String)
        Dim principalContext As PrincipalContext = Nothing
        Dim directoryContext As Domain = Nothing
        Dim u As UserPrincipal = Nothing
        Dim g As GroupPrincipal = Nothing
        Dim ps As PrincipalSearcher = Nothing
        Dim psg As PrincipalSearcher = Nothing
        Dim usearch As PrincipalSearchResult(Of Principal) = Nothing
        Dim gsearch As PrincipalSearchResult(Of Principal) = Nothing
        Try

            Dim objCustomRegex As AppEnvironmentHost.AclHelper = New AppEnvironmentHost.AclHelper()
            Dim principalContext1 As DirectoryContext = Nothing
            Dim domainName As String = String.Empty
            Dim gDomainName As String = ""
            CancelOperation = False
            processStatusUpdater.CanCancel = True

            If (cred Is Nothing) Then
                principalContext = New PrincipalContext(ContextType.Domain, DName)


                principalContext1 = New DirectoryContext(DirectoryContextType.DirectoryServer, DName)

                directoryContext = Domain.GetDomain(principalContext1)
                domainName = directoryContext.Name
                gDomainName = GetDiveDomainGroup(DName, "", "", domainName)

            Else

                principalContext = New PrincipalContext(ContextType.Domain, DName, cred.UserName, cred.Password)

                principalContext1 = New DirectoryContext(DirectoryContextType.DirectoryServer, DName, cred.UserName, cred.Password)

                directoryContext = Domain.GetDomain(principalContext1)

                domainName = directoryContext.Name
                gDomainName = GetDiveDomainGroup(DName, cred.UserName, cred.Password, domainName)

            End If

            ' The UserPrincipal and GroupPrincipal have no properties set, so as query-by-example
            ' filters they make the searchers match every user and every group.
            u = New UserPrincipal(principalContext)

            g = New GroupPrincipal(principalContext)

            ps = New PrincipalSearcher(u)
            psg = New PrincipalSearcher(g)


            ' perform the search
            usearch = ps.FindAll()

            gsearch = psg.FindAll()

            ' iterate over the result
            For Each foundPrincipal As UserPrincipal In usearch

                If Not CancelOperation Then

                    ' For example, if the lookup returned a prefix P, user user1 is stored as P,
                    ' the separator, then user1. If the lookup found nothing, only user1 is
                    ' stored.
                    If Not String.IsNullOrEmpty(gDomainName) Then
                        _UsersList.Add(gDomainName & UiText.cut() & foundPrincipal.SamAccountName)
                    Else
                        _UsersList.Add(foundPrincipal.SamAccountName)
                    End If
                    ' Counts users and groups together.
                    currentAttributeCount = currentAttributeCount + 1

                    processStatusUpdater.OnProcessStatusUpdate(UiText.dwf())
                Else
                    Exit For
                End If

            Next
            For Each foundGroup As GroupPrincipal In gsearch
                If Not CancelOperation Then

                    _GroupsList.Add(foundGroup.SamAccountName)
                    currentAttributeCount = currentAttributeCount + 1
                    processStatusUpdater.OnProcessStatusUpdate(UiText.dwg())
                Else
                    Exit For
                End If

            Next

            ' This line is reached after both loops end, either normally or through a cancel, so
            ' partly filled lists also return OK.
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            ' Names added before the exception stay in the lists, and None keeps the form open.
            Me.Invoke(New ResultDelegate(Of DialogResult)(Function() MessageBox.Show(ex.Message, UiText.eyc(), MessageBoxButtons.OK, MessageBoxIcon.Error)))
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dwh(), UiText.dwi(), ex.Message)
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        Finally
            ' Disposes in the reverse order of creation. Each object is checked first, because an
            ' exception can occur before later ones exist.
            If gsearch IsNot Nothing Then gsearch.Dispose()
            If usearch IsNot Nothing Then usearch.Dispose()
            If psg IsNot Nothing Then psg.Dispose()
            If ps IsNot Nothing Then ps.Dispose()
            If g IsNot Nothing Then g.Dispose()
            If u IsNot Nothing Then u.Dispose()
            If principalContext IsNot Nothing Then principalContext.Dispose()
            If directoryContext IsNot Nothing Then directoryContext.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Reads one attribute from the controller's root entry and appends it to a base LDAP path,
    ''' then binds there. It runs a subtree search filtered by the domain name and returns one
    ''' property of the first match, or an empty string. With empty usn and pwd it binds as the
    ''' current identity; otherwise it uses Secure authentication with the given credentials.
    ''' </summary>
    Private Function GetDiveDomainGroup(ByVal DName As String, ByVal usn As String, ByVal pwd As String, ByVal Domain As String) As String

        Dim tempgroupname As String = String.Empty
        Dim groupname As String = ""
        Dim domainGroupdeatils As SearchResult
        Dim DeSearchGroup As DirectorySearcher = Nothing
        Dim deGroup As DirectoryEntry = Nothing
        Dim deSearchRoot As DirectoryEntry = Nothing
        Dim Dive_LDAPPath As String = UiText.dvz()
        Try

            If String.IsNullOrEmpty(usn) AndAlso String.IsNullOrEmpty(pwd) Then
                deSearchRoot = New DirectoryEntry(String.Format(UiText.dwa(), DName))
                ' Indexing (0) requires the attribute to have at least one value. Otherwise an
                ' exception is thrown, and the caller's handler catches it.
                Dive_LDAPPath = Dive_LDAPPath & deSearchRoot.Properties(UiText.dwb())(0).ToString()
                deGroup = New DirectoryEntry(String.Format(UiText.dwc(), DName, Dive_LDAPPath))

            Else
                deSearchRoot = New DirectoryEntry(String.Format(UiText.dwa(), DName), usn, pwd, AuthenticationTypes.Secure)
                Dive_LDAPPath = Dive_LDAPPath & deSearchRoot.Properties(UiText.dwb())(0).ToString()
                deGroup = New DirectoryEntry(String.Format(UiText.dwc(), DName, Dive_LDAPPath), usn, pwd, AuthenticationTypes.Secure)
            End If

            DeSearchGroup = New DirectorySearcher(deGroup)
            DeSearchGroup.SearchScope = SearchScope.Subtree
            DeSearchGroup.PropertiesToLoad.Add(UiText.dwd())
            DeSearchGroup.Filter = String.Format(UiText.dwe(), Domain)

            ' FindOne returns Nothing when no entry matches. tempgroupname then stays empty, and
            ' ImportAccounts stores the bare user names.
            domainGroupdeatils = DeSearchGroup.FindOne
            If (domainGroupdeatils IsNot Nothing) Then
                tempgroupname = domainGroupdeatils.Properties(UiText.dwd())(0).ToString()
            End If
            Return tempgroupname
        Finally
            If DeSearchGroup IsNot Nothing Then DeSearchGroup.Dispose()
            If deGroup IsNot Nothing Then deGroup.Dispose()
            If deSearchRoot IsNot Nothing Then deSearchRoot.Dispose()
        End Try

    End Function
End Class
End Namespace
