' Collects a batch file (Excel or CSV) and a sheet, counts the file's records through the task's
' pagewise reader, and gathers the credentials used for the source site. Load takes the
' TaskSettings from the ExportNavigator, fills the controls and profile list, and runs an
' extraction when a file name is already stored. Changing the file, the sheet or a hidden sheet
' reruns GetExtractedMetadata, which raises processStatusUpdater's UserAction.
' GenerateFileMetadataInfo then sets extractionSucceeded and recordCount. Validate requires a
' successful extraction and builds the credential field. Save writes everything back and reads
' that credential, so Validate must run before Save.
Imports Pelvera.SPListX
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.Windows.Application
Imports System.IO
Imports System.Net
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports AppCore
Imports Logging
Imports CredentialStore = ConfigHelpers.CredentialStore

Namespace AdvancedSearchRuleWizard
Partial Public Class BatchExportPage2
    Implements WizardViews.IMetadataFileView

    ''' <summary>
    ''' Because XLSX has the same value as XLS, passing either one takes the workbook branch in
    ''' ShowBatchFileSample.
    ''' </summary>
    Public Enum BatchFileShowCase
        CSV
        XLS
        ' The batch source page (App.Export.Forms.BatchSourcePage) names the workbook sample so.
        XLSX = XLS
    End Enum

    ''' <summary>
    ''' Load replaces this with the TaskSettings held by the ExportNavigator, so the constructor's
    ''' argument is used only before Load runs.
    ''' </summary>
    Private taskSettings As TaskSettings
    ''' <summary>
    ''' Taken from SourceSite in Load, recomputed from the online check box in Validate, and written
    ''' back to SourceSite in Save.
    ''' </summary>
    Private sourceProvider As StsProvider = StsProvider.WindowsAD
    ''' <summary>
    ''' While cmdBrowse_Click runs, cboSheetName_SelectionChangeCommitted skips its extraction,
    ''' because the browse handler runs GetExtractedMetadata itself.
    ''' </summary>
    Private isBrowsing As Boolean = False
    ''' <summary>
    ''' Exposed through IMetadataFileView and filled by Validate. m_password and m_domainName are
    ''' only set on the branch where a password was typed.
    ''' </summary>
    Private m_userName As String
    Private m_domainName As String
    Private m_password As String
    ''' <summary>
    ''' Built by Validate and read again by Save when the password box holds the DummyPassword
    ''' marker.
    ''' </summary>
    Private credential As NetworkCredential
    ''' <summary>
    ''' Passed to InitializeBatchInfo together with the file and sheet. It is then shown in the
    ''' status label and handed to the viewer form.
    ''' </summary>
    Private recordCount As Long = 0

    Public Sub New(ByVal id As String, ByVal batchTaskSettings As TaskSettings)
        MyBase.New(id)
        taskSettings = batchTaskSettings
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Overrides ReadOnly Property SupportsCancel() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish is offered only on the last page, where the navigator has no next view name.
    ''' </summary>
    Public Overrides ReadOnly Property SupportsFinish() As Boolean
        Get
            Return (Navigator.NextViewName = String.Empty)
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
    ''' Going back skips Validate, so the user can leave this page with no file or an unextracted
    ''' file.
    ''' </summary>
    Public Overrides ReadOnly Property ValidateOnBack() As Boolean
        Get
            Return False
        End Get
    End Property

    Property TaskType As String

    ''' <summary>
    ''' Any edit disables the sheet panel first. Only names ending in the Excel or CSV extension get
    ''' their sheets listed; for example, a name ending in .txt clears the sheet list and leaves the
    ''' panel disabled.
    ''' </summary>
    Private Sub txtBatchFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        SheetNamePanel.Enabled = False
        CommonFields()
        If Trim(txtFileName.Text) = "" Then Exit Sub

        If (Not (txtFileName.Text.ToLower().EndsWith(Constants.Common.ExcelExtension) OrElse txtFileName.Text.ToLower().EndsWith(Constants.Common.CsvExtension))) Then
            cboSheetName.Items.Clear()
            Me.IsDirty = True
            Exit Sub
        End If

        ' Repaints the parent form before the sheet read, which may be slow, so the enabled panel
        ' is visible while the wait cursor shows.
        Me.ParentForm.Refresh()
        SheetNamePanel.Enabled = True
        Cursor.Current = Cursors.WaitCursor
        PopulateSheetNamesToList()
        Cursor.Current = Cursors.Default
        ' The combo is enabled only when the reader returned at least one sheet. Setting
        ' SelectedIndex in code does not raise SelectionChangeCommitted, so no extraction starts
        ' here.
        cboSheetName.Enabled = cboSheetName.Items.Count > 0
        Me.IsDirty = True
        If cboSheetName.Enabled Then
            cboSheetName.SelectedIndex = 0
            CommonFields()
        End If
    End Sub

    ''' <summary>
    ''' Raised only by a user pick. An extraction failure is written to the log and is not shown to
    ''' the user.
    ''' </summary>
    Private Sub cboSheetName_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSheetName.SelectionChangeCommitted
        Me.IsDirty = True
        CommonFields()
        If Not isBrowsing Then
            Try
                cmdClear.Enabled = True
                StatusLabel.Text = ""
                GetExtractedMetadata()
            Catch ex As Exception
                LogProvider.Instance.WriteToLog(Constants.Module.ModuleBatch, Constants.Common.ActionSelectSheet, ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Lets the user enter a sheet name that the sheet list does not contain. A cancelled or empty
    ''' InputBox, or a name already in the list by exact match, changes nothing. Otherwise the name
    ''' is appended, selected and extracted.
    ''' </summary>
    Private Sub showHiddenSheetButton_Click(sender As Object, e As EventArgs) Handles showHiddenSheetButton.Click
        Dim inputSheetName As String = String.Empty
        inputSheetName = InputBox(Constants.Common.ShowHiddenSheetMessage, Constants.Common.ShowHiddenSheet)
        If Not String.IsNullOrEmpty(inputSheetName) And Not cboSheetName.Items.Contains(inputSheetName) Then
            Dim selection As Integer
            selection = cboSheetName.Items.Add(inputSheetName)
            cboSheetName.SelectedIndex = selection
            GetExtractedMetadata()
        End If
    End Sub

    ''' <summary>
    ''' Opens the help viewer at the topic about importing metadata from an Excel or CSV file.
    ''' </summary>
    Private Sub tollTipSeeDocument_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Process.Start(Constants.Common.VlexRoboHelpFile, AppPaths.RoboHelpPath & Constants.Common.CSVExcelAppendingAnnotationImportMetadataFromXLorCSVFile)
    End Sub

    Private Sub ProfileList_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedValueChanged
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Typing in the profile combo means a different user, so any password or marker in the box is
    ''' dropped.
    ''' </summary>
    Private Sub ProfileList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        CommonFields()
        PasswordTextBox.Text = ""
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' Handles both EnabledChanged and CheckedChanged, so the credential controls follow the option
    ''' whenever either of them changes.
    ''' </summary>
    Private Sub UseStoredProfileOptionCheckedChange(ByVal sender As System.Object, ByVal e As EventArgs) Handles UseStoredProfileOption.EnabledChanged, UseStoredProfileOption.CheckedChanged
        Dim mode As Boolean = UseStoredProfileOption.Checked

        UserNameLabel.Enabled = mode
        PasswordLabel.Enabled = mode
        PasswordTextBox.Enabled = mode
        ProfileBrowseButton.Enabled = mode
        ProfileList.Enabled = mode
        ExampleLabel.Enabled = mode
        CommonFields()
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' When the text is a stored target (IsVPath), the matching item is selected and the
    ''' DummyPassword marker goes into both Text and Tag. Validate and Save then treat the entry as
    ''' a stored credential instead of a typed password.
    ''' </summary>
    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        If CredentialStore.IsVPath(ProfileList.Text) Then
            SelectItemInCombo(ProfileList, ProfileList.Text)
            PasswordTextBox.Text = Constants.Common.DummyPassword
            PasswordTextBox.Tag = Constants.Common.DummyPassword
        End If
        CommonFields()
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' A user pick from the list clears the password box. The marker comes back only through the
    ''' IsVPath branch of SelectedIndexChanged.
    ''' </summary>
    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        Me.IsDirty = True
        PasswordTextBox.Text = ""
        CommonFields()
    End Sub

    ''' <summary>
    ''' The current directory is restored on both outcomes, because the file dialog can change it.
    ''' The Exit Sub inside Try still runs the Finally block, so isBrowsing is always reset.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try
            isBrowsing = True
            If (ExternalMetadataFileSelectorDialog.ShowDialog() = DialogResult.Cancel) Then
                System.Environment.CurrentDirectory = AppPaths.VFEnvironmentCurrentDirectoryPath
                Exit Sub
            Else
                System.Environment.CurrentDirectory = AppPaths.VFEnvironmentCurrentDirectoryPath
            End If

            CommonFields()
            Me.Refresh()

            ' Setting the text raises TextChanged, which lists the sheets and selects the first
            ' one. The extraction below therefore uses that sheet.
            txtFileName.Text = ExternalMetadataFileSelectorDialog.FileName


            cmdClear.Enabled = True
            StatusLabel.Text = ""
            ' The extraction runs only when the file name box is not empty.
            If (GetText(txtFileName) <> String.Empty) Then GetExtractedMetadata()

        Catch ex As Exception
            LogProvider.Instance.WriteToLog(Constants.Module.ModuleBatch, Constants.Common.ActionSelectBatchFile, ex.Message)
        Finally
            isBrowsing = False
        End Try
    End Sub

    ''' <summary>
    ''' The current file name (lowercased) and sheet are stored in BatchOptions before the reader is
    ''' fetched. The reader is then handed to the viewer with recordCount and the task type.
    ''' </summary>
    Private Sub cmdViewExtractedMetadata_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdViewExtractedMetadata.Click
        Dim metadataViewer As New ItemImport.PagedExportForm()

        taskSettings.BatchOptions.BatchFileName = txtFileName.Text.ToLower()
        taskSettings.BatchOptions.BatchSheetName = cboSheetName.Text.ToString
        metadataViewer.RecordCount = recordCount
        metadataViewer.PagewiseReader = taskSettings.GetPagewiseReader()
        metadataViewer.TaskType = taskSettings.TaskType
        metadataViewer.ShowDialog()
        metadataViewer = Nothing
        Me.FindForm().Refresh()
    End Sub

    ''' <summary>
    ''' Disabling cmdClear and the view button makes Validate reject the page until a file is picked
    ''' and extracted again.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        txtFileName.Text = ""
        cmdViewExtractedMetadata.Enabled = False
        cmdClear.Enabled = False
        cboSheetName.Items.Clear()
        StatusLabel.Text = ""
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' The profile manager can add or remove targets, so the list is refilled. The previous text is
    ''' then reselected; if that target is gone, FindStringExact returns -1 and the selection is
    ''' cleared.
    ''' </summary>
    Private Sub ProfileBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileBrowseButton.Click
        Dim selectedItemText As String
        Dim browser As New ItemImport.ProfileManagerForm()
        browser.ShowDialog(Me)
        selectedItemText = ProfileList.Text
        FillUserProfilesToComboList()
        CommonFields()
        SelectItemInCombo(ProfileList, selectedItemText)
        Me.IsDirty = True
    End Sub

    Public ReadOnly Property UserName As String Implements WizardViews.IMetadataFileView.UserName
        Get
            Return m_userName
        End Get
    End Property

    Public ReadOnly Property DomainName As String Implements WizardViews.IMetadataFileView.DomainName
        Get
            Return m_domainName
        End Get
    End Property

    Public ReadOnly Property Password As String Implements WizardViews.IMetadataFileView.Password
        Get
            Return m_password
        End Get
    End Property

    ''' <summary>
    ''' LockWindowUpdate stops redrawing while the controls are filled, and the Finally block
    ''' releases it. Setting txtFileName.Text raises TextChanged, which fills the sheet list, so the
    ''' saved sheet can be reselected next; an unknown saved sheet falls back to the first one.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            NativeMethods.LockWindowUpdate(Me.Handle)
            Me.taskSettings = CType(Me.Navigator, ActivityReports.ExportNavigator).TaskSettings
            Me.txtFileName.Text = Me.taskSettings.BatchOptions.BatchFileName
            Me.sourceProvider = Me.taskSettings.SourceSite.Provider

            If (Me.taskSettings.BatchOptions.BatchSheetName <> "" AndAlso cboSheetName.Items.Count > 0) Then
                If cboSheetName.FindStringExact(Me.taskSettings.BatchOptions.BatchSheetName) >= 0 Then
                    cboSheetName.Text = Me.taskSettings.BatchOptions.BatchSheetName
                Else
                    cboSheetName.SelectedIndex = 0
                End If
            End If
            FillUserProfilesToComboList()

            ' Rerunning the extraction restores the record count, the status text and the view
            ' button for the stored file.
            If Me.txtFileName.Text.Trim() <> String.Empty Then
                GetExtractedMetadata()
            End If

            ' Online providers tick the check box. The current-user option shows the logged-on
            ' account with the marker, a stored target is selected with the marker, and any other
            ' saved name is shown with focus on an empty password.
            If Me.sourceProvider = StsProvider.Office365OnlineStaticIP Then
                Me.IsOnlineCheckBox.Checked = True
                Me.ProfileList.Text = Environment.UserDomainName & "\" & Environment.UserName
            Else
                If Me.taskSettings.SourceSite.UseCurrentlyLoggedOnUser Then
                    Me.ProfileList.Text = Environment.UserDomainName & "\" & Environment.UserName
                    Me.PasswordTextBox.Text = Constants.Common.DummyPassword
                    Me.PasswordTextBox.Tag = Constants.Common.DummyPassword
                    Me.UseStoredProfileOption.Checked = True
                Else
                    Me.UseStoredProfileOption.Checked = True
                    If CredentialStore.IsVPath(Me.taskSettings.SourceSite.DomainUserName) Then
                        SelectItemInCombo(ProfileList, Me.taskSettings.SourceSite.DomainUserName)
                        Me.PasswordTextBox.Text = Constants.Common.DummyPassword
                        Me.PasswordTextBox.Tag = Constants.Common.DummyPassword
                    Else
                        Me.ProfileList.Text = Me.taskSettings.SourceSite.DomainUserName
                        Me.PasswordTextBox.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            LogProvider.Instance.WriteToLog(Constants.Module.SPListX_Export, Constants.Common.View, ex.Message)
        Finally
            NativeMethods.LockWindowUpdate(IntPtr.Zero)
            ' The programmatic changes above set IsDirty, so it is reset to False once loading
            ' ends.
            Me.IsDirty = False
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' A show-batch task may continue with no file. Otherwise a disabled Clear or View button means
    ''' no extraction succeeded, and the page is rejected with the same message.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If Trim(Me.txtFileName.Text) = "" Then
            If taskSettings.TaskType = Constants.Common.ShowBatchTask Then Return True
            ShowMessage(txtFileName, Constants.Common.NoBatchFileSelectedMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf (Me.cmdClear.Enabled = False) Then
            ShowMessage(txtFileName, Constants.Common.NoBatchFileSelectedMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf (Me.cmdViewExtractedMetadata.Enabled = False) Then
            ShowMessage(txtFileName, Constants.Common.NoBatchFileSelectedMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' Online mode keeps the default credentials and an empty user name. Leaving the
        ' stored-profile option unchecked keeps them as well.
        credential = DirectCast(CredentialCache.DefaultCredentials, NetworkCredential)
        m_userName = String.Empty
        If Me.IsOnlineCheckBox.Checked Then
            Me.sourceProvider = StsProvider.Office365OnlineStaticIP
            credential = DirectCast(CredentialCache.DefaultCredentials, NetworkCredential)
            m_userName = String.Empty
        Else
            Me.sourceProvider = StsProvider.WindowsAD
            'Logic for Stored profile
            If Me.UseStoredProfileOption.Checked Then

                m_userName = Me.ProfileList.Text.Trim()

                ' Rejects an empty name, and any name that starts or ends with a backslash or
                ' SchemaSeparator; for example, "DOMAIN\" is refused.
                If String.IsNullOrEmpty(m_userName) Then
                    ShowMessage(Me.ProfileList, Constants.Common.BatchViewCredentialRequiredMessage, Constants.Common.ValidationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                ElseIf m_userName.Trim().StartsWith("\") Or _
                    m_userName.Trim().EndsWith("\") Or _
                    m_userName.Trim().StartsWith(Constants.Common.SchemaSeparator) Or _
                    m_userName.Trim().EndsWith(Constants.Common.SchemaSeparator) Then
                    ShowMessage(Me.ProfileList, Constants.Common.BatchViewCredentialInvalidEntryMessage, Constants.Common.ValidationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                ElseIf String.Equals(Me.ProfileList.Text, Environment.UserDomainName & "\" & Environment.UserName, System.StringComparison.InvariantCultureIgnoreCase) AndAlso _
                       String.Compare(Constants.Common.DummyPassword, Me.PasswordTextBox.Text, System.StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    credential = CredentialCache.DefaultNetworkCredentials
                ElseIf String.Compare(Constants.Common.DummyPassword, Me.PasswordTextBox.Text, System.StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    credential = CType(CredentialStore.CheckCredentials(m_userName), NetworkCredential)
                Else
                    m_password = Me.PasswordTextBox.Text
                    AppPaths.DoProcessCredential(Me.ProfileList.Text, m_userName, m_domainName)
                    credential = New NetworkCredential(m_userName, m_password, m_domainName)
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' The provider chosen by Validate is written first, and online mode then overrides it. The
    ''' sheet name is stored only while the sheet panel is enabled, that is, for an Excel or CSV
    ''' file name; otherwise it is cleared.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            Me.taskSettings.BatchOptions.BatchFileName = Me.txtFileName.Text

            Me.taskSettings.SourceSite.Provider = Me.sourceProvider
            If Me.IsOnlineCheckBox.Checked Then
                Me.taskSettings.SourceSite.Provider = StsProvider.Office365OnlineStaticIP
                Me.taskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                Me.taskSettings.SourceSite.DomainUserName = Environment.UserDomainName & "\" & Environment.UserName
                Me.taskSettings.SourceSite.SaveCredentials = False
            Else
                If SheetNamePanel.Enabled Then
                    Me.taskSettings.BatchOptions.BatchSheetName = Me.cboSheetName.Text
                Else
                    Me.taskSettings.BatchOptions.BatchSheetName = ""
                End If

                If Me.UseStoredProfileOption.Checked Then
                    If String.Equals(Me.ProfileList.Text, Environment.UserDomainName & "\" & Environment.UserName, System.StringComparison.InvariantCultureIgnoreCase) AndAlso _
                       String.Compare(Constants.Common.DummyPassword, Me.PasswordTextBox.Text, System.StringComparison.InvariantCultureIgnoreCase) = 0 Then

                        Me.taskSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                        Me.taskSettings.SourceSite.DomainUserName = Environment.UserDomainName & "\" & Environment.UserName
                        Me.taskSettings.SourceSite.SaveCredentials = False
                        Me.taskSettings.SourceSite.Provider = StsProvider.WindowsAD

                    Else
                        Me.taskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                        Me.taskSettings.SourceSite.DomainUserName = Me.ProfileList.Text
                        Me.taskSettings.SourceSite.Provider = StsProvider.WindowsAD

                        Dim password As String
                        Dim VPindex As String

                        VPindex = Me.ProfileList.Text
                        password = Me.PasswordTextBox.Text

                        ' With the marker shown, the stored password comes from the credential
                        ' that Validate built. An IsVPath name updates the existing target and any
                        ' other name writes a new one, after which the profile list is refilled.
                        If String.Compare(Constants.Common.DummyPassword, Me.PasswordTextBox.Text, System.StringComparison.InvariantCultureIgnoreCase) = 0 Then
                            password = credential.Password
                        Else
                            password = Me.PasswordTextBox.Text
                        End If
                        If CredentialStore.IsVPath(VPindex) Then
                            'To update
                            CredentialStore.DoUpdateCredential(VPindex, password)
                        Else
                            CredentialStore.DoWriteCredential(VPindex, password)
                        End If
                        Me.taskSettings.SourceSite.SaveCredentials = False

                        FillUserProfilesToComboList()
                    End If
                End If
            End If

        Catch ex As Exception
            LogProvider.Instance.WriteToLog(Constants.Module.SPListX_Export, Constants.Common.Save, ex.Message)
        Finally
            ' The navigator is marked dirty even when saving threw an exception.
            Me.Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' The list is cleared before reading, so a failed read leaves it empty and the reader's error
    ''' message is shown.
    ''' </summary>
    Private Sub PopulateSheetNamesToList()
        Me.cboSheetName.Items.Clear()
        Try
            Me.cboSheetName.Items.AddRange(CType(SheetReader.GetSheetNames(Me.txtFileName.Text).ToArray(), Object()))
        Catch ex As Exception
            ShowMessage(txtFileName, ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' ExecuteAsyncAction raises UserAction, which GenerateFileMetadataInfo handles, and the result
    ''' is read from extractionSucceeded after the call returns. For example, a count of 250 shows
    ''' "250" followed by MetadataItemsMessage. Clear is enabled whether or not the extraction
    ''' succeeded.
    ''' </summary>
    Private Sub GetExtractedMetadata()
        Dim generateReady As Boolean = False
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        NativeMethods.LockWindowUpdate(IntPtr.Zero)
        Me.Refresh()
        Me.processStatusUpdater.ExecuteAsyncAction(Me, String.Empty, Nothing)
        generateReady = extractionSucceeded
        Me.Refresh()
        NativeMethods.LockWindowUpdate(Me.Handle)
        cmdViewExtractedMetadata.Enabled = generateReady
        cmdClear.Enabled = True
        If (generateReady) Then
            StatusLabel.Text = CStr(recordCount) & Constants.Common.MetadataItemsMessage

        Else
            StatusLabel.Text = ""
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
        NativeMethods.LockWindowUpdate(IntPtr.Zero)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Rebuilds the profile list from the credential targets that GetCredentialTargets(False)
    ''' returns.
    ''' </summary>
    Private Sub FillUserProfilesToComboList()
        ProfileList.Items.Clear()
        ProfileList.Items.AddRange(CType(CredentialStore.GetCredentialTargets(False), Object()))
    End Sub

    ''' <summary>
    ''' FindStringExact returns -1 for an unknown value, which clears the selection. An empty combo
    ''' is left untouched.
    ''' </summary>
    Private Sub SelectItemInCombo(cbo As ComboBox, valueToSelect As String)
        Try
            Dim idx As Integer
            idx = cbo.FindStringExact(valueToSelect)
            If cbo.Items.Count > 0 Then
                cbo.SelectedIndex = idx
            End If
        Catch ex As Exception
            LogProvider.Instance.WriteToLog(Constants.Module.SelectItemInCombo, Constants.Common.SelectItemInCombo, ex.Message)
        End Try
    End Sub

#Region "GetExtractedMetadata"
    ''' <summary>
    ''' Declared WithEvents so that its UserAction event reaches GenerateFileMetadataInfo.
    ''' </summary>
    Private WithEvents processStatusUpdater As New WizardViews.ProcessStatusUpdater(False)
    Private extractionSucceeded As Boolean = False

    ''' <summary>
    ''' The flag is reset first, so an exception or a false result from InitializeBatchInfo leaves
    ''' it False. The status window can be closed only while the reader runs; the Finally block
    ''' disables closing again.
    ''' </summary>
    Private Sub GenerateFileMetadataInfo(ByVal sender As Object, ByVal e As WizardViews.ProcessStatusArgs) Handles processStatusUpdater.UserAction
        extractionSucceeded = False
        Try
            processStatusUpdater.SetStatusMessage(Constants.Common.StatusMessageValidateingFile)
            processStatusUpdater.SetCanClose(True)
            extractionSucceeded = taskSettings.GetPagewiseReader().InitializeBatchInfo(txtFileName.Text.ToLower(), cboSheetName.Text.ToString, recordCount)
        Catch ex As Exception
            extractionSucceeded = False
            MessageBox.Show(processStatusUpdater.Owner, ex.Message, GetApplicationTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            processStatusUpdater.SetCanClose(False)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Only marks the page as changed.
    ''' </summary>
    Private Sub MetadataFileType_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)
        IsDirty = True
    End Sub

#Region "File Formate Sample"
    ''' <summary>
    ''' Copies out and opens the embedded CSV sample.
    ''' </summary>
    Private Sub ShowCSVFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShowCSVFile.Click
        ShowBatchFileSample(BatchFileShowCase.CSV)
    End Sub

    ''' <summary>
    ''' Copies out and opens the embedded workbook sample.
    ''' </summary>
    Private Sub ShowXLSFile_Click(sender As Object, e As EventArgs) Handles ShowXLSFile.Click
        ShowBatchFileSample(BatchFileShowCase.XLS)
    End Sub

    ''' <summary>
    ''' Copies the embedded sample into VFCurrentDirectory and opens it with the shell's default
    ''' application. The buffer bt(4096) holds 4097 bytes. The file is opened only after every
    ''' stream is closed. An earlier copy is replaced; if the copy step fails, that is logged and
    ''' what was written is still opened.
    ''' </summary>
    Private Sub ShowBatchFileSample(ByVal bfsCase As BatchFileShowCase)
        Dim fs As FileStream = Nothing
        Dim resourceStream As System.IO.Stream = Nothing
        Dim bw As BinaryWriter = Nothing

        Try
            ' Creates the target folder when it is missing, so the FileStream can be opened inside
            ' it.
            If Not System.IO.Directory.Exists(AppPaths.VFCurrentDirectory) Then
                System.IO.Directory.CreateDirectory(AppPaths.VFCurrentDirectory)
            End If

            If bfsCase = BatchFileShowCase.XLS Then
                resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Constants.Common.SampleExcelFileResource)
                fs = New FileStream(AppPaths.VFCurrentDirectory & Constants.Common.Backslash & Constants.Common.SampleXLSFileName, FileMode.Create, FileAccess.ReadWrite)
            Else
                If bfsCase = BatchFileShowCase.CSV Then
                    resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Constants.Common.SampleCSVFileResource)
                    fs = New FileStream(AppPaths.VFCurrentDirectory & Constants.Common.Backslash & Constants.Common.SampleCSVFileName, FileMode.Create, FileAccess.ReadWrite)
                End If
            End If

            bw = New BinaryWriter(fs)

            If bw IsNot Nothing Then
                Dim bt(4096) As Byte
                ' Copies the resource in chunks until Read returns 0. Only readlength bytes are
                ' written each time, so clearing the buffer does not change the output.
                Dim readlength As Integer = resourceStream.Read(bt, 0, bt.Length)
                Do While readlength > 0
                    bw.Write(bt, 0, readlength)
                    Array.Clear(bt, 0, bt.Length)
                    readlength = resourceStream.Read(bt, 0, bt.Length)
                Loop
            End If
        Catch ex As Exception
            LogProvider.Instance.WriteToLog(Constants.Module.SPListX_Export, Constants.Common.ViewBatchSample, ex.Message)
        Finally
            ' The writer is flushed and closed before the file stream, then the resource stream,
            ' and each reference is set to Nothing after closing.
            If bw IsNot Nothing Then
                bw.Flush()
                bw.Close()
                bw = Nothing
            End If
            If fs IsNot Nothing Then
                fs.Close()
                fs = Nothing
            End If
            If resourceStream IsNot Nothing Then
                resourceStream.Flush()
                resourceStream.Close()
                resourceStream = Nothing
            End If
        End Try
        ' The existence check skips launching when the copy never created the file.
        If bfsCase = BatchFileShowCase.XLS Then
            If System.IO.File.Exists(AppPaths.VFCurrentDirectory & Constants.Common.Backslash & Constants.Common.SampleXLSFileName) Then
                Process.Start(AppPaths.VFCurrentDirectory & Constants.Common.Backslash & Constants.Common.SampleXLSFileName)
            End If
        Else
            If bfsCase = BatchFileShowCase.CSV Then
                If System.IO.File.Exists(AppPaths.VFCurrentDirectory & Constants.Common.Backslash & Constants.Common.SampleCSVFileName) Then
                    Process.Start(AppPaths.VFCurrentDirectory & Constants.Common.Backslash & Constants.Common.SampleCSVFileName)
                End If
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Only marks the page as changed; Validate and Save read the check box later.
    ''' </summary>
    Private Sub IsOnlineCheckBox_CheckedChanged(sender As Object, e As System.EventArgs) Handles IsOnlineCheckBox.CheckedChanged
        Me.IsDirty = True
    End Sub
End Class
End Namespace
