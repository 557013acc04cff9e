' Collects a SharePoint site URL, an authentication mode and a credential profile, and exposes the
' result through read-only properties for the caller to read once the dialog closes. On OK the URL
' is checked, the combo index is mapped to an authentication mode and STS provider, and
' credentials are built from the chosen profile except in Claims mode. On load, and again after
' the profile manager closes, the profile list is refilled with a default entry followed by the
' stored profiles. A progress reporter raises status events, and the handler brackets each
' recognised status with progress on and off; the load status also opens the site at the entered
' URL.
Imports System.Net
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace MetadataViewer

    Public Class SharePointLoginForm

#Region "Declarations"
        ''' <summary>
        ''' Declared WithEvents so that processStatusUpdater_StatusChanged receives its
        ''' StatusChanged events.
        ''' </summary>
        Private WithEvents processStatusUpdater As ProgressReporter = New ProgressReporter(False)

        Private applicationName As String

        ''' <summary>
        ''' Starts as the process's default credentials. cmdOK_Click replaces it only for indexes 0
        ''' to 2, so choosing index 3 keeps whatever value it last held.
        ''' </summary>
        Private sharePointUserToken As ICredentials = CredentialCache.DefaultCredentials
        Private ssoProvider As StsProvider = StsProvider.None
        Private authMode As SPAuthenticationMode = SPAuthenticationMode.Default
        Private isCloseDialogEnabled As Boolean
        Private isPopulatePermissionsCoreTaskDialog As Boolean
        Private populatedPopulateSitePermissions As Boolean
        Private isPopulateMetadataCoreTaskDialog As Boolean

        Private setMetaColumns As List(Of String) = New List(Of String)
        Private objSetMetaColumnsFields As List(Of String) = New List(Of String)
        Private lookupMetaColumns As List(Of String) = New List(Of String)
        Private objLookupMetaColumnsFields As List(Of String) = New List(Of String)
        Private lookupMultiMetaColumns As List(Of String) = New List(Of String)
        Private objLookupMultiMetaColumnsFields As List(Of String) = New List(Of String)
        Private permissionMetaColumns As List(Of String) = New List(Of String)

        Private metadataListColumns As Integer
        Private metadatalistRecordNum As Integer
        Private permissionListColumns As Integer

