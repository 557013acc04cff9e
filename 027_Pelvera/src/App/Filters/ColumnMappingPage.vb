' Binds a wizard page to a task's ContentSource settings: the column-mapping template, the
' metadata yes/no choice, domain, user and permission mapping files, and file and folder renaming
' with optional length caps. UpdateView starts two named processes whose ProcessStart handler
' refills the combo boxes from subfolders and files under the templates folder, then selects the
' entries that match the stored settings. DoesPageContainValidData checks the length boxes, and
' Update writes the controls back into the same ContentSource before marking the page dirty on the
' host. In repository mode the permission and renaming panels are hidden, and Update writes only
' the column mapping, metadata, domain and user values.
Imports System.IO
Imports Pelvera.DocKIT.Controls
Imports Pelvera.DocKIT.Importing.Model
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports TaskWizard
Imports AppEnvironmentHost
Imports ImportModel
Imports SharePointConnection


Namespace App.Filters
Friend Class ColumnMappingPage
    Inherits WizardFramework.WizardPageBase

    ''' <summary>
    ''' Its ProcessStart event is handled below, where the process name given to StartProcess
    ''' decides which lists are rebuilt.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    ''' <summary>
    ''' Holds the MappingSettings loaded most recently: either the default template created during
    ''' DomainUpdate or the template selected in cbocolumnMapping.
    ''' </summary>
    Private settings As MappingSettings
    Private migrationTaskSettings As ContentSource
    ''' <summary>
    ''' Scratch values written by the validation routines while parsing the length boxes; Update
    ''' reads the text boxes again rather than these fields.
    ''' </summary>
    Private maximumFileNameLength As Integer = 0
    Private maximumFolderNameLength As Integer = 0
    ''' <summary>
    ''' When True the page edits a reduced set: the permission and renaming panels are hidden, and
    ''' Update skips the file, folder, permission and length values.
    ''' </summary>
    Private bIsToLoadFromRepository As Boolean

    ''' <summary>
    ''' The task settings passed here are used only until UpdateView, which replaces them with the
    ''' host's Tasksettings.
    ''' </summary>
    Public Sub New(ByVal taskSettings As ContentSource, Optional ByVal isToLoadFromRepository As Boolean = False)
        Me.migrationTaskSettings = taskSettings
        InitializeComponent()
        ' Set after InitializeComponent because the panels hidden below exist only once the
        ' designer code has run.
        Me.bIsToLoadFromRepository = isToLoadFromRepository
        If isToLoadFromRepository Then
            PermissionPanel.Visible = False
            RenamingPanel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Refreshes every control from the stored settings, running the list-building processes first
    ''' so the FindStringExact lookups have items to search.
    ''' </summary>
    Public Overrides Sub UpdateView()
        MyBase.UpdateView()
        Try
            ' Shows the wait cursor for this page; the Finally block restores it with IntPtr.Zero
            ' even if a lookup throws.
            GridNativeHelper.HourGlass(Me.Handle)
            ' PageHost must be a MigrationTaskSettings here, and its Tasksettings becomes the
            ' object that Update later writes into.
            migrationTaskSettings = CType(PageHost, MigrationTaskSettings).Tasksettings
            Dim converter As New CharacterConverter
            Dim i As Integer
            ' DomainUpdate fills the column-mapping template list, and UserUpdate fills the
            ' domain, user, permission, file and folder lists, each with a None entry at index 0.
            processStatusUpdater.StartProcess(Me, UiText.DomainUpdate, Nothing)
            processStatusUpdater.StartProcess(Me, UiText.UserUpdate, Nothing)
            If migrationTaskSettings.ColumnMappingSettings.MetadataOption = MetadataOptions.Yes Then
                optYes.Checked = True
            Else
                optNo.Checked = True
            End If
            ' Every combo follows the same pattern: an empty stored value, or a value no longer in
            ' the list (FindStringExact returns -1), falls back to index 0, the None entry. For
            ' example, a stored file option that was removed from the name options selects None.
            If migrationTaskSettings.FileSettings.FileNameValue = "" Then
                i = 0
            Else
                i = cboFileOptions.FindStringExact(migrationTaskSettings.FileSettings.FileNameValue)
                If i = -1 Then
                    i = 0
                End If
            End If
            cboFileOptions.SelectedIndex = i
            If migrationTaskSettings.FolderSettings.FolderNameValue = "" Then
                i = 0
            Else
                i = cboFolderOptions.FindStringExact(migrationTaskSettings.FolderSettings.FolderNameValue)
                If i = -1 Then
                    i = 0
                End If
            End If
            cboFolderOptions.SelectedIndex = i
            ' A stored length of 0 means no cap, mirroring Update, which writes 0 when the box is
            ' unchecked; a stored 64, for example, checks the box and shows "64".
            MaxFileNameLengthCheckBox.Checked = migrationTaskSettings.FileSettings.MaxFileNameLength > 0
            If MaxFileNameLengthCheckBox.Checked Then
                MaxFileNameLengthTextBox.Text = migrationTaskSettings.FileSettings.MaxFileNameLength
            End If
            MaxFolderNameLengthCheckBox.Checked = migrationTaskSettings.FolderSettings.MaximumFolderNameLength > 0
            If MaxFolderNameLengthCheckBox.Checked Then
                MaxFolderNameLengthTextBox.Text = migrationTaskSettings.FolderSettings.MaximumFolderNameLength
            End If

            If migrationTaskSettings.SecuritySettings.DomainValue = "" Then
                i = 0
            Else
                i = cboDomainMapping.FindStringExact(migrationTaskSettings.SecuritySettings.DomainValue)
                If i = -1 Then
                    i = 0
                End If
            End If
            cboDomainMapping.SelectedIndex = i

            If migrationTaskSettings.SecuritySettings.UserValue = "" Then
                i = 0
            Else
                i = cboUserMapping.FindStringExact(migrationTaskSettings.SecuritySettings.UserValue)
                If i = -1 Then
                    i = 0
                End If
            End If
            cboUserMapping.SelectedIndex = i

            If migrationTaskSettings.SecuritySettings.PermissionValue = "" Then
                i = 0
            Else
                i = cboPermissionMapping.FindStringExact(migrationTaskSettings.SecuritySettings.PermissionValue)
                If i = -1 Then
                    i = 0
                End If
            End If
            cboPermissionMapping.SelectedIndex = i
            ' An empty column-mapping value means the default template, so the default name is
            ' searched for; this matches repository-mode Update, which stores "" for the default.
            ' Unlike the other combos, index 0 here is the first template folder, not a None
            ' entry.
            If migrationTaskSettings.ColumnMappingSettings.ColumnMappingValue = "" Then
                i = cbocolumnMapping.FindStringExact(UiText.columnMapping)
                If i = -1 Then
                    i = 0
                End If
            Else
                i = cbocolumnMapping.FindStringExact(migrationTaskSettings.ColumnMappingSettings.ColumnMappingValue)
                If i = -1 Then
                    i = 0
                End If
            End If
            cbocolumnMapping.SelectedIndex = i
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.errTaskGeneralSettingsControl, UiText.errGeneral, ex.Message)
        Finally
            GridNativeHelper.HourGlass(IntPtr.Zero)
        End Try
    End Sub

    ''' <summary>
    ''' Each checked length box is tested in turn, and the first failure shows its message through
    ''' ShowError and stops the check. ValidateMaxNameLengths runs only when both pass; it repeats
    ''' the range test and moves focus to a box that fails.
    ''' </summary>
    Public Overrides Function DoesPageContainValidData() As Boolean
        If Not MyBase.DoesPageContainValidData Then Return False
        If MaxFileNameLengthCheckBox.Checked Then
            Dim res As String = ValidateMaxFileNameLengthTextBox(MaxFileNameLengthTextBox)
            If res <> "" Then
                ShowError(MaxFileNameLengthTextBox, res)
                Return False
            End If
        End If
        If MaxFolderNameLengthCheckBox.Checked Then
            ' The folder box is tested with the file-length routine, so it accepts the same range
            ' of 1 to 128.
            Dim result As String = ValidateMaxFileNameLengthTextBox(MaxFolderNameLengthTextBox)
            If result <> "" Then
                ShowError(MaxFolderNameLengthTextBox, result)
                Return False
            End If
        End If
        Return ValidateMaxNameLengths()
    End Function

    ''' <summary>
    ''' Writes the controls back into migrationTaskSettings. The length texts are read with Val,
    ''' which yields 0 for text with no leading digits.
    ''' </summary>
    Public Overrides Sub Update()
        MyBase.Update()
        Dim idx As Integer
        Dim columnMappingValue As String = ""
        If optYes.Checked Then
            migrationTaskSettings.ColumnMappingSettings.MetadataOption = MetadataOptions.Yes
        Else
            migrationTaskSettings.ColumnMappingSettings.MetadataOption = MetadataOptions.No
        End If
        ' Repository mode writes only the column mapping, domain and user values; the file,
        ' folder, permission and length settings keep whatever they held.
        If bIsToLoadFromRepository Then
            ' SelectedItem must not be Nothing here, otherwise ToString throws, so the
            ' column-mapping list must already be filled with an item selected.
            columnMappingValue = cbocolumnMapping.SelectedItem.ToString
            ' Matching ignores case. In this mode the default template is stored as an empty
            ' value, which UpdateView maps back to the default name.
            If String.Equals(columnMappingValue, UiText.columnMapping, StringComparison.InvariantCultureIgnoreCase) Then
                migrationTaskSettings.ColumnMappingSettings.ColumnMappingOption = ColumnMappingOptions.ColumnMapping
                migrationTaskSettings.ColumnMappingSettings.ColumnMappingValue = ""
            Else
                migrationTaskSettings.ColumnMappingSettings.ColumnMappingOption = ColumnMappingOptions.AlternateProperty
                migrationTaskSettings.ColumnMappingSettings.ColumnMappingValue = columnMappingValue
            End If
            idx = cboDomainMapping.SelectedIndex
            If idx = 0 Then
                migrationTaskSettings.SecuritySettings.DomainValue = ""
            Else
                migrationTaskSettings.SecuritySettings.DomainValue = cboDomainMapping.Items(idx)
            End If
            idx = cboUserMapping.SelectedIndex
            If idx = 0 Then
                migrationTaskSettings.SecuritySettings.UserValue = ""
            Else
                migrationTaskSettings.SecuritySettings.UserValue = cboUserMapping.Items(idx)
            End If
        Else
            columnMappingValue = cbocolumnMapping.SelectedItem.ToString
            ' Outside repository mode the default template's own name is stored, so both branches
            ' store the selected text and differ only in the option.
            If String.Equals(columnMappingValue, UiText.columnMapping, StringComparison.InvariantCultureIgnoreCase) Then
                migrationTaskSettings.ColumnMappingSettings.ColumnMappingOption = ColumnMappingOptions.ColumnMapping
                migrationTaskSettings.ColumnMappingSettings.ColumnMappingValue = columnMappingValue
            Else
                migrationTaskSettings.ColumnMappingSettings.ColumnMappingOption = ColumnMappingOptions.AlternateProperty
                migrationTaskSettings.ColumnMappingSettings.ColumnMappingValue = columnMappingValue
            End If
            ' Index 0 is the None entry added in UserUpdate and is stored as an empty string; any
            ' other index stores the item's text.
            idx = cboFileOptions.SelectedIndex
            If idx = 0 Then
                migrationTaskSettings.FileSettings.FileNameValue = ""
            Else
                migrationTaskSettings.FileSettings.FileNameValue = cboFileOptions.Items(idx)
            End If
            idx = cboFolderOptions.SelectedIndex
            If idx = 0 Then
                migrationTaskSettings.FolderSettings.FolderNameValue = ""
            Else
                migrationTaskSettings.FolderSettings.FolderNameValue = cboFolderOptions.Items(idx)
            End If
            If MaxFileNameLengthCheckBox.Checked Then
                ' Val reads leading digits, so a text such as "64" stores 64; an unchecked box
                ' stores 0, which UpdateView reads as no cap.
                migrationTaskSettings.FileSettings.MaxFileNameLength = Val(MaxFileNameLengthTextBox.Text)
            Else
                migrationTaskSettings.FileSettings.MaxFileNameLength = 0
            End If
            If MaxFolderNameLengthCheckBox.Checked Then
                migrationTaskSettings.FolderSettings.MaximumFolderNameLength = Val(MaxFolderNameLengthTextBox.Text)
            Else
                migrationTaskSettings.FolderSettings.MaximumFolderNameLength = 0
            End If
            idx = cboDomainMapping.SelectedIndex
            If idx = 0 Then
                migrationTaskSettings.SecuritySettings.DomainValue = ""
            Else
                migrationTaskSettings.SecuritySettings.DomainValue = cboDomainMapping.Items(idx)
            End If
            idx = cboUserMapping.SelectedIndex
            If idx = 0 Then
                migrationTaskSettings.SecuritySettings.UserValue = ""
            Else
                migrationTaskSettings.SecuritySettings.UserValue = cboUserMapping.Items(idx)
            End If
            idx = cboPermissionMapping.SelectedIndex
            If idx = 0 Then
                migrationTaskSettings.SecuritySettings.PermissionValue = ""
            Else
                migrationTaskSettings.SecuritySettings.PermissionValue = cboPermissionMapping.Items(idx)
            End If
        End If
        ' Tells the host the page changed after every write, whether or not any value differed.
        PageHost.SetDirty(Me)
    End Sub

    ''' <summary>
    ''' Runs for each StartProcess call, and each case logs its own exceptions so that a failed list
    ''' does not stop the page.
    ''' </summary>
    Private Sub ProcessStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Select Case e.ProcessName
            Case UiText.DomainUpdate
                Try
                    processStatusUpdater.OnProcessStatusUpdate(UiText.loadingCombos)
                    processStatusUpdater.MarqueeStyle = True
                    Dim fnames() As String
                    Dim tfname As String
                    ' Each subfolder of the mapping templates folder is one column-mapping
                    ' template and is listed by its folder name.
                    If Directory.Exists(CredentialLookup.TemplatesFolder & UiText.MappingGeneralFolder) Then
                        fnames = Directory.GetDirectories(CredentialLookup.TemplatesFolder & UiText.MappingGeneralFolder)
                        cbocolumnMapping.Items.Clear()
                        If fnames.Length > 0 Then
                            For Each fi As String In fnames
                                Dim res As New DirectoryInfo(fi)
                                tfname = res.Name
                                cbocolumnMapping.Items.Add(tfname)
                            Next
                            ' Selects the default template if it is present; otherwise
                            ' FindStringExact gives -1, which clears the selection.
                            cbocolumnMapping.SelectedIndex = cbocolumnMapping.FindStringExact(UiText.columnMapping)
                        End If
                    End If

                    ' Makes sure the default template exists: when the folder is missing or holds
                    ' no default, MappingSettings.Load and Save create it and its name is added to
                    ' the list. Or does not short-circuit, so both conditions are evaluated.
                    If Not Directory.Exists(CredentialLookup.TemplatesFolder & UiText.MappingGeneralFolder) Or Not cbocolumnMapping.Items.Contains(UiText.columnMapping) Then
                        Try
                            If Not cbocolumnMapping.Items.Contains(UiText.columnMapping) Then
                                settings = MappingSettings.Load(UiText.columnMapping)
                                settings.Save()
                                cbocolumnMapping.Items.Add(UiText.columnMapping)
                            End If
                            cbocolumnMapping.SelectedIndex = cbocolumnMapping.FindStringExact(UiText.columnMapping)
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.errLoadingTemplates, UiText.errSaveTemplate, ex.Message)
                        End Try
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.errLoadingTemplates, UiText.errLoadingDomain, ex.Message)
                Finally
                    ' The marquee is turned off whether loading succeeded or not.
                    processStatusUpdater.MarqueeStyle = False
                End Try
            Case UiText.UserUpdate
                Try
                    processStatusUpdater.OnProcessStatusUpdate(UiText.loadingCombos)
                    processStatusUpdater.MarqueeStyle = True
                    Dim converter As New CharacterConverter
                    ' Each list is rebuilt from scratch with None at index 0, which Update and
                    ' UpdateView treat as no value.
                    cboDomainMapping.Items.Clear()
                    cboDomainMapping.Items.Add(UiText.cboNone)
                    cboUserMapping.Items.Clear()
                    cboUserMapping.Items.Add(UiText.cboNone)
                    cboPermissionMapping.Items.Clear()
                    cboPermissionMapping.Items.Add(UiText.cboNone)
                    cboFileOptions.Items.Clear()
                    cboFileOptions.Items.Add(UiText.cboNone)
                    cboFolderOptions.Items.Clear()
                    cboFolderOptions.Items.Add(UiText.cboNone)
                    'domains
                    If Directory.Exists(CredentialLookup.TemplatesFolder & UiText.DomainFolder) Then
                        Dim fnames() As String = Directory.GetFiles(CredentialLookup.TemplatesFolder & UiText.DomainFolder)
                        If fnames.Length > 0 Then
                            For Each fi As String In fnames
                                Dim fileInfo As New FileInfo(fi)
                                ' Each file is listed by its name with every occurrence of
                                ' UiText.txt removed, so the list shows template names rather than
                                ' file names.
                                cboDomainMapping.Items.Add(fileInfo.Name.Replace(UiText.txt, ""))
                            Next
                        End If
                    End If
                    'user
                    If Directory.Exists(CredentialLookup.TemplatesFolder & UiText.UserFolder) Then
                        Dim fnames() As String = Directory.GetFiles(CredentialLookup.TemplatesFolder & UiText.UserFolder)
                        If fnames.Length > 0 Then
                            For Each fi As String In fnames
                                Dim fileInfo As New FileInfo(fi)
                                cboUserMapping.Items.Add(fileInfo.Name.Replace(UiText.txt, ""))
                            Next
                        End If
                    End If
                    'permission
                    If Directory.Exists(CredentialLookup.TemplatesFolder & UiText.UserPermissionFolder) Then
                        Dim fnames() As String = Directory.GetFiles(CredentialLookup.TemplatesFolder & UiText.UserPermissionFolder)
                        If fnames.Length > 0 Then
                            For Each fi As String In fnames
                                Dim fileInfo As New FileInfo(fi)
                                cboPermissionMapping.Items.Add(fileInfo.Name.Replace(UiText.txt, ""))
                            Next
                        End If
                    End If
                    If (converter IsNot Nothing) Then
                        ' The same name options go into the folder list and the file list in the
                        ' same order, so both share one index layout after None.
                        For Each s As String In converter.GetNameOptions()
                            cboFolderOptions.Items.Add(s)
                            cboFileOptions.Items.Add(s)

                        Next
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.errLoadingTemplates, UiText.errLoadingDomain, ex.Message)
                Finally
                    ' Selections are reset to None even after a failure so that SelectedIndex
                    ' stays valid; UpdateView reselects the stored values afterwards.
                    cboDomainMapping.SelectedIndex = 0
                    cboUserMapping.SelectedIndex = 0
                    cboPermissionMapping.SelectedIndex = 0
                    cboFileOptions.SelectedIndex = 0
                    cboFolderOptions.SelectedIndex = 0
                    processStatusUpdater.MarqueeStyle = False
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' For these two combos this runs alongside cboDomainMapping_SelectedIndexChanged; this handler
    ''' also clears all error icons before reporting the change.
    ''' </summary>
    Private Sub cboFolderOptions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles cboFolderOptions.SelectedIndexChanged, cboFileOptions.SelectedIndexChanged
        ClearErrors()
        MappingGeneralSettingsPage_Changed(True)
    End Sub

    ''' <summary>
    ''' Shared by both checkboxes, it recomputes the Enabled state of both text boxes, so either
    ''' event keeps them both in step.
    ''' </summary>
    Private Sub MaxFolderNameLengthCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles MaxFileNameLengthCheckBox.CheckedChanged, MaxFolderNameLengthCheckBox.CheckedChanged
        MaxFileNameLengthTextBox.Enabled = MaxFileNameLengthCheckBox.Checked
        MaxFolderNameLengthTextBox.Enabled = MaxFolderNameLengthCheckBox.Checked
        MappingGeneralSettingsPage_Changed(True)
    End Sub

    Private Sub MaxFileNameLenghtTextBox_Keypress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles MaxFolderNameLengthTextBox.KeyPress, MaxFileNameLengthTextBox.KeyPress
        ' Swallows any key that is neither a digit nor a control key, so typing is limited to
        ' digits while backspace and similar keys still work.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub MaxFileNameLengthTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MaxFileNameLengthTextBox.TextChanged, MaxFolderNameLengthTextBox.TextChanged
        ClearErrors()
        MappingGeneralSettingsPage_Changed(True)
    End Sub

    ''' <summary>
    ''' Parses each checked box with Convert.ToInt32 and accepts 1 to 128. Exit Function returns the
    ''' function's implicit value, False, and the Finally block still focuses and selects the box
    ''' that failed. For example, "0" fails the first test, "200" fails the second, and an empty box
    ''' throws and is caught.
    ''' </summary>
    Private Function ValidateMaxNameLengths() As Boolean
        Dim retVal As Boolean = True
        If MaxFileNameLengthCheckBox.Checked Then
            Try
                maximumFileNameLength = 0
                maximumFileNameLength = Convert.ToInt32(MaxFileNameLengthTextBox.Text)
                If maximumFileNameLength <= 0 Then
                    ShowError(MaxFileNameLengthTextBox, UiText.errMaxFileNameSmaller)
                    retVal = False
                    Exit Function
                End If
                If maximumFileNameLength > 128 Then
                    ShowError(MaxFileNameLengthTextBox, UiText.errMaxFileSmaller)
                    retVal = False
                    Exit Function
                End If
            Catch ex As Exception
                ShowError(MaxFileNameLengthTextBox, UiText.errMaxFileNameSmaller)
                retVal = False
            Finally
                If retVal = False Then
                    MaxFileNameLengthTextBox.Focus()
                    MaxFileNameLengthTextBox.SelectAll()
                End If
            End Try
        End If
        ' The folder box is tested only when the file box passed, so at most one box gets the
        ' error and the focus.
        If retVal Then
            If MaxFolderNameLengthCheckBox.Checked Then
                Try
                    maximumFolderNameLength = 0
                    maximumFolderNameLength = Convert.ToInt32(MaxFolderNameLengthTextBox.Text)
                    If maximumFolderNameLength <= 0 Then
                        ShowError(MaxFolderNameLengthTextBox, UiText.errMaximumFolderNameSmaller)
                        retVal = False
                        Exit Function
                    End If
                    If maximumFolderNameLength > 128 Then
                        ShowError(MaxFolderNameLengthTextBox, UiText.errMaxFileSmaller)
                        retVal = False
                        Exit Function
                    End If
                Catch ex As Exception
                    ShowError(MaxFolderNameLengthTextBox, UiText.errMaximumFolderNameSmaller)
                    retVal = False
                Finally
                    If retVal = False Then
                        MaxFolderNameLengthTextBox.Focus()
                        MaxFolderNameLengthTextBox.SelectAll()
                    End If
                End Try
            End If
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Returns an empty string for a valid length and a message otherwise, which the caller shows.
    ''' For example, "128" passes, "129" returns errMaxFileSmaller, and an empty or overflowing text
    ''' throws and returns errNameLength.
    ''' </summary>
    Private Function ValidateMaxFileNameLengthTextBox(ByVal tb As TextBox) As String
        Try
            maximumFileNameLength = Convert.ToInt32(tb.Text)
            If maximumFileNameLength <= 0 Then Return UiText.errNameLength
            If maximumFileNameLength > 128 Then Return UiText.errMaxFileSmaller
            Return ""
        Catch ex As Exception
            Return UiText.errNameLength
        End Try
    End Function

    ''' <summary>
    ''' The dialog can change the templates on disk, so the current texts are saved first, the lists
    ''' are rebuilt, and each selection is restored by exact match or set to index 0 if its entry is
    ''' gone.
    ''' </summary>
    Private Sub btnManageTemplates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnManageTemplates.Click
        Dim strcolumnmapping As String = cbocolumnMapping.Text
        Dim strDomain As String = cboDomainMapping.Text
        Dim strUser As String = cboUserMapping.Text
        Dim strPermission As String = cboPermissionMapping.Text
        Dim strFolderOptions As String = cboFolderOptions.Text
        Dim strFileOptions As String = cboFileOptions.Text
        With New ActivityExport.MetadataMappingForm(True)
            .ShowDialog(Me)
        End With
        processStatusUpdater.StartProcess(Me, UiText.DomainUpdate, Nothing)
        processStatusUpdater.StartProcess(Me, UiText.UserUpdate, Nothing)
        cbocolumnMapping.SelectedIndex = cbocolumnMapping.FindStringExact(strcolumnmapping)
        ' For this combo, index 0 is the first template rather than a None entry.
        If cbocolumnMapping.SelectedIndex = -1 Then cbocolumnMapping.SelectedIndex = 0
        cboDomainMapping.SelectedIndex = cboDomainMapping.FindStringExact(strDomain)
        If cboDomainMapping.SelectedIndex = -1 Then cboDomainMapping.SelectedIndex = 0
        cboUserMapping.SelectedIndex = cboUserMapping.FindStringExact(strUser)
        If cboUserMapping.SelectedIndex = -1 Then cboUserMapping.SelectedIndex = 0
        cboPermissionMapping.SelectedIndex = cboPermissionMapping.FindStringExact(strPermission)
        If cboPermissionMapping.SelectedIndex = -1 Then cboPermissionMapping.SelectedIndex = 0
        cboFolderOptions.SelectedIndex = cboFolderOptions.FindStringExact(strFolderOptions)
        If cboFolderOptions.SelectedIndex = -1 Then cboFolderOptions.SelectedIndex = 0
        cboFileOptions.SelectedIndex = cboFileOptions.FindStringExact(strFileOptions)
        If cboFileOptions.SelectedIndex = -1 Then cboFileOptions.SelectedIndex = 0

    End Sub

    Private Sub optYes_CheckedChanged(sender As Object, e As System.EventArgs) Handles optYes.CheckedChanged, optNo.CheckedChanged
        MappingGeneralSettingsPage_Changed(True)
    End Sub

    ''' <summary>
    ''' Loads the chosen template, or the default when nothing is selected. ValidateButton is shown
    ''' when the template maps a people column, or when it takes a file or folder name, a content
    ''' type or a check-in comment from metadata or an alternate property. A Nothing result leaves
    ''' the button as it was.
    ''' </summary>
    Private Sub cbocolumnMapping_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbocolumnMapping.SelectedIndexChanged
        Dim name As String = String.Empty
        If cbocolumnMapping.SelectedItem IsNot Nothing AndAlso Not String.IsNullOrEmpty(cbocolumnMapping.SelectedItem.ToString) Then
            name = cbocolumnMapping.SelectedItem.ToString
        Else
            name = UiText.columnMapping
        End If
        settings = MappingSettings.Load(name)
        If settings IsNot Nothing Then
            Dim query = From row In settings.ColumnMapping.Columns
                        Where String.Equals(row.type, UiText.people, StringComparison.CurrentCultureIgnoreCase)
                        Select row
            If query.Count > 0 Then
                ValidateButton.Visible = True
            ElseIf settings.MetadataSettings.FolderNameOption = NameOptions.Metadata Or settings.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.AlternateProperty _
                Or settings.MetadataSettings.FileNameOption = NameOptions.Metadata Or settings.MetadataSettings.FileContentTypeOption = ContentTypeOptions.AlternateProperty _
                Or settings.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.AlternateProperty Then
                ValidateButton.Visible = True
            Else
                ValidateButton.Visible = False
            End If

        End If
        MappingGeneralSettingsPage_Changed(True)
    End Sub

    Private Sub cboDomainMapping_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboDomainMapping.SelectedIndexChanged, cboUserMapping.SelectedIndexChanged, cboPermissionMapping.SelectedIndexChanged, cboFileOptions.SelectedIndexChanged, cboFolderOptions.SelectedIndexChanged
        MappingGeneralSettingsPage_Changed(True)
    End Sub

    ''' <summary>
    ''' Reloads the selected template by name rather than reusing settings, and passes it with the
    ''' task settings to the validation dialog.
    ''' </summary>
    Private Sub ValidateButton_Click(sender As Object, e As System.EventArgs) Handles ValidateButton.Click
        Dim mp As MappingSettings = MappingSettings.Load(cbocolumnMapping.SelectedItem.ToString)

        Dim ob As New MappingValidationDialog(migrationTaskSettings, mp)
        ob.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Marks the control with an error icon on its right and also shows the message in a warning
    ''' box titled with the owning form's caption.
    ''' </summary>
    Protected Sub ShowError(ctrl As System.Windows.Forms.Control, str As String)
        ErrorProvider1.SetIconAlignment(ctrl, ErrorIconAlignment.MiddleRight)
        ErrorProvider1.SetError(ctrl, str)
        MessageBox.Show(str, ctrl.FindForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    Protected Sub ClearError(ctrl As System.Windows.Forms.Control)
        ErrorProvider1.SetError(ctrl, "")
    End Sub

    Protected Function GetError(ctrl As System.Windows.Forms.Control) As String
        Return ErrorProvider1.GetError(ctrl)
    End Function

    ''' <summary>
    ''' Removes every error icon on the page; the text boxes and the file and folder combos call it
    ''' on each change, so old errors disappear once the user edits.
    ''' </summary>
    Protected Sub ClearErrors()
        ErrorProvider1.Clear()
    End Sub
End Class
End Namespace
