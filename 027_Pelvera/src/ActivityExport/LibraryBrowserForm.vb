' Lets the user sign in to a SharePoint site, pick one of its lists and tick the columns to
' export, then exposes the ticked columns in SelectedColumns together with the URL and user name.
' The Connect button builds credentials, and GetSPWebCollectionURL then starts the site-collection
' process on processStatusUpdater. ProcessStart branches on the process name to open the site,
' fill LibraryList, or fetch a library and fill LibraryColumnsView. Failures inside that handler
' go into the shared errorMessage field, which GetSPWebCollectionURL reads after StartProcess
' returns. Library and column loads depend on the coreRemoteSite that a connect sets up.
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports TaskWizard

Namespace ActivityExport
Partial Public Class LibraryBrowserForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that ProcessStart below is bound to its ProcessStart event. That
    ''' handler turns MarqueeStyle on at the start of each process and off when it ends.
    ''' </summary>
    Private WithEvents processStatusUpdater As New Pelvera.Windows.Application.UI.ProcessStatusUpdater(False)
    Public Property credentials As System.Net.ICredentials
    Private lock As String

    ''' <summary>
    ''' Reset to empty at the start of the site-collection process and filled from any caught
    ''' exception message, so an empty value afterwards means no error was caught.
    ''' </summary>
    Private errorMessage As String
    Private urlToConnect As String
    ''' <summary>
    ''' Nothing gives the enum's zero value; btnConnect_Click sets the real value from the combo box
    ''' index before any connection is made.
    ''' </summary>
    Private authenticationMode As RequestManagement.SPAuthenticationMode = Nothing
    Private remoteObjectType As RequestManagement.RemoteObjectType = Nothing
    ''' <summary>
    ''' Holds whatever GetObjectsFromSite returned; when remoteObjectType is SPList it is cast to a
    ''' single SPList, both when listing and when loading columns.
    ''' </summary>
    Private remoteObjectCollection As Object = Nothing
    ''' <summary>
    ''' URL of the library last chosen in LibraryList, taken from the item's Tag; the column-loading
    ''' process fetches objects for this URL.
    ''' </summary>
    Private selectedRootURL As String
    Private currentLogWriter As Pelvera.Windows.Application.Logging.IErrorLogWriter
    ''' <summary>
    ''' Nothing until OK is clicked; from then on it maps each checked column title to its type
    ''' display name.
    ''' </summary>
    Public Property SelectedColumns As Dictionary(Of String, String)
    Private _URL As String = String.Empty
    Private _IsFederatedAuthenticatedSite As Boolean = False
    Private _UserName As String = String.Empty
    Public Property URL() As String
        Get
            Return _URL
        End Get
        Set(ByVal value As String)
            _URL = value
        End Set
    End Property
    Public Property IsFederatedAuthenticatedSite() As Boolean
        Get
            Return _IsFederatedAuthenticatedSite
        End Get
        Set(ByVal value As Boolean)
            _IsFederatedAuthenticatedSite = value
        End Set
    End Property
    Public Property UserName() As String
        Get
            Return _UserName
        End Get
        Set(ByVal value As String)
            _UserName = value
        End Set
    End Property
    ''' <summary>
    ''' Despite its name, holds the index of the selected LibraryList item; Shown reselects the item
    ''' at this index.
    ''' </summary>
    Private _ListName As Integer = 0
    Public Property ListName() As Integer
        Get
            Return _ListName
        End Get
        Set(ByVal value As Integer)
            _ListName = value
        End Set
    End Property
    ''' <summary>
    ''' The first argument is stored in operationalRequestDispatcher; the other three seed the
    ''' backing fields that Load and Shown use to pre-fill the profile and URL boxes.
    ''' </summary>
    Public Sub New(ByVal thelocalOperationalRequestDispatcher As ImportModel.ContentSource, ByVal TheIsFederatedAuthenticatedSite As Boolean, ByVal TheURL As String, ByVal TheUserName As String)
        MyBase.New()
        InitializeComponent()
        Me.operationalRequestDispatcher = thelocalOperationalRequestDispatcher
        _URL = TheURL
        _IsFederatedAuthenticatedSite = TheIsFederatedAuthenticatedSite
        _UserName = TheUserName
    End Sub

    Private Function GetSPWebCollectionURL() As Boolean
        Try

            ' Whitespace-only input counts as empty, so the notice is shown and no connection is
            ' attempted.
            If Trim$(URLTextBox.Text) = "" Then
                MessageBox.Show(UiText.ProvideURLNotice, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            Cursor.Current = Cursors.WaitCursor
            If URLTextBox.Text <> "" Then
                urlToConnect = URLTextBox.Text
                ' ProcessStart handles this name by reconnecting; errorMessage then decides
                ' between showing the site's own URL and clearing both views to show the error.
                processStatusUpdater.StartProcess(Me, UiText.SiteCollectionProcess, Nothing)
                Me.Refresh()
                If errorMessage = String.Empty Then
                    ' On success the typed URL is replaced by the URL the opened site reports.
                    If coreRemoteSite IsNot Nothing Then URLTextBox.Text = coreRemoteSite.GetWebSiteURL()
                Else
                    LibraryList.Items.Clear()
                    LibraryColumnsView.Items.Clear()
                    MessageBox.Show(errorMessage, Me.Text)
                End If
                Cursor.Current = Cursors.Default
            End If
            Return URLTextBox.Text <> ""
        Catch exp As Exception

            ' Exceptions that escape the process handler are logged, the cursor is restored, both
            ' views are cleared and the message is shown, so the caller sees False.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LibraryBrowserFormLogName, UiText.LoadWebSiteCollectionLogName, exp.Message)
            Cursor.Current = Cursors.Default
            LibraryList.Items.Clear()
            LibraryColumnsView.Items.Clear()
            MessageBox.Show(exp.Message, Me.Text)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Runs the work for each named process started on processStatusUpdater. Errors are never
    ''' rethrown: each becomes errorMessage. For remoting errors the inner exception's message is
    ''' preferred, and only an ApplicationException is also logged.
    ''' </summary>
    Private Sub ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        processStatusUpdater.MarqueeStyle = True
        Try
            Select Case e.ProcessName
                Case UiText.SiteCollectionProcess
                    errorMessage = String.Empty
                    processStatusUpdater.OnProcessStatusUpdate(UiText.SiteCollectionLog)
                    ' The earlier site is disposed before a new connection replaces it, so
                    ' repeated Connect clicks do not leave old sites open.
                    If Not coreRemoteSite Is Nothing Then
                        coreRemoteSite.Dispose()
                        coreRemoteSite = Nothing
                    End If
                    ' Federated mode selects the ADFS provider and every other mode passes
                    ' Unknown; both branches use the encrypted service setting and this form as
                    ' owner.
                    If Me.authenticationMode = SPAuthenticationMode.FederatedAuthentication Then
                        siteConnection = New SharePointClientHost.SharePointConnection2(credentials, ServiceSettings.EncryptSettingValue(), Me.authenticationMode, StsProvider.ADFS, Me.FindForm)
                    Else
                        siteConnection = New SharePointClientHost.SharePointConnection2(credentials, ServiceSettings.EncryptSettingValue(), Me.authenticationMode, StsProvider.Unknown, Me.FindForm)
                    End If
                    Dim connectionMessage As String = ""
                    coreRemoteSite = siteConnection.OpenSite(urlToConnect, connectionMessage, Nothing)

                    ' When OpenSite returns Nothing, the list is disabled but errorMessage stays
                    ' empty, so the connect path reports no error and only skips the URL update.
                    If Not (coreRemoteSite Is Nothing) Then
                        remoteObjectCollection = coreRemoteSite.GetObjectsFromSite(urlToConnect, remoteObjectType)
                        LibraryList.Enabled = True
                        LoadWebSiteLibraryCollection()
                    Else
                        LibraryList.Enabled = False
                    End If
                Case UiText.LoadLibraryProcess
                    LoadWebSiteLibraryCollection()
                Case UiText.LoadLibraryColumnsProcess
                    processStatusUpdater.MarqueeStyle = True
                    processStatusUpdater.OnProcessStatusUpdate(UiText.LoadLibraryColumnsLog)
                    ' Objects are refetched for selectedRootURL before columns load, because
                    ' LoadLibraryIntoView reads remoteObjectCollection.
                    GetSPWebCollectionObjects()
                    LoadLibraryIntoView(selectedRootURL, CStr(ListName))
            End Select
        Catch exp As System.Runtime.Remoting.RemotingException
            If exp.InnerException Is Nothing Then
                errorMessage = exp.Message
            Else
                errorMessage = exp.InnerException.Message
            End If
        Catch exp As ApplicationException
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LibraryBrowserFormLogName, UiText.ProcessStartLogName, exp.Message)
            errorMessage = exp.Message
        Catch exp As Exception
            errorMessage = exp.Message
        Finally
            ' The marquee is turned off whether the process succeeded or failed.
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub
    ''' <summary>
    ''' Failures are only logged, so remoteObjectCollection keeps its previous value and the column
    ''' view then reflects that older value.
    ''' </summary>
    Private Sub GetSPWebCollectionObjects()
        Try
            remoteObjectCollection = coreRemoteSite.GetObjectsFromSite(selectedRootURL, remoteObjectType)
        Catch exp As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LibraryBrowserFormLogName, UiText.CollectionObjectsLogName, exp.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds LibraryList from the current site. For the SPList object type, the single list is
    ''' shown and selected. Otherwise every non-hidden list from GetLists is added with its URL in
    ''' Tag. Example: lists A, hidden B and C give item 0 = A and item 1 = C.
    ''' </summary>
    Private Sub LoadWebSiteLibraryCollection()
        Dim remoteSiteCollection As SPListCollection = Nothing
        LibraryList.Items.Clear()
        LibraryList.BeginUpdate()
        Try
            If Not coreRemoteSite Is Nothing Then
                ' index counts the items added since the Clear, so Items(index) is always the item
                ' just added.
                Dim index As Integer = 0
                If remoteObjectType = RequestManagement.RemoteObjectType.SPList Then
                    LibraryList.Items.Add(CType(remoteObjectCollection, SPList).GetTitle(), 0)
                    LibraryList.Items(index).Tag = CType(remoteObjectCollection, SPList).GetUrl()
                    LibraryList.Items(0).Selected = True
                    index += 1
                Else
                    remoteSiteCollection = coreRemoteSite.GetLists()
                    For Each spCollection As SPList In remoteSiteCollection
                        If Not spCollection.IsHidden() Then
                            LibraryList.Items.Add(spCollection.GetTitle(), 0)
                            LibraryList.Items(index).Tag = spCollection.GetUrl()
                            index += 1
                        End If
                    Next
                End If
            End If
        Catch exp As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LibraryBrowserFormLogName, UiText.LoadLibraryProcess, exp.Message)
        Finally
            ' EndUpdate sits in Finally so the list redraws even when loading fails partway.
            LibraryList.EndUpdate()
        End Try

    End Sub
    ''' <summary>
    ''' A Nothing or empty URL is ignored; otherwise the URL is stored for the column-loading
    ''' process, which ProcessStart runs.
    ''' </summary>
    Private Sub LoadSelectedLibrary(ByVal TheRootURL As String)
        Dim currentLibraryName As String = Nothing
        Try
            If Not String.IsNullOrEmpty(TheRootURL) Then
                selectedRootURL = TheRootURL
                processStatusUpdater.StartProcess(Me, UiText.LoadLibraryColumnsProcess, Nothing)
            End If
        Catch exp As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LibraryBrowserFormLogName, UiText.LoadLibraryLogName, exp.Message)
        End Try
    End Sub
    Private Sub LoadLibraryIntoView(ByVal theSelectedLibraryRootURL As String, ByVal theSelectedLibraryName As String)
        Try
            ' Columns are loaded only for the SPList object type; for any other type the column
            ' view is left as it was.
            If remoteObjectType = RequestManagement.RemoteObjectType.SPList Then
                selectedLibrary = CType(remoteObjectCollection, SPList)
                LoadSelectedLibraryColumns()
            End If
        Catch exp As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LibraryBrowserFormLogName, UiText.LoadLibraryIntoViewLogName, exp.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Lists the visible, writable columns of selectedLibrary as a title plus a type display name.
    ''' A column is skipped only when its type matches ContentTypeText and its internal name matches
    ''' CTIDText, both compared case-insensitively. With no library, the view is just cleared.
    ''' </summary>
    Private Function LoadSelectedLibraryColumns() As Boolean
        LibraryColumnsView.Items.Clear()
        LibraryColumnsView.BeginUpdate()
        Dim itm1 As ListViewItem
        If Not selectedLibrary Is Nothing Then
            For Each currentListColumn As SPField In selectedLibrary.GetFields()
                If (currentListColumn.IsVisible() And Not currentListColumn.IsReadOnly()) And Not (String.Equals(currentListColumn.TypeAsString(), UiText.ContentTypeText, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Equals(currentListColumn.InternalName(), UiText.CTIDText, StringComparison.InvariantCultureIgnoreCase)) Then
                    itm1 = LibraryColumnsView.Items.Add(currentListColumn.Title())
                    itm1.SubItems.Add(currentListColumn.TypeDisplayName())
                End If
            Next
        End If

        LibraryColumnsView.EndUpdate()
    End Function

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' A new dictionary is built on each click; Add throws ArgumentException if two checked
        ' columns share a title.
        SelectedColumns = New Dictionary(Of String, String)
        Dim itm As ListViewItem
        For Each itm In Me.LibraryColumnsView.CheckedItems
            SelectedColumns.Add(itm.Text, itm.SubItems(1).Text)
        Next
        ' URL and user name are copied back so the caller can read them through the public
        ' properties.
        _URL = URLTextBox.Text
        _UserName = ProfileList.Text
    End Sub

    Private Sub LibraryBrowserForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If Not String.IsNullOrEmpty(_URL) Then
            URLTextBox.Text = _URL
            If LibraryList.Items.Count > 0 Then
                ' ListName must be a valid index into LibraryList here, since it was recorded from
                ' an earlier selection.
                LibraryList.Items(ListName).Selected = True
                LibraryList.Focus()
            End If
        End If
    End Sub
    Private Sub LibraryList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LibraryList.SelectedIndexChanged
        If LibraryList.SelectedItems.Count > 0 Then
            ' Records the index for Shown to reselect later, then loads the library whose URL is
            ' in the item's Tag.
            _ListName = LibraryList.SelectedItems(0).Index
            LoadSelectedLibrary(LibraryList.SelectedItems(0).Tag.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Reloads the selected library on every key release, without updating ListName.
    ''' </summary>
    Private Sub LibraryList_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles LibraryList.KeyUp
        If LibraryList.SelectedItems.Count > 0 Then
            LoadSelectedLibrary(LibraryList.SelectedItems(0).Tag.ToString)
        End If
    End Sub

    Private Sub LibraryColumnsView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
