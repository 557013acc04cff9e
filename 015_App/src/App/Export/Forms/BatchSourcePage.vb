' Collects the batch source for an export wizard: an .xlsx or .csv file, one of its sheets, and
' the credentials and authentication mode for the source site. Load pulls TaskSettings from the
' navigator and restores the file, sheet, credential profile and authentication choice into the
' controls. Changing the file fills the sheet list, and a committed sheet runs
' CheckMetaDataExists, which asks the StatusUpdater to run the reader and then shows the record
' count. Validate builds a NetworkCredential and the UserName, DomainName and Password values the
' page exposes. Save writes everything back and reads the credential Validate left, so Validate
' must run before Save whenever the password box holds the clipboard marker.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Net
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application
Imports Pelvera.SPListX
Imports Pelvera.SPListX.Exporting.Model

Namespace App.Export.Forms
Public Class BatchSourcePage

    Inherits WizardViews.WizardPageBase

    Implements WizardViews.IMetadataFileView


    ''' <summary>
    ''' Initializes a new instance of the <see cref="BatchSourcePage" /> class.
    ''' </summary>
    ''' <param name="viewName">Name of the view.</param>
    ''' <param name="settings">The task settings.</param>
    Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        ' The settings are stored before InitializeComponent so handlers raised while controls are
        ' built can already reach them. Load later replaces this reference with the navigator's
        ' TaskSettings.
        objTaskSettings = settings
        Me.InitializeComponent()
    End Sub

    Public objTaskSettings As TaskSettings

    ''' <summary>
    ''' Starts as NativeRpc and is copied from the source site in Load. Validate sets it to
    ''' Office365 when combo index 3 is chosen and to NativeRpc otherwise. Save writes it first,
    ''' then may override the provider for the chosen branch.
    ''' </summary>
    <DefaultValue(GetType(StsProvider), "NativeRpc")> _
    Dim sourceProvider As StsProvider = StsProvider.NativeRpc
    ''' <summary>
    ''' True only while cmdBrowse_Click runs. It stops the sheet handler from running a metadata
    ''' check in the middle of a browse.
    ''' </summary>
    Dim isBrowsing As Boolean = False
    Public Overrides ReadOnly Property SupportsCancel() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Overrides ReadOnly Property SupportsFinish() As Boolean
        Get
            ' Finish is offered only on the last page, where the navigator has no next view name.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property
    Public Overrides ReadOnly Property SupportsBack() As Boolean
        Get
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property
    Public Overrides ReadOnly Property SupportsNext() As Boolean
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Going back skips Validate, so a page with no file or bad credentials can still be left
    ''' backwards.
    ''' </summary>
    Public Overrides ReadOnly Property ValidateOnBack() As Boolean
        Get
            Return False
        End Get
    End Property

    Private m_strTaskType As String

    Property TaskType As String
        Get
            Return m_strTaskType
        End Get
        Set(ByVal Value As String)
            m_strTaskType = Value
        End Set
    End Property
    ''' <summary>
    ''' Every text change disables the sheet panel first. It stays disabled for empty text and for
    ''' names without the xlsx or csv extension, and Save then stores an empty sheet name. For an
    ''' accepted extension the sheet list is rebuilt from the file.
    ''' </summary>
    Private Sub txtFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        Me.SheetNamePanel.Enabled = False
        Me.EnableOrDisableShowHiddenSheetButton()
        If Trim(txtFileName.Text) = "" Then
            Return
        End If
        ' Only the file name is lowercased, so these checks match only when the extension
        ' resources are lowercase. For "Data.CSV", the lowercased "data.csv" passes the csv test.
        If Not (txtFileName.Text.ToLower.EndsWith(My.Resources.XLSXExtension)) AndAlso Not (txtFileName.Text.ToLower.EndsWith(My.Resources.CSVExtension)) Then
            cboSheetName.Items.Clear()
            MyBase.IsDirty = True
            Return
        End If
        ' The parent form is repainted before the possibly slow sheet read, and the wait cursor is
        ' shown during it.
        Me.ParentForm.Refresh()
        Me.SheetNamePanel.Enabled = True
        Cursor.Current = Cursors.WaitCursor
        PopulateSheetNames()
        Cursor.Current = Cursors.Default
        ' The combo is enabled only when the file gave at least one sheet. Setting SelectedIndex
        ' from code does not raise SelectionChangeCommitted, so the first sheet is selected here
        ' without running the metadata check.
        Me.cboSheetName.Enabled = Me.cboSheetName.Items.Count > 0
        MyBase.IsDirty = True
        If Me.cboSheetName.Enabled Then
            Me.cboSheetName.SelectedIndex = 0
            EnableOrDisableShowHiddenSheetButton()
        End If
    End Sub

    ''' <summary>
    ''' Raised only when the user commits a sheet choice. During a browse the page is marked dirty
    ''' but the check is skipped; otherwise the Clear button is enabled, the status is reset and the
    ''' file is re-read for the new sheet.
    ''' </summary>
    Private Sub cboSheetName_IndexChaged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSheetName.SelectionChangeCommitted
        MyBase.IsDirty = True
        EnableOrDisableShowHiddenSheetButton()
        If isBrowsing Then
            Return
        End If
        Try
            Me.cmdClear.Enabled = True
            StatusLabel.Text = ""
            CheckMetaDataExists()
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(My.Resources.ProcessTool, "showHiddenSheetButton_Click", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' InputBox returns an empty string on Cancel, so nothing is added then. A name already in the
    ''' list is also ignored, because Contains compares the exact text.
    ''' </summary>
    Private Sub showHiddenSheetButton_Click(sender As Object, e As EventArgs) Handles showHiddenSheetButton.Click
        Dim SheetName As String = String.Empty
        SheetName = InputBox(My.Resources.EnterSheetName, My.Resources.AddReferenceSheet)
        If Not String.IsNullOrEmpty(SheetName) And Not cboSheetName.Items.Contains(SheetName) Then
            ' A name typed in by hand becomes the selection. The check is run directly because a
            ' selection made from code raises no commit event.
            Dim index As Integer = cboSheetName.Items.Add(SheetName)
            cboSheetName.SelectedIndex = index
            CheckMetaDataExists()
        End If
    End Sub
    Private Sub LinkLabel_LinkClicked(sender As Object, e As EventArgs)
        ' Starts the manual sample page for the product by passing the page name as the argument.
        System.Diagnostics.Process.Start("http://www.product-help.example/spprodreq/", AppEnvironment.AppPaths.ProductName & "ManualSamples.htm")
    End Sub
    Private Sub ExcelHWithHistoricalVersions_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ProfileList.SelectedValueChanged
        MyBase.IsDirty = True
    End Sub
    ''' <summary>
    ''' Any key typed into the profile list clears the password box. A marker left by an earlier
    ''' stored profile therefore cannot carry over to a name typed by hand.
    ''' </summary>
    Private Sub cboSheetName_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        EnableOrDisableShowHiddenSheetButton()
        Me.PasswordTextBox.Text = ""
        MyBase.IsDirty = True
    End Sub

    ''' <summary>
    ''' When the text names a stored profile, the exact item is selected and the password box gets
    ''' the clipboard marker, tagged as an existing profile. Validate and Save then fetch the stored
    ''' password instead of using typed text.
    ''' </summary>
    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ProfileList.SelectedIndexChanged
        If AppEnvironment.CredentialHelper.ProfileExists(ProfileList.Text) Then
            SetSelectedItem(ProfileList, ProfileList.Text)
            Me.PasswordTextBox.Text = My.Resources.PelveraClipBoard
            PasswordTextBox.Tag = My.Resources.UseExistingCredentialProfile
        End If
        EnableOrDisableShowHiddenSheetButton()
        MyBase.IsDirty = True
    End Sub

    ''' <summary>
    ''' A committed profile choice empties the password box, so the marker or password from the
    ''' previous choice is not reused.
    ''' </summary>
    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ProfileList.SelectionChangeCommitted
        MyBase.IsDirty = True
        Me.PasswordTextBox.Text = ""
        EnableOrDisableShowHiddenSheetButton()
    End Sub

    ''' <summary>
    ''' While isBrowsing is set, the sheet handler skips its check. Setting txtFileName.Text below
    ''' raises TextChanged, which rebuilds the sheet list and selects the first sheet.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try
            Me.isBrowsing = True
            If ExternalMetadataFileSelectorDialog.ShowDialog = DialogResult.Cancel Then
                ' The working directory is put back to the user data path on both the Cancel path
                ' and the accept path.
                System.Environment.CurrentDirectory = AppEnvironment.AppPaths.UserAppDataPath
                Return
            End If
            System.Environment.CurrentDirectory = AppEnvironment.AppPaths.UserAppDataPath
            EnableOrDisableShowHiddenSheetButton()
            Me.Refresh()
            txtFileName.Text = ExternalMetadataFileSelectorDialog.FileName
            Me.cmdClear.Enabled = True
            StatusLabel.Text = ""
            If Me.GetControlText(Me.txtFileName) = "" Then
                CheckMetaDataExists()
                Return
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(My.Resources.ProcessTool, "cmdBrowse_Click", ex.Message)
        Finally
            ' Cleared in Finally, so Cancel or an exception never leaves sheet commits suppressed.
            Me.isBrowsing = False
        End Try
    End Sub

    ''' <summary>
    ''' The current file name (lowercased) and sheet are written into BatchOptions before the viewer
    ''' opens, so they change in the task settings even if Save never runs. The viewer shows the
    ''' count from the last metadata check.
    ''' </summary>
    Private Sub cmdViewExtractedMetadata_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdViewExtractedMetadata.Click
        Dim frmView As New ItemImport.PagedExportForm()
        objTaskSettings.BatchOptions.BatchFileName = txtFileName.Text.ToLower
        objTaskSettings.BatchOptions.BatchSheetName = cboSheetName.Text.ToString
        frmView.RecordCount = recordCount
        frmView.PagewiseReader = objTaskSettings.GetPagewiseReader
        frmView.TaskType = CType(objTaskSettings, TaskBase).TaskType
        frmView.ShowDialog()
        frmView = Nothing
        Me.FindForm.Refresh()
    End Sub

    ''' <summary>
    ''' Clearing the text raises TextChanged with empty text, which disables the sheet panel. With
    ''' the Clear and View buttons disabled, Validate refuses the page until a file is loaded again.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Me.txtFileName.Text = ""
        Me.cmdViewExtractedMetadata.Enabled = False
        Me.cmdClear.Enabled = False
        Me.cboSheetName.Items.Clear()
        StatusLabel.Text = ""
        MyBase.IsDirty = True
    End Sub

    ''' <summary>
    ''' The connection dialog can add, rename or delete profiles. The list is reloaded and the
    ''' previous text reselected afterwards; a name that no longer exists gets index -1, which
    ''' leaves nothing selected.
    ''' </summary>
    Private Sub ProfileBrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileBrowseButton.Click
        Dim credManagement As SearchResultsUI.ConnectionDialog = New SearchResultsUI.ConnectionDialog()
        credManagement.ShowDialog(Me)
        credManagement.Dispose()
        Dim LastCredentialProfile As String = ProfileList.Text
        LoadAllCredentialProfiles()
        EnableOrDisableShowHiddenSheetButton()
        SetSelectedItem(Me.ProfileList, LastCredentialProfile)
        MyBase.IsDirty = True
    End Sub

    ''' <summary>
    ''' Set by Validate. It is empty for the current-account choice (index 3) and otherwise holds
    ''' the trimmed profile text, or the value produced by the split when a password was typed.
    ''' </summary>
    Dim ipDomainUserName As String

    <[ReadOnly](True)> _
    Public ReadOnly Property UserName() As String Implements WizardViews.IMetadataFileView.UserName
        Get
            Return ipDomainUserName
        End Get
    End Property

    Dim ipDomainName As String
    <[ReadOnly](True)> _
    Public ReadOnly Property DomainName() As String Implements WizardViews.IMetadataFileView.DomainName
        Get
            Return ipDomainName
        End Get
    End Property

    ''' <summary>
    ''' Filled only when Validate takes the typed-password branch, so it keeps an older value
    ''' otherwise.
    ''' </summary>
    Dim ipPassword As String
    <[ReadOnly](True)> _
    Public ReadOnly Property Password() As String Implements WizardViews.IMetadataFileView.Password
        Get
            Return ipPassword
        End Get
    End Property

    ''' <summary>
    ''' Set by Validate and read by Save to get the stored password when the password box holds the
    ''' marker.
    ''' </summary>
    Private credential As NetworkCredential
    Public Overrides Sub Load()
        Try
            ' The page is brought to the foreground while it loads. The Finally block releases
            ' this with IntPtr.Zero.
            AppEnvironment.NativeHandles.SetForegroundWindow(Me.Handle)
            objTaskSettings = CType(Navigator, ActivityReports.ExportNavigator).TaskSettings
            ' Setting the file name raises TextChanged, which fills the sheet list. The block
            ' below can therefore find the saved sheet in it.
            txtFileName.Text = objTaskSettings.BatchOptions.BatchFileName
            sourceProvider = objTaskSettings.SourceSite.Provider

            If objTaskSettings.BatchOptions.BatchSheetName <> "" AndAlso Me.cboSheetName.Items.Count > 0 Then
                ' FindStringExact matches the whole name and returns -1 when nothing matches,
                ' which falls into the first branch and selects index 0.
                If Not Me.cboSheetName.FindStringExact(objTaskSettings.BatchOptions.BatchSheetName) >= 0 Then
                    Me.cboSheetName.SelectedIndex = 0
                Else
                    Me.cboSheetName.Text = objTaskSettings.BatchOptions.BatchSheetName
                End If
            End If
            LoadAllCredentialProfiles()
            ' Re-reads the saved file and sheet, so the record count and View button reflect the
            ' restored choice.
            If txtFileName.Text.Trim() <> String.Empty Then CheckMetaDataExists()
            ' An Office365 site always maps to combo index 3 and the current Windows account. The
            ' early Return skips the authentication mapping and profile restore, but Finally still
            ' runs.
            If sourceProvider = StsProvider.Office365 Then
                SourceAuthenticationCombo.SelectedIndex = 3
                Me.ProfileList.Text = Environment.UserDomainName & "\" & Environment.UserName
                Return
            End If
            ' Modes map to combo indices 0 to 3, the reverse of the mapping in Save. A mode not
            ' listed leaves the combo as it is.
            Select Case objTaskSettings.SourceSite.AuthenticationMode
                Case SPAuthenticationMode.Basic
                    SourceAuthenticationCombo.SelectedIndex = 0
                Case SPAuthenticationMode.OnlineWebApplicationProxy
                    SourceAuthenticationCombo.SelectedIndex = 1
                Case SPAuthenticationMode.S2SPolicy
                    SourceAuthenticationCombo.SelectedIndex = 2
                Case SPAuthenticationMode.ApplicationPoolIdentity
                    SourceAuthenticationCombo.SelectedIndex = 3
            End Select
            ' The profile is restored in one of three ways: the current account with the marker, a
            ' stored profile with the marker, or the raw user name with focus on the empty
            ' password box.
            If (objTaskSettings.SourceSite.UseCurrentlyLoggedOnUser) Then
                Me.ProfileList.Text = Environment.UserDomainName & "\" & Environment.UserName
                Me.PasswordTextBox.Text = My.Resources.PelveraClipBoard
                PasswordTextBox.Tag = My.Resources.UseExistingCredentialProfile
            ElseIf (AppEnvironment.CredentialHelper.ProfileExists(objTaskSettings.SourceSite.DomainUserName)) Then
                SetSelectedItem(Me.ProfileList, objTaskSettings.SourceSite.DomainUserName)
                Me.PasswordTextBox.Text = My.Resources.PelveraClipBoard
                PasswordTextBox.Tag = My.Resources.UseExistingCredentialProfile
            Else
                Me.ProfileList.Text = objTaskSettings.SourceSite.DomainUserName
                PasswordTextBox.Focus()
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(My.Resources.ucBatch, My.Resources.ExcepWhileLoading, ex.Message)
        Finally
            AppEnvironment.NativeHandles.SetForegroundWindow(IntPtr.Zero)
            ' The text and selection changes above mark the page dirty. The flag is reset here so
            ' a freshly loaded page starts clean.
            MyBase.IsDirty = False
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Validates this instance.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function Validate() As Boolean
        ' An empty file name is accepted only for the Excel import task type; every other type
        ' gets the file-required warning.
        If Trim(txtFileName.Text) = "" Then
            If CType(objTaskSettings, TaskBase).TaskType = My.Resources.ExcelImportTask Then Return True
            ShowWarning(Me.txtFileName, My.Resources.FileNameRequired, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        ' The Clear button is disabled after Clear and enabled by a metadata check. The View
        ' button is enabled only when the last reader load succeeded, so a file the reader rejects
        ' blocks the page.
        If Not cmdClear.Enabled Then
            ShowWarning(Me.txtFileName, My.Resources.FileNameRequired, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        If Not cmdViewExtractedMetadata.Enabled Then
            ShowWarning(Me.txtFileName, My.Resources.FileNameRequired, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        ' Both values are reset on every call, so a failed earlier attempt leaves no credential
        ' behind.
        credential = CredentialCache.DefaultCredentials
        ipDomainUserName = ""

        ' Index 3 uses the process's default credentials and accepts the page without checking any
        ' profile.
        If SourceAuthenticationCombo.SelectedIndex = 3 Then
            sourceProvider = StsProvider.Office365
            credential = System.Net.CredentialCache.DefaultCredentials
            ipDomainUserName = ""
            Return True
        End If
        sourceProvider = StsProvider.NativeRpc
        ipDomainUserName = Me.ProfileList.Text.Trim
        If String.IsNullOrEmpty(ipDomainUserName) Then
            ShowWarning(Me.ProfileList, My.Resources.ProfileEmpty, "Credential Profile", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        ' Rejects profiles with an empty domain or user part, such as "CORP\" or "@corp.com". The
        ' checks use Or, so all four are evaluated.
        If ipDomainUserName.Trim.StartsWith("\") _
            Or ipDomainUserName.Trim.EndsWith("\") _
            Or ipDomainUserName.Trim.StartsWith("@") _
            Or ipDomainUserName.Trim.EndsWith("@") Then
            ShowWarning(Me.ProfileList, My.Resources.ProfileWrong, "Credential Profile", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Else
            ' Holding the PelveraClipBoard marker in the password box means no password was
            ' typed. If the profile also equals the current Windows account (compared
            ' case-insensitively), the logged-on user's default network credentials are used.
            ' Otherwise the stored credential for that profile is fetched.
            If String.Equals(ProfileList.Text, Environment.UserDomainName & "\" & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(My.Resources.PelveraClipBoard, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                credential = CredentialCache.DefaultNetworkCredentials
            ElseIf (String.Compare(My.Resources.PelveraClipBoard, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0) Then
                credential = AppEnvironment.CredentialHelper.GetNetworkCredential(ipDomainUserName)
            Else
                ' The profile text and the two fields go to GetUserNameAndDomain before the
                ' NetworkCredential is built from the user, password and domain.
                ipPassword = PasswordTextBox.Text
                AppEnvironment.AppPaths.GetUserNameAndDomain(ProfileList.Text, ipDomainUserName, ipDomainName)
                credential = New NetworkCredential(ipDomainUserName, ipPassword, ipDomainName)
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Saves this instance.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            ' The file name and provider are written first; the branches below may override the
            ' provider.
            objTaskSettings.BatchOptions.BatchFileName = txtFileName.Text
            objTaskSettings.SourceSite.Provider = sourceProvider
            ' The sheet name is kept only when the sheet panel is enabled, which happens only for
            ' files with an xlsx or csv extension.
            If Me.SheetNamePanel.Enabled Then
                objTaskSettings.BatchOptions.BatchSheetName = cboSheetName.Text
            Else
                objTaskSettings.BatchOptions.BatchSheetName = ""
            End If
            ' Index 3 always saves the Office365 provider, the current Windows account, the
            ' ApplicationPoolIdentity mode and no saved credentials.
            If SourceAuthenticationCombo.SelectedIndex = 3 Then
                objTaskSettings.SourceSite.Provider = StsProvider.Office365
                objTaskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                objTaskSettings.SourceSite.DomainUserName = Environment.UserDomainName & "\" & Environment.UserName
                objTaskSettings.SourceSite.SaveCredentials = False
                objTaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.ApplicationPoolIdentity
            Else
                ' Basic is preset, so a selected index outside 0 to 2 still saves Basic.
                objTaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.Basic
                Select Case SourceAuthenticationCombo.SelectedIndex
                    Case 0
                        objTaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.Basic
                    Case 1
                        objTaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.OnlineWebApplicationProxy
                    Case 2
                        objTaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.S2SPolicy
                End Select
                ' The current account with the marker means the logged-on user. No profile is
                ' stored, and the settings only record the account name and the flag.
                If (String.Equals(ProfileList.Text, Environment.UserDomainName & "\" & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(My.Resources.PelveraClipBoard, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0) Then
                    objTaskSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                    objTaskSettings.SourceSite.DomainUserName = Environment.UserDomainName & "\" & Environment.UserName
                    objTaskSettings.SourceSite.SaveCredentials = False
                    objTaskSettings.SourceSite.Provider = StsProvider.NativeRpc
                Else
                    objTaskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                    objTaskSettings.SourceSite.DomainUserName = ProfileList.Text
                    objTaskSettings.SourceSite.Provider = StsProvider.NativeRpc
                    Dim ipProxyUserName As String = ProfileList.Text
                    Dim ipProxyPassword As String = PasswordTextBox.Text
                    ' The marker means no password was typed, so the password comes from the
                    ' credential that Validate fetched for this profile. Save relies on Validate
                    ' having run first.
                    If (String.Compare(My.Resources.PelveraClipBoard, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0) Then
                        ipProxyPassword = credential.Password
                    Else
                        ipProxyPassword = PasswordTextBox.Text
                    End If
                    ' The profile is updated or created with the password, so the credential
                    ' store, not the task settings, holds the password (SaveCredentials is False).
                    ' The list is then reloaded.
                    If (AppEnvironment.CredentialHelper.ProfileExists(ipProxyUserName)) Then
                        AppEnvironment.CredentialHelper.SaveProfileAttributes(ipProxyUserName, ipProxyPassword)
                    Else
                        AppEnvironment.CredentialHelper.AddProfile(ipProxyUserName, ipProxyPassword)
                    End If
                    objTaskSettings.SourceSite.SaveCredentials = False
                    LoadAllCredentialProfiles()
                End If
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(My.Resources.ucBatch, My.Resources.ucBatch_SaveError, ex.Message)
        Finally
            ' Runs even after an error is logged, so the navigator is always marked dirty and the
            ' base Save always runs.
            Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' The list is emptied before the read, so a file that cannot be read leaves no sheets and its
    ''' error is shown as a warning.
    ''' </summary>
    Private Sub PopulateSheetNames()
        Me.cboSheetName.Items.Clear()
        Try
            If txtFileName.Text.EndsWith(My.Resources.XLSXExtension, StringComparison.InvariantCultureIgnoreCase) Then
                Me.cboSheetName.Items.AddRange(AppCore.SheetReader.GetSheetNames(txtFileName.Text).ToArray())
            Else
                Me.cboSheetName.Items.AddRange(AppCore.SheetReader.GetSheetNames(txtFileName.Text).ToArray)
            End If

        Catch ex As Exception
            ShowWarning(Me.txtFileName, ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Reads loadSucceeded and recordCount straight after SetInfo returns, so it relies on SetInfo
    ''' having run the InvokeProcess handler by then. For a recordCount of 250, the status shows
    ''' "250" followed by the RecordsFound text. On failure the status is emptied and the View
    ''' button disabled.
    ''' </summary>
    Private Sub CheckMetaDataExists()
        Dim hasExternalMetadata As Boolean = False
        Cursor = Cursors.WaitCursor
        AppEnvironment.NativeHandles.SetForegroundWindow(IntPtr.Zero)
        Me.Refresh()
        processStatusUpdater.SetInfo(Me, "", Nothing)
        hasExternalMetadata = loadSucceeded
        Me.Refresh()
        AppEnvironment.NativeHandles.SetForegroundWindow(Me.Handle)
        Me.cmdViewExtractedMetadata.Enabled = hasExternalMetadata
        ' The Clear button is enabled whatever the result, so a file that failed to load can still
        ' be cleared.
        Me.cmdClear.Enabled = True
        If hasExternalMetadata Then
            Me.StatusLabel.Text = CStr(recordCount) & My.Resources.RecordsFound
        Else
            Me.StatusLabel.Text = ""
        End If
        Me.Cursor = Cursors.Default
        AppEnvironment.NativeHandles.SetForegroundWindow(IntPtr.Zero)
        Me.Refresh()

    End Sub

    Private Sub LoadAllCredentialProfiles()
        ProfileList.Items.Clear()
        ' The list is rebuilt from the credential helper's profile names each time. Callers
        ' restore the selection afterwards with SetSelectedItem.
        ProfileList.Items.AddRange(AppEnvironment.CredentialHelper.GetAllCredentialProfileNames(False))
    End Sub

    ''' <summary>
    ''' An exact match selects that item. A missing value gives index -1, which clears the
    ''' selection. On an empty list nothing is set, and any error is logged rather than thrown.
    ''' </summary>
    Private Sub SetSelectedItem(ByVal ipComboBox As ComboBox, ByVal ipValue As String)
        Try
            Dim index As Int32 = ipComboBox.FindStringExact(ipValue)
            If ipComboBox.Items.Count > 0 Then
                ipComboBox.SelectedIndex = index
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(My.Resources.ucListViewTask, My.Resources.FailedToSet, ex.Message)
        End Try
    End Sub

    Private WithEvents processStatusUpdater As New WizardViews.StatusUpdater(False)

    ''' <summary>
    ''' Written only by the InvokeProcess handler and read by CheckMetaDataExists.
    ''' </summary>
    Dim loadSucceeded As Boolean = False

    ''' <summary>
    ''' Passed to the reader during initialization. It is shown in the status label and handed to
    ''' the viewer form.
    ''' </summary>
    Dim recordCount As Int64 = 0
    Private Sub processStatusUpdater_DoProcess(ByVal sender As Object, ByVal e As WizardViews.ProgressEventArgs) Handles processStatusUpdater.InvokeProcess
        ' The flag is reset first, so an exception or an unfinished load always reads as failure.
        loadSucceeded = False
        Try
            processStatusUpdater.SetProcessTitle(My.Resources.LoadingPleaseWait)
            processStatusUpdater.EnableProgressBarWhileProcessing = True
            ' The reader receives the lowercased file name and the sheet text that the combo shows
            ' at that moment.
            loadSucceeded = objTaskSettings.GetPagewiseReader.InitializeMetadataReader(txtFileName.Text.ToLower, cboSheetName.Text.ToString, recordCount)
        Catch ex As Exception
            loadSucceeded = False
            ' Errors are shown in a message box over the updater's form rather than logged. The
            ' progress bar is turned off in Finally on both outcomes.
            MessageBox.Show(processStatusUpdater.FindForm(), ex.Message, ProcessTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            processStatusUpdater.EnableProgressBarWhileProcessing = False
        End Try
    End Sub

#Region "UI Verification"

    Private Sub Verification(ByVal sender As Object, ByVal e As System.EventArgs)
        IsDirty = True
    End Sub

#End Region
    Private Sub ShowCSVFile_Click(sender As Object, e As EventArgs) Handles ShowCSVFile.Click
        OpenyourfilenowWizard_Click(AdvancedSearchRuleWizard.BatchExportPage2.BatchFileShowCase.CSV)
    End Sub
    Private Sub ShowXLSXFile_Click(sender As Object, e As EventArgs) Handles ShowXLSXFile.Click
        OpenyourfilenowWizard_Click(AdvancedSearchRuleWizard.BatchExportPage2.BatchFileShowCase.XLSX)
    End Sub
    ''' <summary>
    ''' Writes an embedded sample (xlsx or csv) into the samples folder and then opens it with its
    ''' associated program. FileMode.Create overwrites any earlier copy, and copy errors are logged,
    ''' not shown.
    ''' </summary>
    Private Sub OpenyourfilenowWizard_Click(SampleFile As AdvancedSearchRuleWizard.BatchExportPage2.BatchFileShowCase)
        Dim csvTemplateFile As FileStream = Nothing
        Dim csvReadFile As Stream = Nothing
        Dim sampleWriter As BinaryWriter = Nothing
        Try
            If Not Directory.Exists(AppEnvironment.AppPaths.SamplesDirectory) Then
                Directory.CreateDirectory(AppEnvironment.AppPaths.SamplesDirectory)
            End If
            If SampleFile = AdvancedSearchRuleWizard.BatchExportPage2.BatchFileShowCase.XLSX Then
                csvReadFile = Assembly.GetExecutingAssembly().GetManifestResourceStream(My.Resources.csvBatchSampleXlsxFile)
                csvTemplateFile = New FileStream(AppEnvironment.AppPaths.SamplesDirectory & My.Resources.csvBatchSampleXlsxFileName, FileMode.Create, FileAccess.ReadWrite)
            ElseIf SampleFile = AdvancedSearchRuleWizard.BatchExportPage2.BatchFileShowCase.CSV Then
                csvReadFile = Assembly.GetExecutingAssembly().GetManifestResourceStream(My.Resources.CSVBatchFile)
                csvTemplateFile = New FileStream(AppEnvironment.AppPaths.SamplesDirectory & My.Resources.CSVBatchFileName, FileMode.Create, FileAccess.ReadWrite)
            End If
            sampleWriter = New BinaryWriter(csvTemplateFile)
            If (Not (sampleWriter Is Nothing)) Then
                ' In VB the array bound is inclusive, so the buffer holds 4097 bytes. The loop
                ' copies until Read returns 0 at the end of the resource stream.
                Dim streamBuffer(4096) As Byte
                Dim streamRead As Integer = csvReadFile.Read(streamBuffer, 0, streamBuffer.Length)

                While (streamRead > 0)
                    sampleWriter.Write(streamBuffer, 0, streamRead)
                    Array.Clear(streamBuffer, 0, streamBuffer.Length)
                    streamRead = csvReadFile.Read(streamBuffer, 0, streamBuffer.Length)
                End While
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(My.Resources.ucBatch, My.Resources.CsvTemplateOpenError, ex.Message)
        Finally
            ' The writer is flushed and closed before the file and resource streams, so all
            ' buffered bytes reach the file before it is opened.
            If (Not (sampleWriter Is Nothing)) Then
                sampleWriter.Flush()
                sampleWriter.Close()
                sampleWriter = Nothing
            End If
            If (Not (csvTemplateFile Is Nothing)) Then
                csvTemplateFile.Close()
                csvTemplateFile = Nothing
            End If
            If (Not (csvReadFile Is Nothing)) Then
                csvReadFile.Flush()
                csvReadFile.Close()
                csvReadFile = Nothing
            End If
        End Try
        ' The copied file is launched only if it exists in the samples folder.
        If SampleFile = AdvancedSearchRuleWizard.BatchExportPage2.BatchFileShowCase.XLSX Then
            If (IO.File.Exists(AppEnvironment.AppPaths.SamplesDirectory & My.Resources.csvBatchSampleXlsxFileName)) Then
                System.Diagnostics.Process.Start(AppEnvironment.AppPaths.SamplesDirectory & My.Resources.csvBatchSampleXlsxFileName)
            End If
        ElseIf SampleFile = AdvancedSearchRuleWizard.BatchExportPage2.BatchFileShowCase.CSV Then
            If (IO.File.Exists(AppEnvironment.AppPaths.SamplesDirectory & My.Resources.CSVBatchFileName)) Then
                System.Diagnostics.Process.Start(AppEnvironment.AppPaths.SamplesDirectory & My.Resources.CSVBatchFileName)
            End If
        End If
    End Sub
 
    Private Sub txtBatchSearchText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.IsDirty = True
    End Sub
    ''' <summary>
    ''' Index 3 uses the current Windows account, so the stored-profile panel is disabled; any other
    ''' index enables it.
    ''' </summary>
    Private Sub SourceAuthenticationCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SourceAuthenticationCombo.SelectedIndexChanged
        If SourceAuthenticationCombo.SelectedIndex = 3 Then
            SourceStoredProfilePanel.Enabled = False
        Else
            SourceStoredProfilePanel.Enabled = True
        End If
        MyBase.IsDirty = True
    End Sub
End Class
End Namespace
