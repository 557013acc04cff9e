' Lets the user choose which document versions an export task writes (latest, all, a
' version-number range, a date range or major versions) and how version files or folders are
' named. Load copies the stored FileOptions values into the controls, and every CheckedChanged
' event on the option buttons goes through versionTypeOptionChanged, which re-derives what is
' visible and enabled. Validate checks the range inputs, the date order and the name masks. Save
' writes the controls back into versionOptions and then calls Validate again before storing the
' masks. Save reads minimumVersion and maximumVersion, which only Validate assigns, so saving a
' version range depends on Validate having run first.
Imports System.Globalization
Imports WizardViews
Imports Pelvera.Windows.Management
Imports Pelvera.Windows.Application.UI
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.SPListX.UIManagement.Controls
Imports Pelvera.SPListX.UIManagement.Controls.Constants

Namespace App.Export.Forms
Partial Public Class VersionOptionsPage
    Implements IWizardPage

    ''' <summary>
    ''' Task whose FileOptions.ExportPhysicalFile decides whether the file-version panels appear at
    ''' all; initializeControls also reads its Metadata.CreateMetadataFile.
    ''' </summary>
    Private exportTask As TaskSettings

    ''' <summary>
    ''' Minimum version
    ''' </summary>
    Private minimumVersion As System.Version
    ''' <summary>
    ''' Maximum version
    ''' </summary>
    Private maximumVersion As System.Version
    ''' <summary>
    ''' Read once from exportTask.FileOptions in the constructor; Load reads from it and Save writes
    ''' into it.
    ''' </summary>
    Private versionOptions As FileOptions

    Public Sub New(ByVal viewName As String, ByVal taskArgument As TaskSettings)
        MyBase.New(viewName)
        Me.exportTask = taskArgument
        ' Captured before InitializeComponent, so every later handler works through this field
        ' instead of reading the task again.
        versionOptions = Me.exportTask.FileOptions
        InitializeComponent()
        'setting baloon tip icon
        Me.AlternateFileMaskPictureBox.Image = New System.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap
        ' Each hint picture box gets its own 16x16 bitmap made from the system information icon.
        Me.VersionFolderNamePictureBox.Image = New System.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap
        Me.LatestVersionPictureBox.Image = New System.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap
    End Sub

    ''' <summary>
    ''' Always True, so the wizard offers Cancel on this page whatever state the controls are in.
    ''' </summary>
    Public ReadOnly Property SupportsCancel As Boolean Implements IWizardPage.SupportsCancel
        Get
            'required for taking action of cancel event
            Return True
        End Get
    End Property

    ''' <summary>
    ''' indicates whether can have finish functionality
    ''' </summary>
    Public ReadOnly Property SupportsFinish As Boolean Implements IWizardPage.SupportsFinish
        Get
            'required for displaying finish button
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Back is shown only when the navigator reports a previous view name that is not empty.
    ''' </summary>
    Public ReadOnly Property SupportsBack As Boolean Implements IWizardPage.SupportsBack
        Get
            'required for displaying back button
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    ''' <summary>
    ''' This is the exact negation of SupportsFinish, so the page always offers exactly one of Next
    ''' or Finish.
    ''' </summary>
    Public ReadOnly Property SupportsNext As Boolean Implements IWizardPage.SupportsNext
        Get
            'required for displaying next button
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardPage.ValidateOnBack
        Get
            ' Going back skips Validate, so half-entered or invalid values never stop the user
            ' from returning to the previous page.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Parses text only in the invariant culture's long date pattern, which includes the weekday
    ''' name, so the string must match that pattern exactly.
    ''' </summary>
    Private Function ParseDate(ByVal value As String) As DateTime
        Dim dateValue As DateTime = DateTime.Now
        Try
            dateValue = DateTime.ParseExact(value, CultureInfo.InvariantCulture.DateTimeFormat.LongDatePattern, CultureInfo.InvariantCulture)
        Catch ex As Exception
            ' Any parse failure gives the current UTC time instead, so the caller always gets a
            ' date and never an exception.
            dateValue = DateTime.UtcNow
        End Try
        Return dateValue
    End Function

    ''' <summary>
    ''' Shows or hides the panels based on the physical-file flag, clears the range inputs, selects
    ''' the radio button for the stored VersionType, and then fills the folder and file name masks;
    ''' any exception is logged and the page still finishes loading.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            'to hide controls belonging to a single file option only
            If Not Me.exportTask.FileOptions.ExportPhysicalFile Then
                FileVersionHandlingLabel.Hide()
                LatestVersionFolderPanel.Hide()
                FileVersionPanel.Hide()
            ElseIf Me.exportTask.FileOptions.ExportPhysicalFile Then
                FileVersionHandlingLabel.Show()
                ' Only one of the two panels is shown: the latest-folder panel for LatestVersion
                ' and the general file-version panel for every other type.
                If versionOptions.VersionType = FileOptions.ExportVersionType.LatestVersion Then
                    LatestVersionFolderPanel.Show()
                Else
                    FileVersionPanel.Show()
                End If
            End If
            ' Resetting here means only the VersionRange and VersionDateRange cases fill these
            ' inputs; every other type shows blank boxes and today's date.
            VersionStartTextBox.Text = String.Empty
            VersionEndTextBox.Text = String.Empty
            dtpStartDate.Value = DateTime.Now.Date
            dtpEndDate.Value = DateTime.Now.Date

            Select Case versionOptions.VersionType
                Case FileOptions.ExportVersionType.LatestVersion
                    ' Setting Checked raises CheckedChanged when the value changes, and that event
                    ' runs versionTypeOptionChanged, which adjusts the controls while Load is
                    ' still going.
                    LatestVersionOption.Checked = True
                    LatestCreateRadioButton.Checked = versionOptions.CreateLatestVersionFolder
                    LatestDoNotCreateRadioButton.Checked = Not versionOptions.CreateLatestVersionFolder
                    LatestVersionFolderPanel.Enabled = LatestVersionOption.Checked
                    If Not String.IsNullOrEmpty(versionOptions.LatestVersionFolderName) Then
                        LatestVersionFolderNameTextBox.Text = versionOptions.LatestVersionFolderName
                    Else
                        ' A null or empty stored name falls back to the "{Folder}" mask.
                        LatestVersionFolderNameTextBox.Text = "{Folder}"
                    End If
                Case FileOptions.ExportVersionType.AllVersion
                    AllVersionsOption.Checked = True
                    ExportVersionFolderRadioButton.Checked = versionOptions.VersionFolderOption
                    ExportVersionFileRadioButton.Checked = versionOptions.VersionFileOption
                Case FileOptions.ExportVersionType.VersionRange
                    VersionRangeOption.Checked = True
                    ' The stored range strings are shown as they are and are parsed only later, in
                    ' Validate.
                    VersionStartTextBox.Text = versionOptions.VersionStartRange
                    VersionEndTextBox.Text = versionOptions.VersionEndRange
                    ExportVersionFolderRadioButton.Checked = versionOptions.VersionFolderOption
                    ExportVersionFileRadioButton.Checked = versionOptions.VersionFileOption
                Case FileOptions.ExportVersionType.VersionDateRange
                    VersionDateRangeOption.Checked = True
                    dtpStartDate.Value = versionOptions.VersionStartDate
                    ExportVersionFolderRadioButton.Checked = versionOptions.VersionFolderOption
                    ExportVersionFileRadioButton.Checked = versionOptions.VersionFileOption

                    ' The checkbox is set only when the flag is true; a false flag leaves
                    ' EndDateCheckBox in its current state and shows today as the end date.
                    If versionOptions.ExportVersionWithEndDate Then
                        EndDateCheckBox.Checked = versionOptions.ExportVersionWithEndDate
                        dtpEndDate.Value = versionOptions.VersionEndDate
                    Else
                        dtpEndDate.Value = DateTime.Today
                    End If


                Case FileOptions.ExportVersionType.MajorVersion
                    MajorVersionOption.Checked = True
                    ExportVersionFolderRadioButton.Checked = versionOptions.VersionFolderOption
                    ExportVersionFileRadioButton.Checked = versionOptions.VersionFileOption
            End Select
            ' The folder and file mask block applies to every type except LatestVersion, which has
            ' its own panel filled above.
            If versionOptions.VersionType <> FileOptions.ExportVersionType.LatestVersion Then
                If versionOptions.VersionFolderOption Then
                    VersionFolderNamePanel.Enabled = True
                    VersionFolderPanel.Enabled = True
                    ' CreateLatestVersionFolder is one stored flag that drives both this pair of
                    ' radio buttons and the latest-version pair.
                    DoNotCreateFolderRadioButton.Checked = Not versionOptions.CreateLatestVersionFolder
                    CreateFolderRadioButton.Checked = versionOptions.CreateLatestVersionFolder
                    ' If both stored flags are true, the file block below runs last, so the
                    ' file-name panel ends up enabled and the folder-name panel disabled.
                    VersionFileNamePanel.Enabled = False

                    If String.IsNullOrEmpty(versionOptions.VersionFolderName) Then
                        VersionFolderNameTextBox.Text = "{Folder}"
                    Else
                        VersionFolderNameTextBox.Text = versionOptions.VersionFolderName
                    End If
                Else
                    VersionFolderNamePanel.Enabled = False
                    VersionFolderPanel.Enabled = False
                End If

                If versionOptions.VersionFileOption Then
                    VersionFileNamePanel.Enabled = True
                    VersionFolderNamePanel.Enabled = False

                    If String.IsNullOrEmpty(versionOptions.VersionFileName) Then
                        ' A null or empty stored file mask falls back to "{OriginalFileName}".
                        VersionFileNameMaskTextBox.Text = "{OriginalFileName}"
                    Else
                        VersionFileNameMaskTextBox.Text = versionOptions.VersionFileName
                    End If
                Else
                    VersionFileNamePanel.Enabled = False
                End If
            End If
        Catch ex As Exception
            ' Only the exception message is logged; the Finally block still completes the load.
            Logging.LogManager.Instance().WriteToLog("VersionSettings", Resources.LoadErrorCaption, ex.Message)
        Finally
            MyBase.Load()
            ' Marked dirty after the base load on every path, including after an exception.
            Me.IsDirty = True
        End Try
    End Sub

    ''' <summary>
    ''' Runs the checks in order: the version-number range, then the date order, then warnings for
    ''' empty masks, and finally a path-name check on the one mask that the selected mode uses.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Dim valid As Boolean = True
        ' Sentinel for the range check: any input that FromFullVersion turns into 0.0 is rejected.
        Dim old As Version = New Version(0, 0)

        ' These boxes are enabled only while VersionRange is selected (see initializeControls), so
        ' their enabled state acts as the mode test here.
        If VersionStartTextBox.Enabled = True And VersionEndTextBox.Enabled = True Then
            minimumVersion = RemoteSiteModel.VersionParser.FromFullVersion(VersionStartTextBox.Text.Trim())
            maximumVersion = RemoteSiteModel.VersionParser.FromFullVersion(VersionEndTextBox.Text.Trim())
            ' Only the first failure is reported, checking start, then end, then order, and the
            ' failing box is focused with its text selected.
            If minimumVersion = old Then
                ShowInvalidControl(VersionStartTextBox, Resources.InvalidTaskSettingsWarning, Resources.ValidationCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                valid = False
                VersionStartTextBox.Focus()
                VersionStartTextBox.SelectAll()
            ElseIf maximumVersion = old Then
                ShowInvalidControl(VersionEndTextBox, Resources.InvalidTaskSettingsWarning, Resources.ValidationCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                valid = False
                VersionEndTextBox.Focus()
                VersionEndTextBox.SelectAll()
            ElseIf minimumVersion > maximumVersion Then
                ShowInvalidControl(VersionEndTextBox, Resources.VersionRangeErrorMsg, Resources.ValidationCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                valid = False
                VersionEndTextBox.Focus()
                VersionEndTextBox.SelectAll()
            End If
        End If

        'To compare the DateTime values
        If VersionDateRangeOption.Checked = True And EndDateCheckBox.Checked = True Then
            'Compare DateTime values
            If (DateTime.Compare(dtpStartDate.Value, dtpEndDate.Value) > 0) Then
                ' Compare returns a value above zero only when the start is later than the end, so
                ' equal dates pass; the full picker values are compared, not just the day.
                ShowInvalidControl(dtpEndDate, Resources.DateErrorMsg, Resources.TaskSettingCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                valid = False
                dtpEndDate.Focus()
            End If
        End If

        ' These empty-mask warnings only show a message box and leave valid unchanged; the path
        ' checks further down decide the result.
        If LatestVersionOption.Checked = False Then
            'added for implementing validation for text causing exceptions while processing the list item
            If ExportVersionFolderRadioButton.Checked = True And String.IsNullOrEmpty(VersionFolderNameTextBox.Text.Trim()) Then
                MessageBox.Show(Resources.VersionFolderMaskError, Resources.ExportDocumentsVersionHistorySettingsCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf ExportVersionFileRadioButton.Checked = True And String.IsNullOrEmpty(VersionFileNameMaskTextBox.Text.Trim()) Then
                MessageBox.Show(Resources.VersionFileMaskError, Resources.ExportDocumentsVersionHistorySettingsCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Else
            ' In latest mode, a warning appears only when creating a folder is chosen and its name
            ' is blank.
            If LatestCreateRadioButton.Checked = True And String.IsNullOrEmpty(LatestVersionFolderNameTextBox.Text.Trim()) Then
                MessageBox.Show(Resources.LatestVersionMaskError, Resources.ExportDocumentsVersionHistorySettingsCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
        ' Path-name checks run only if the range and date checks passed, and each failure returns
        ' False straight away.
        If valid Then
            If LatestVersionOption.Checked And LatestCreateRadioButton.Checked Then
                ' Exactly one mask is checked, chosen by mode; when both radios are checked,
                ' folder mode is tested before file mode.
                If ValidateLatestFolderFields(LatestVersionFolderNameTextBox.Text.Trim()) = False Then
                    Return False
                End If
            ElseIf LatestVersionOption.Checked = False And ExportVersionFolderRadioButton.Checked Then
                If validateFolderFields(VersionFolderNameTextBox.Text.Trim()) = False Then
                    Return False
                End If
            ElseIf LatestVersionOption.Checked = False And ExportVersionFileRadioButton.Checked Then
                If validateFileFields(VersionFileNameMaskTextBox.Text.Trim()) = False Then
                    Return False
                End If

            End If
        End If
        Return valid
    End Function

    'method for saving the file options settings 
    Public Overrides Sub Save()
        ' Writes the fields for the selected version type first, then the mask fields for
        ' physical-file export, and then validates and stores the masks again.
        Try
            If Me.LatestVersionOption.Checked Then
                'to configure export latest version file options 
                Me.versionOptions.VersionType = FileOptions.ExportVersionType.LatestVersion
                ' CStr(0) stores "0" as both range bounds for every type that does not use a
                ' number range.
                Me.versionOptions.VersionStartRange = CStr(0)
                Me.versionOptions.VersionEndRange = CStr(0)
                Me.versionOptions.VersionFolderOption = False
                Me.versionOptions.VersionFileOption = False
                If Me.exportTask.FileOptions.ExportPhysicalFile Then
                    ' The latest-folder settings are written only when physical files are
                    ' exported; otherwise the stored values stay as they were.
                    Me.versionOptions.CreateLatestVersionFolder = Me.LatestCreateRadioButton.Checked
                    Me.versionOptions.LatestVersionFolderName = Me.LatestVersionFolderNameTextBox.Text

                End If
            ElseIf Me.AllVersionsOption.Checked Then
                'to configure export all versions file options
                Me.versionOptions.VersionType = FileOptions.ExportVersionType.AllVersion
                Me.versionOptions.VersionStartRange = CStr(0)
                Me.versionOptions.VersionEndRange = CStr(0)
                Me.versionOptions.VersionFolderOption = Me.ExportVersionFolderRadioButton.Checked
                Me.versionOptions.VersionFileOption = Me.ExportVersionFileRadioButton.Checked

            ElseIf Me.VersionRangeOption.Checked Then
                'to configure export Version range file options
                Me.versionOptions.VersionType = FileOptions.ExportVersionType.VersionRange
                ' Version.ToString prints only the components that were defined, so a parsed 2.1
                ' is stored as "2.1".
                Me.versionOptions.VersionStartRange = Me.minimumVersion.ToString()
                Me.versionOptions.VersionEndRange = Me.maximumVersion.ToString()
                Me.versionOptions.VersionFolderOption = Me.ExportVersionFolderRadioButton.Checked
                Me.versionOptions.VersionFileOption = Me.ExportVersionFileRadioButton.Checked

            ElseIf Me.VersionDateRangeOption.Checked Then
                'to configure export Version Date range file options
                Me.versionOptions.VersionType = FileOptions.ExportVersionType.VersionDateRange
                ' Both dates are stored even when the end-date checkbox is cleared;
                ' ExportVersionWithEndDate records whether the end date applies.
                Me.versionOptions.VersionStartDate = dtpStartDate.Value
                Me.versionOptions.VersionEndDate = dtpEndDate.Value
                Me.versionOptions.ExportVersionWithEndDate = EndDateCheckBox.Checked
                Me.versionOptions.VersionFolderOption = Me.ExportVersionFolderRadioButton.Checked
                Me.versionOptions.VersionFileOption = Me.ExportVersionFileRadioButton.Checked

            ElseIf Me.MajorVersionOption.Checked Then
                'to configure export Major version file options
                Me.versionOptions.VersionType = FileOptions.ExportVersionType.MajorVersion
                ' Major-version mode leaves the stored range strings and dates as they were.
                Me.versionOptions.VersionFolderOption = Me.ExportVersionFolderRadioButton.Checked
                Me.versionOptions.VersionFileOption = Me.ExportVersionFileRadioButton.Checked

            End If

            ' Masks are written here only for non-latest modes with physical-file export; folder
            ' mode is tested before file mode.
            If Not Me.LatestVersionOption.Checked And Me.ExportVersionFolderRadioButton.Checked And Me.exportTask.FileOptions.ExportPhysicalFile Then
                'to configure export folder  options
                Me.versionOptions.VersionFolderOption = Me.ExportVersionFolderRadioButton.Checked
                Me.versionOptions.VersionFolderName = Me.VersionFolderNameTextBox.Text
                Me.versionOptions.CreateLatestVersionFolder = Me.CreateFolderRadioButton.Checked
            ElseIf Not Me.LatestVersionOption.Checked And Me.ExportVersionFileRadioButton.Checked And Me.exportTask.FileOptions.ExportPhysicalFile Then
                'to configure export file options
                Me.versionOptions.VersionFileOption = Me.ExportVersionFileRadioButton.Checked
                Me.versionOptions.VersionFileName = Me.VersionFileNameMaskTextBox.Text
            End If
            'save the name and need to validate for case like if versionType is not latest
            'version then need to validate if export options selected 
            If Validate() Then
                'set the values for version file mask
                Me.versionOptions.VersionFileName = Me.VersionFileNameMaskTextBox.Text
                ' In latest mode, VersionFolderName receives the latest-folder mask, so after a
                ' valid save it matches LatestVersionFolderName.
                If Not Me.LatestVersionOption.Checked Then
                    'set the values for version folder mask
                    Me.versionOptions.VersionFolderName = Me.VersionFolderNameTextBox.Text
                Else
                    'when latest version radio button is checked then the lastversion folder textbox values has to be
                    'set else version folder textbox value has to set
                    Me.versionOptions.VersionFolderName = Me.LatestVersionFolderNameTextBox.Text
                End If
            End If

        Catch ex As Exception
            ' The exception message is logged; the Finally block still marks the navigator dirty
            ' and calls the base Save.
            Logging.LogManager.Instance().WriteToLog("VersionSettings", Resources.SaveErrorCaption, ex.Message)
        Finally
            ' Set on every path, so the navigator treats the settings as changed even after a
            ' failed save.
            Me.Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' Handles CheckedChanged for nine option controls; switching between two radio buttons raises
    ''' it for both of them, and the result is the same because each run reads only the current
    ''' checked states.
    ''' </summary>
    Private Sub versionTypeOptionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllVersionsOption.CheckedChanged, VersionRangeOption.CheckedChanged, _
                                                                                                      VersionDateRangeOption.CheckedChanged, _
                                                                                                      EndDateCheckBox.CheckedChanged, ExportVersionFolderRadioButton.CheckedChanged, _
                                                                                                      ExportVersionFileRadioButton.CheckedChanged, CreateFolderRadioButton.CheckedChanged, _
                                                                                                      LatestVersionOption.CheckedChanged, LatestCreateRadioButton.CheckedChanged

        Me.IsDirty = True
        ' The export options are initialized before the controls are re-derived, so
        ' initializeControls sees the updated state.
        Me.initializeExportOptions()
        Me.initializeControls()

    End Sub

    ''' <summary>
    ''' Rebuilds the enabled and visible state of every dependent control from the current checked
    ''' states alone, so it can run any number of times.
    ''' </summary>
    Private Sub initializeControls()
        Dim latestVersionIsEnable As Boolean = Not LatestVersionOption.Checked
        Dim dateRangeOptionChecked As Boolean = VersionDateRangeOption.Checked
        VersionStartDateLabel.Enabled = dateRangeOptionChecked
        dtpStartDate.Enabled = dateRangeOptionChecked
        EndDateCheckBox.Enabled = dateRangeOptionChecked
        ' The end-date picker follows the checkbox here even when date range is not selected; the
        ' block below corrects that case.
        VersionEndDateLabel.Enabled = EndDateCheckBox.Checked
        dtpEndDate.Enabled = VersionEndDateLabel.Enabled

        Dim versionRangeOptionChecked As Boolean = VersionRangeOption.Checked
        VersionStartLabel.Enabled = versionRangeOptionChecked
        VersionStartTextBox.Enabled = versionRangeOptionChecked
        VersionEndLabel.Enabled = versionRangeOptionChecked
        VersionEndTextBox.Enabled = versionRangeOptionChecked

        ' This condition is true exactly when date range is not selected; it then forces the
        ' end-date controls off, even if EndDateCheckBox is still checked from earlier.
        If Me.VersionStartDateLabel.Enabled = False And Me.dtpStartDate.Enabled = False And Me.EndDateCheckBox.Enabled = False Then
            VersionEndDateLabel.Enabled = False
            dtpEndDate.Enabled = False
        End If

        ' There are three outcomes: physical files rearrange the panels, a metadata file alone
        ' hides them, and with neither flag set the visibility is left as it is.
        If Me.exportTask.FileOptions.ExportPhysicalFile Then
            FileVersionHandlingLabel.Show()
            If latestVersionIsEnable Then

                LatestVersionFolderPanel.Hide()
                FileVersionPanel.Show()
                If ExportVersionFolderRadioButton.Checked Then
                    VersionFolderPanel.Enabled = True
                    VersionFolderNamePanel.Enabled = True

                ElseIf Not ExportVersionFolderRadioButton.Checked Then
                    VersionFolderPanel.Enabled = False
                    VersionFolderNamePanel.Enabled = False
                End If
                ' The folder and file panels follow their own radio buttons independently.
                If ExportVersionFileRadioButton.Checked Then
                    VersionFileNamePanel.Enabled = True

                ElseIf Not ExportVersionFileRadioButton.Checked Then
                    VersionFileNamePanel.Enabled = False
                End If

            ElseIf Not latestVersionIsEnable Then
                LatestVersionFolderPanel.Show()
                ' Each time the latest-folder panel is shown, it is placed at the fixed client
                ' position (47, 177).
                LatestVersionFolderPanel.Location = New System.Drawing.Point(47, 177)
                FileVersionPanel.Hide()
                ' The folder-name input is enabled only when creating a latest-version folder is
                ' chosen.
                LatestFolderNamePanel.Enabled = LatestCreateRadioButton.Checked
            End If
        ElseIf Me.exportTask.Metadata.CreateMetadataFile Then
            FileVersionHandlingLabel.Hide()
            FileVersionPanel.Hide()
            LatestVersionFolderPanel.Hide()
        End If


    End Sub

    ''' <summary>
    ''' Opens the macro builder seeded with the trimmed folder mask and writes the result back only
    ''' on OK; the dialog is disposed on every path.
    ''' </summary>
    Private Sub showVersionFolderMaskButton_Click(sender As Object, e As EventArgs) Handles showVersionFolderMaskButton.Click
        Dim tokenCollection As MacroBuilderDialog = Nothing
        Dim macroItems As Dictionary(Of String, String)
        Try
            macroItems = New Dictionary(Of String, String)
            'adding the internal macro to list item
            macroItems.Add(Resources.InternalMacroText, Resources.InternalMacroDescriptionText)
            ' The sample value is the current time formatted with the application's timestamp
            ' format.
            macroItems.Add(Resources.InternalMacroTextDesc, DateTime.Now.ToString(AppEnvironment.AppPaths.GetTimestampFormat()))

            'initialising the field as numeric field type
            macroItems.Add(Resources.InternalMacroTextFieldType, CStr(1))
            ' Built with the folder-mask caption and the three macro entries added above.
            tokenCollection = New MacroBuilderDialog(Resources.FieldMacroName, VersionFolderNameTextBox.Text.Trim(), macroItems)
            tokenCollection.EnableInternalMacros(True)
            tokenCollection.Text = Resources.FolderToken
            tokenCollection.SetExampleText(Resources.FieldExampleText, Resources.FieldExampleCaption)
            tokenCollection.SetParenthesis(MacroFieldParenthesis.CurlyBraces)
            tokenCollection.SetHelpLink(Resources.ActionsPageHelpLink)
            ' Cancel or any other result leaves the text box unchanged.
            If tokenCollection.ShowDialog() = DialogResult.OK Then
                VersionFolderNameTextBox.Text = tokenCollection.GetMacroText()
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(Resources.TaskSettingCaption, Resources.ShowMacroError, ex.Message)
        Finally
            macroItems = Nothing
            'if form is not nothing then disposed
            If Not tokenCollection Is Nothing Then
                tokenCollection.Dispose()
                tokenCollection = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Works like the folder-mask builder, but takes the field type and a default value format from
    ''' resources and clears validation errors when OK is pressed.
    ''' </summary>
    Private Sub showAlternateVersionFileNameMaskButton_Click(sender As Object, e As EventArgs) Handles showAlternateVersionFileNameMaskButton.Click

        Dim tokenCollection As MacroBuilderDialog = Nothing
        Dim macroItems As Dictionary(Of String, String)
        Try
            macroItems = New Dictionary(Of String, String)
            'adding the internal macro to list item
            macroItems.Add(Resources.InternalMacroText, Resources.InternalMacroDescriptionText)
            macroItems.Add(Resources.InternalMacroTextDesc, DateTime.Now.ToString(AppEnvironment.AppPaths.GetTimestampFormat()))
            macroItems.Add(Resources.InternalMacroTextFieldType, Resources.InternalMacroTextFieldTypeText)
            macroItems.Add(Resources.InternalMacroTextDefaultValueFormat, Resources.InternalMacroTextDefaultValueFormatText)

            tokenCollection = New MacroBuilderDialog(Resources.FileNameMaskDialogCaption, VersionFileNameMaskTextBox.Text.Trim(), macroItems)
            tokenCollection.EnableInternalMacros(True)
            tokenCollection.Text = Resources.FileNameToken
            tokenCollection.SetExampleText(Resources.FieldExampleText, Resources.FieldExampleCaption)
            tokenCollection.SetParenthesis(MacroFieldParenthesis.CurlyBraces)
            tokenCollection.SetHelpLink(Resources.FileNameHelpLink)
            If tokenCollection.ShowDialog() = DialogResult.OK Then
                VersionFileNameMaskTextBox.Text = tokenCollection.GetMacroText()
                ' Removes any error icon that validateFileFields set on the mask box.
                FormViewError.Clear()
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(Resources.TaskSettingCaption, Resources.ShowMacroError, ex.Message)
        Finally
            macroItems = Nothing
            'if form is not nothing then disposed
            If Not tokenCollection Is Nothing Then
                tokenCollection.Dispose()
                tokenCollection = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Removes the FORWARDSLASH, COLON and STAR constants from a local copy of the mask before
    ''' checking it, so those characters do not count against the mask; a failed check shows a
    ''' message and returns False.
    ''' </summary>
    Private Function validateFolderFields(ByVal folderName As String) As Boolean
        Dim isValid As Boolean = True
        Try
            ' Only the parameter is changed; the text box keeps the mask as typed, and that text
            ' is what Save stores.
            folderName = folderName.Replace(Constants.FORWARDSLASH, String.Empty)
            folderName = folderName.Replace(Constants.COLON, String.Empty)
            folderName = folderName.Replace(Constants.STAR, String.Empty)
            If Not AppEnvironment.AppPaths.IsValidPathName(folderName) Then
                MessageBox.Show(Resources.VersionFolderMaskFileSystemError, Resources.ExportDocumentsVersionHistorySettingsCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VersionFolderNameTextBox.SelectAll()
                isValid = False
                Return isValid
            End If
            ' Reads the text box itself rather than the stripped parameter, and marks the box
            ' through FormViewError.
            If String.IsNullOrEmpty(VersionFolderNameTextBox.Text.Trim()) Then
                FormViewError.SetError(VersionFolderNameTextBox, Resources.VersionFolderMaskError)
                VersionFolderNameTextBox.Focus()
                isValid = False
            End If
        Catch ex As Exception
            ' An exception is logged and the function returns whatever isValid held at that point.
            Logging.LogManager.Instance().WriteToLog(Resources.ValidationError, Resources.DateRangeValidateFailError, ex.Message)
        End Try
        Return isValid
    End Function



    ''' <summary>
    ''' Same steps as validateFolderFields on the file-name mask, but it also removes QUOTE before
    ''' the path-name check, and the message is formatted with FileNameToken.
    ''' </summary>
    Private Function validateFileFields(ByVal fileName As String) As Boolean
        Dim isValid As Boolean = True
        Try
            fileName = fileName.Replace(Constants.FORWARDSLASH, String.Empty)
            fileName = fileName.Replace(Constants.COLON, String.Empty)
            fileName = fileName.Replace(Constants.STAR, String.Empty)
            fileName = fileName.Replace(Constants.QUOTE, String.Empty)
            If Not AppEnvironment.AppPaths.IsValidPathName(fileName) Then
                MessageBox.Show(String.Format(Resources.VersionFileSystemError, Resources.FileNameToken), Resources.ExportDocumentsVersionHistorySettingsCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Focuses the box rather than selecting its text, unlike the folder checks.
                VersionFileNameMaskTextBox.Focus()
                isValid = False
                Return isValid
            End If
            If String.IsNullOrEmpty(VersionFileNameMaskTextBox.Text.Trim()) Then
                FormViewError.SetError(VersionFileNameMaskTextBox, Resources.VersionFileMaskError)
                VersionFileNameMaskTextBox.Focus()
                isValid = False
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(Resources.ValidationError, Resources.DateRangeForExpValidateFailError, ex.Message)
        End Try
        Return isValid
    End Function

    ''' <summary>
    ''' Opens the macro builder seeded with the trimmed latest-folder mask, writes the result back
    ''' and clears errors on OK, and disposes the dialog on every path.
    ''' </summary>
    Private Sub showLatestVersionFolderMaskButton_Click(sender As Object, e As EventArgs) Handles LatestVersionFolderNameButton.Click
        Dim tokenCollection As MacroBuilderDialog = Nothing
        Dim macroItems As Dictionary(Of String, String)
        Try
            macroItems = New Dictionary(Of String, String)
            'adding the internal macro to list item
            macroItems.Add(Resources.InternalMacroText, Resources.InternalMacroDescriptionText)
            macroItems.Add(Resources.InternalMacroTextDesc, DateTime.Now.ToString(AppEnvironment.AppPaths.GetTimestampFormat()))

            'initialising the field as numeric field type
            macroItems.Add(Resources.InternalMacroTextFieldType, CStr(1))

            ' Uses the LatestVersionMaskError resource as the dialog's first argument.
            tokenCollection = New MacroBuilderDialog(Resources.LatestVersionMaskError, LatestVersionFolderNameTextBox.Text.Trim(), macroItems)
            tokenCollection.EnableInternalMacros(True)
            tokenCollection.Text = Resources.FolderToken
            tokenCollection.SetExampleText(Resources.FieldExampleText, Resources.FieldExampleCaption)
            tokenCollection.SetParenthesis(MacroFieldParenthesis.CurlyBraces)
            tokenCollection.SetHelpLink(Resources.ActionsPageHelpLink)
            If tokenCollection.ShowDialog() = DialogResult.OK Then
                LatestVersionFolderNameTextBox.Text = tokenCollection.GetMacroText()
                FormViewError.Clear()
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(Resources.TaskSettingCaption, Resources.ShowMacroError, ex.Message)
        Finally
            macroItems = Nothing
            'if form is not nothing then disposed
            If Not tokenCollection Is Nothing Then
                tokenCollection.Dispose()
                tokenCollection = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as validateFolderFields, applied to the latest-version folder mask and its own
    ''' text box.
    ''' </summary>
    Private Function ValidateLatestFolderFields(ByVal folderName As String) As Boolean
        Dim isValid As Boolean = True
        Try
            folderName = folderName.Replace(Constants.FORWARDSLASH, String.Empty)
            folderName = folderName.Replace(Constants.COLON, String.Empty)
            folderName = folderName.Replace(Constants.STAR, String.Empty)
            If Not AppEnvironment.AppPaths.IsValidPathName(folderName) Then
                MessageBox.Show(Resources.VersionFolderMaskFileSystemError, Resources.ExportDocumentsVersionHistorySettingsCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' The text is selected but the box is not given focus here.
                LatestVersionFolderNameTextBox.SelectAll()
                isValid = False
                Return isValid
            End If
            If String.IsNullOrEmpty(LatestVersionFolderNameTextBox.Text.Trim()) Then
                FormViewError.SetError(LatestVersionFolderNameTextBox, Resources.LatestVersionMaskError)
                LatestVersionFolderNameTextBox.Focus()
                isValid = False
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(Resources.ValidationError, Resources.DateRangeValidateFailError, ex.Message)
        End Try
        Return isValid
    End Function

    Private Sub textBox_TextChanged(sender As Object, e As EventArgs) Handles LatestVersionFolderNameTextBox.TextChanged, VersionFolderNameTextBox.TextChanged, VersionFileNameMaskTextBox.TextChanged
        ' Editing any of the three mask boxes clears every error icon that FormViewError is
        ' showing, not only the one on the edited box.
        FormViewError.Clear()
    End Sub
End Class
End Namespace