#End Region

        ''' <summary>
        ''' Both flags default to False and are only stored here.
        ''' </summary>
        Public Sub New(Optional ByVal populatePermissions As Boolean = False, Optional ByVal populateMetadata As Boolean = False)
            InitializeComponent()
            isPopulatePermissionsCoreTaskDialog = populatePermissions
            isPopulateMetadataCoreTaskDialog = populateMetadata
        End Sub

#Region "Load Export Options"

        ''' <summary>
        ''' Returns the untrimmed text, although cmdOK_Click validates the trimmed text, so a URL
        ''' typed with trailing spaces is returned with them.
        ''' </summary>
        Public ReadOnly Property SharePointUrl() As String
            Get
                Return UrlTextBox.Text
            End Get
        End Property

        Public ReadOnly Property STSProvider() As StsProvider
            Get
                Return ssoProvider
            End Get
        End Property

        Public ReadOnly Property Credentials() As ICredentials
            Get
                Return sharePointUserToken
            End Get
        End Property

        Public ReadOnly Property AuthenticationMode() As SPAuthenticationMode
            Get
                Return authMode
            End Get
        End Property

#End Region

#Region "Main Button Controls"

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            Try
                ' Because of the Trim, a URL of only spaces counts as empty.
                If String.IsNullOrEmpty(UrlTextBox.Text.Trim) Then
                    ' Setting DialogResult to None keeps the form open, so the user can correct
                    ' the empty URL.
                    Me.DialogResult = DialogResult.None
                    MessageBox.Show(ResourceStrings.Strings2.GetEmptyUrlMessage(), ResourceStrings.Strings2.GetEmptyUrlCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If

                ' The reset comes before the Select so that an index of -1, or one above 3, leaves
                ' Default mode and no provider.
                authMode = SPAuthenticationMode.Default
                ssoProvider = StsProvider.None

                ' These indexes must follow the order of the combo's items and match the index 3
                ' check in AuthenticationCombo_SelectedIndexChanged.
                Select Case AuthenticationCombo.SelectedIndex
                    Case 0
                        authMode = SPAuthenticationMode.Default
                    Case 1
                        authMode = SPAuthenticationMode.ADFS
                    Case 2
                        authMode = SPAuthenticationMode.FBA
                    Case 3
                        authMode = SPAuthenticationMode.Claims
                        ssoProvider = StsProvider.ADFS
                End Select

                ' Only modes with no STS provider read the profile. For example, index 2 gives FBA
                ' with provider None, so credentials come from ProfileCombo.Text.
                If Me.ssoProvider = StsProvider.None Then
                    Me.sharePointUserToken = AppHost.CredentialStore.CreateCredentials(ProfileCombo.Text)
                End If

            Catch ex As Exception
                ' Any failure while building credentials keeps the dialog open, shows the message
                ' and writes it to the log.
                Me.DialogResult = DialogResult.None
                MessageBox.Show(ex.Message, ResourceStrings.Strings2.GetErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Logging.LogManager.GetLogger().WriteToLog(ResourceStrings.Strings2.GetLogCategory(), ResourceStrings.Strings2.GetLogSource(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Compares the status string against three resource values. In each branch, Finally calls
        ''' ReportProgressChanged(False), so progress is switched off even when the call in the Try
        ''' throws.
        ''' </summary>
        Private Sub processStatusUpdater_StatusChanged(ByVal sender As Object, ByVal e As StatusEventArgs) Handles processStatusUpdater.StatusChanged
            Dim userState As String = e.GetStatus()
            If userState = ResourceStrings.Strings2.GetStatusCheckValue() Then
                Try
                    processStatusUpdater.ReportProgressChanged(True)
                Catch AppEx As ProcessException
                    Logging.LogManager.GetLogger().WriteToLog(ResourceStrings.Strings2.GetProcessLogCategory(), ResourceStrings.Strings2.GetProcessLogMessage(), AppEx.Message)
                Catch AppEx As System.ApplicationException
                    Logging.LogManager.GetLogger().WriteToLog(ResourceStrings.Strings2.GetProcessLogCategory(), ResourceStrings.Strings2.GetProcessLogMessage(), AppEx.Message)
                Catch ex As Exception
                    applicationName = ex.Message
                Finally
                    processStatusUpdater.ReportProgressChanged(False)
                End Try
            ElseIf userState = ResourceStrings.Strings2.GetStatusConnectValue() Then
                Try
                    processStatusUpdater.ReportProgressChanged(True)
                Catch AppEx As ProcessException
                    Logging.LogManager.GetLogger().WriteToLog(ResourceStrings.Strings2.GetProcessLogCategory(), ResourceStrings.Strings2.GetProcessLogMessage(), AppEx.Message)
                Catch AppEx As System.ApplicationException
                    Logging.LogManager.GetLogger().WriteToLog(ResourceStrings.Strings2.GetProcessLogCategory(), ResourceStrings.Strings2.GetProcessLogMessage(), AppEx.Message)
                Catch ex As Exception
                    applicationName = ex.Message
                Finally
                    processStatusUpdater.ReportProgressChanged(False)
                End Try
            ElseIf userState = ResourceStrings.Strings2.GetStatusLoadValue() Then
                Try
                    processStatusUpdater.ReportProgressChanged(True)
                    Dim ErrString As String = ""
                    ' Opens the site at the trimmed URL. Any exception is shown, logged, and stops
                    ' the dialog from closing.
                    Dim connection As SiteConnection = siteNodeFilter.OpenSite(UrlTextBox.Text.Trim(), ErrString, Nothing)
                Catch ex As Exception
                    DialogResult = DialogResult.None
                    MessageBox.Show(ex.Message, ResourceStrings.Strings2.GetLoadErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Logging.LogManager.GetLogger().WriteToLog(ResourceStrings.Strings2.GetLogCategory(), ResourceStrings.Strings2.GetLogSource(), ex.Message)
                Finally
                    processStatusUpdater.ReportProgressChanged(False)
                End Try
            End If

        End Sub

#End Region

#Region "Form Operations"
        'Unable to edit and Export the Changes in XPlica
        Private Sub SharePointLoginForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' The profiles are loaded first. Setting index 0 afterwards raises
            ' SelectedIndexChanged, which enables the profile controls.
            LoadServerProfile()
            AuthenticationCombo.SelectedIndex = 0
        End Sub

        Private Sub LoadServerProfile()
            ' Clearing first stops entries from being duplicated when the list is reloaded after
            ' browsing. The default item always sits at index 0, so selecting index 0 is valid
            ' even when no profiles are stored.
            ProfileCombo.Items.Clear()
            ProfileCombo.Items.Add(ResourceStrings.Strings2.GetDefaultProfileItem())
            ProfileCombo.Items.AddRange(AppHost.CredentialStore.GetCredentialProfiles(False))
            ProfileCombo.SelectedIndex = 0
        End Sub

        Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
            Using serverDialog As New ProfileManagerForm()
                'ADMIN-775 : Create User Profile in SharePoint Online and ADFS
                serverDialog.ShowDialog(Me)
            End Using
            ' Reloads after the manager closes so that added or removed profiles appear. As a side
            ' effect, the selection returns to the default item.
            LoadServerProfile()
        End Sub
        ' Sharepoint 2013 Changes
        Private Sub AuthenticationCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AuthenticationCombo.SelectedIndexChanged
            ' Index 3 selects Claims with the ADFS provider. cmdOK_Click does not read the profile
            ' in that mode, so the profile controls are disabled.
            If AuthenticationCombo.SelectedIndex = 3 Then
                ProfileCombo.Enabled = False
                BrowseButton.Enabled = False
                TypeLabel.Enabled = False
            Else
                ProfileCombo.Enabled = True
                BrowseButton.Enabled = True
                TypeLabel.Enabled = True
            End If

        End Sub

#End Region

    End Class
End Namespace