#Region "Logon"
#Region "Click"


    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnect.Click
        Dim DomainName As String

        ' There are three credential cases, all compared case-insensitively. The current Windows
        ' user with the placeholder password uses the process's default network credentials. Any
        ' other profile with the placeholder uses that profile's stored credentials. A typed
        ' password builds a NetworkCredential after SplitUserName runs on the profile text.
        If String.Equals(ProfileList.Text, (Environment.UserDomainName & UiText.DomainNameSeparator & Environment.UserName), StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(UiText.CurrentWindowsPassword, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
            credentials = System.Net.CredentialCache.DefaultNetworkCredentials
        ElseIf String.Compare(UiText.CurrentWindowsPassword, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
            credentials = AppEnvironmentHost.ProfileHelper.GetCredentials(ProfileList.Text)
        Else
            AppEnvironmentHost.CredentialLookup.SplitUserName(ProfileList.Text, _UserName, DomainName)
            credentials = New System.Net.NetworkCredential(_UserName, PasswordTextBox.Text, DomainName)
        End If

        ' The combo index is cast straight to the enum, so the item order must match the
        ' SPAuthenticationMode values; index 0 gives the zero value.
        authenticationMode = CType(AuthenticationComboBox.SelectedIndex, RequestManagement.SPAuthenticationMode)

        GetSPWebCollectionURL()
    End Sub

#End Region

#Region "Profiles"

    Private Sub ProfileManagerButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileManagerButton.Click
        Using ProfileDialog As New SharePointConnection.CredentialManagerForm
            ProfileDialog.ShowDialog(Me)
        End Using
        ' Profiles are reloaded after the dialog closes, so any added or removed profiles appear.
        LoadProfile()

    End Sub

    Private Sub LoadProfile()

        ProfileList.Items.Clear()
        ProfileList.Items.AddRange(AppEnvironmentHost.ProfileHelper.GetProfileNames(False))

    End Sub
    Private Sub SelectListBoxItemExactMatch(ByVal listbox As System.Windows.Forms.ComboBox, ByVal SearchStr As String)
        Try
            ' FindStringExact returns -1 when no item matches, which clears the selection instead
            ' of picking an item.
            Dim index As Integer = listbox.FindStringExact(SearchStr)

            If listbox.Items.Count > 0 Then
                listbox.SelectedIndex = index
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.RemoteProfileModuleName, UiText.RemoteProfileLogName, ex.Message)
        End Try

    End Sub

    Private Sub LibraryBrowserForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadProfile()
        ' An empty name or the current Windows user selects the current user with the placeholder
        ' password; any other name is shown as given.
        If String.IsNullOrEmpty(_UserName) Or String.Equals(_UserName, Environment.UserDomainName & UiText.DomainNameSeparator & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) Then
            ProfileList.Text = Environment.UserDomainName & UiText.DomainNameSeparator & Environment.UserName
            ' Text is set before Tag because setting Text raises TextChanged, which clears Tag.
            PasswordTextBox.Text = UiText.CurrentWindowsPassword
            PasswordTextBox.Tag = UiText.DefaultPasswordTag
        Else
            ProfileList.Text = _UserName
        End If
        ' Index 0 also matches the zero value that authenticationMode starts with.
        AuthenticationComboBox.SelectedIndex = 0

    End Sub
    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        SelectListBoxItemExactMatch(ProfileList, ProfileList.Text)
        ' Text is again set before Tag so that TextChanged does not wipe the placeholder marker.
        PasswordTextBox.Text = UiText.CurrentWindowsPassword
        PasswordTextBox.Tag = UiText.DefaultPasswordTag
        URLTextBox.Tag = Nothing
    End Sub
    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        ' A committed pick from the list empties the password, so the placeholder set on index
        ' change does not survive a user's choice.
        PasswordTextBox.Text = ""
    End Sub
    Private Sub PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PasswordTextBox.TextChanged
        ' Any edit, including the programmatic ones above, clears the tag that marks the
        ' placeholder password.
        PasswordTextBox.Tag = ""
    End Sub

    Private Sub ProfileList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        ' Typing in the profile box also empties the password.
        PasswordTextBox.Text = ""
    End Sub

    Private Sub AuthenticationComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AuthenticationComboBox.SelectedIndexChanged
        ' Index 3 disables the user context panel; every other index enables it.
        If AuthenticationComboBox.SelectedIndex = 3 Then
            UserContextPanel.Enabled = False
        Else
            UserContextPanel.Enabled = True
        End If
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Supplies the encrypted setting value passed to each SharePointConnection2 that ProcessStart
    ''' creates.
    ''' </summary>
    Friend Class ServiceSettings
        Private Const RemotingDistinguishedName As String = "cn=Remoting,cn=ObjectModel,ou=ROM,O=Example Vendor,rt=RPC,rt=SOAP,rp=ManageRequest"
        Private Const SecureChannelName As String = "romsecure"
        Private Const RequestManagerName As String = "managerequest"
        Private Const Iterations As Integer = 367
        Private Const SecretKey As String = "<secret-key>"
        Private Const KeySize As Short = 256

        ''' <summary>
        ''' AES-encrypts a fixed plain-text setting, using the pass phrase, salt and init vector
        ''' from UiText, 367 derivation iterations and a key size of 256. The value is recomputed on
        ''' every call.
        ''' </summary>
        Friend Shared Function EncryptSettingValue() As String
            Return Pelvera.Windows.Application.Text.Cryptographer.AesEncrypt(UiText.ServiceSettingPlainText, UiText.ServiceSettingPassPhrase, UiText.ServiceSettingSalt, Iterations, UiText.ServiceSettingInitVector, 256)
        End Function
    End Class

End Class
End Namespace
