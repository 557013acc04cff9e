' A wizard page for the folder layout of an export task: whether to create a top-level folder, a
' timestamp folder, a folder for unavailable items and an attachment folder, plus the name
' patterns for attachment and search folders. Load reads the task's FolderOptions and FileOptions
' into the radio buttons and text boxes, Validate checks both name patterns before the wizard
' moves on, and Save writes the controls back into the task. The two macro builder buttons open a
' dialog that rewrites a name box. Load clears IsDirty before its final base call, and Save sets
' Navigator.IsDirty before its base call; the base class relies on that order.
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.SPListX.Resources
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application

Namespace App.Export.Forms
Partial Friend Class ExportFolderSettingsPage
    Inherits WizardViews.WizardPageBase
    Implements WizardViews.IWizardPage

#Region "Module Level Variables "
    ''' <summary>
    ''' Task whose settings the page edits; the constructor sets it, and Load replaces it with the
    ''' navigator's TaskSettings, so Save writes into whichever task Load attached last.
    ''' </summary>
    Private m_ExportTask As TaskSettings
    ''' <summary>
    ''' Assigned only in Load and read there; Save goes through ExportTaskFolderOptions instead.
    ''' </summary>
    Private m_FolderOptions As FolderOptions
    Private m_FileOptions As FileOptions
    Private m_Metadata As Metadata
#End Region

    ''' <summary>
    ''' Only takes the task and its option objects and sets icons; the controls get their values
    ''' later, in Load.
    ''' </summary>
    Friend Sub New(ByVal ViewName As String, ByVal task As Pelvera.SPListX.Exporting.Model.TaskSettings)
        MyBase.New(ViewName)
        m_ExportTask = task
        m_FileOptions = m_ExportTask.FileOptions
        m_Metadata = m_ExportTask.Metadata
        InitializeComponent()
        ' Each hint picture box gets the system information icon at 16 by 16 pixels, converted to
        ' a bitmap.
        TopLevelFolderBox.Image = (New system.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16)).ToBitmap
        TimestampFolderBox.Image = (New system.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16)).ToBitmap
        UnavailableFolderBox.Image = (New system.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16)).ToBitmap
        AttachmentFolderTagPictureBox.Image = (New system.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16)).ToBitmap
        SearchFolderTagPictureBox.Image = (New system.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16)).ToBitmap
        CreateUnavailableFoldePictureBox.Image = (New system.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16)).ToBitmap

    End Sub

#Region " Wizard page properties "

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
        Get
            ' Finish is offered only on the last page, when the navigator has no next view.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPage.SupportsBack
        Get
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPage.SupportsNext
        Get
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Going Back skips Validate, so an empty or invalid name pattern never stops the user from
    ''' leaving backwards.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property

#End Region

#Region " Registered event handler methods "

    ' Called when user clicks the various options.
    Private Sub Options_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YesToCreateTimestampFolderOption.CheckedChanged, NoToCreateTimestampFolderOption.CheckedChanged, YesToCreateUnavailableFolderOption.CheckedChanged, NoToCreateUnavailableFolderOption.CheckedChanged, NoToCreateAttachmentFolderOption.CheckedChanged, YesToCreateAttachmentFolderOption.CheckedChanged
        ' Runs on every toggle of the timestamp, unavailable and attachment options, but
        ' PrepareFolderSearchCriteria only looks at the attachment option. These events also fire
        ' while Load sets the radios.
        PrepareFolderSearchCriteria()
        IsDirty = True
    End Sub

    ' Called when the Macro builder is used to find the Macro to be assigned
    ' for Attachement Folder Name.
    Private Sub showAttachmentMacroBuilderDlgButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showAttachmentMacroBuilderDlgButton.Click
        Dim macroBuilder As MacroBuilderDialog = Nothing
        Dim userOverrides As System.Collections.Generic.Dictionary(Of String, String)
        Try
            ' The overrides map each macro field to the sample value that the dialog shows in its
            ' preview.
            userOverrides = New System.Collections.Generic.Dictionary(Of String, String)

            userOverrides.Add(List.ConstFields.CREATED_YEAR, MacroFormat.ExampleYear)
            userOverrides.Add(List.ConstFields.CREATED_MONTH, MacroFormat.ExampleMonth)
            ' Uses the real task name when one is set; an unnamed task shows the example name
            ' instead.
            If Not String.IsNullOrEmpty(Me.m_ExportTask.TaskName) Then
                userOverrides.Add(List.ConstFields.TASK_NAME, Me.m_ExportTask.TaskName)
            Else
                userOverrides.Add(List.ConstFields.TASK_NAME, MacroFormat.ExampleTaskName)
            End If
            ' Current time uses the application's date format, so the preview matches how that
            ' macro is formatted elsewhere.
            userOverrides.Add(List.ConstFields.CURRENT_TIME, DateTime.Now.ToString(AppEnvironment.AppPaths.GetDateFormat()))
            userOverrides.Add(List.ConstFields.CREATION_DATE, MacroFormat.ExampleDate)
            userOverrides.Add(List.ConstFields.CREATION_DATE_TIME, MacroFormat.ExampleDateTime)

            ' The dialog starts from the text already in the box, so the user edits the existing
            ' pattern.
            macroBuilder = New MacroBuilderDialog(Resources.DefineAttachmentFolderNaming, Me.AttachmentFolderNameMaskTextBox.Text, userOverrides)
            macroBuilder.IncludeHeader = True
            macroBuilder.Text = Resources.AttachmentFolderTagTitleDefineToolText
            macroBuilder.AddHyphenBeforeMacroValue(FieldDelimiter.OpeningCurly, FieldDelimiter.ClosingCurly)
            macroBuilder.DisplayFieldParanthesis = MacroFieldParenthesis.None
            macroBuilder.DefaultMacroValue = MacroFormat.SubscriberID
            ' Only OK replaces the pattern. On cancel, Exit Sub still runs the Finally block, so
            ' the dialog is disposed either way.
            If (macroBuilder.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                AttachmentFolderNameMaskTextBox.Text = macroBuilder.GetFullMacroText
            Else
                Exit Sub
            End If
        Catch exp As System.Exception
            ' Failures are only logged; the user gets no message and the text box is left as it
            ' was.
            Logging.LogManager.Instance.WriteToLog(Resources.ErrorLogCategory_View, Resources.PropName_ExportTask, exp.Message)
        Finally
            userOverrides = Nothing
            If (Not macroBuilder Is Nothing) Then
                ' The dialog is a form created here and must be disposed on every exit path,
                ' success, cancel or exception.
                macroBuilder.Dispose()
                macroBuilder = Nothing
            End If
        End Try
    End Sub

    ' Called when the Macro builder is used to find the Macro to be assigned
    ' for Search Folder Name.
    Private Sub showSearchMacroBuilderDialogButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showSearchMacroBuilderDialogButton.Click
        Dim macroBuilder As MacroBuilderDialog = Nothing
        Dim userOverrides As System.Collections.Generic.Dictionary(Of String, String)
        Try
            userOverrides = New System.Collections.Generic.Dictionary(Of String, String)
            userOverrides.Add(List.ConstFields.CREATED_YEAR, MacroFormat.ExampleYear)
            userOverrides.Add(List.ConstFields.CREATED_MONTH, MacroFormat.ExampleMonth)
            If Not String.IsNullOrEmpty(Me.m_ExportTask.TaskName) Then
                userOverrides.Add(List.ConstFields.TASK_NAME, Me.m_ExportTask.TaskName)
            Else
                userOverrides.Add(List.ConstFields.TASK_NAME, MacroFormat.ExampleTaskName)
            End If
            userOverrides.Add(List.ConstFields.CURRENT_TIME, DateTime.Now.ToString(AppEnvironment.AppPaths.GetDateFormat()))
            ' Unlike the attachment builder, this one adds a source location example and uses the
            ' current Windows user name for both security role macros. It has no creation date
            ' entries.
            userOverrides.Add(List.ConstFields.DLGM_SRC_LOC, MacroFormat.ExampleSourceLocation)
            userOverrides.Add(List.ConstFields.SECURITYROLE_NAME, Environment.UserName)
            userOverrides.Add(List.ConstFields.SECURITYROLE_DISPLAY, Environment.UserName)
            ' The search pattern is trimmed before it goes into the dialog, while the attachment
            ' pattern is passed as typed.
            macroBuilder = New MacroBuilderDialog(Resources.DefineSearchFolderNaming, Me.SearchFolderNameTextBox.Text.Trim(), userOverrides)

            With macroBuilder
                .IncludeHeader = True
                .Text = Resources.SearchFolderTagTitleDefineToolText
                .AddHyphenBeforeMacroValue(FieldDelimiter.OpeningCurly, FieldDelimiter.ClosingCurly)
                .DisplayFieldParanthesis = MacroFieldParenthesis.None
                .DefaultMacroValue = MacroFormat.SubscriberID
            End With

            If (macroBuilder.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                SearchFolderNameTextBox.Text = macroBuilder.GetFullMacroText
            Else
                Exit Sub
            End If
        Catch exp As System.Exception
            Logging.LogManager.Instance.WriteToLog(Resources.ErrorLogCategory_View, Resources.PropName_ExportTask, exp.Message)
        Finally
            userOverrides = Nothing
            If Not macroBuilder Is Nothing Then
                macroBuilder.Dispose()
                macroBuilder = Nothing
            End If

        End Try
    End Sub

    Private Sub AttachmentFolderNameMaskTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AttachmentFolderNameMaskTextBox.TextChanged
        ' Setting the text in Load also fires this handler and sets IsDirty; Load turns IsDirty
        ' off again in its Finally block.
        ParseAndPrepareFolderMacroValues()
        IsDirty = True
    End Sub


#End Region

#Region " Helper methods "
    Private Sub PrepareFolderSearchCriteria()
        ' The attachment name label, box and builder button are enabled only while the Yes option
        ' for an attachment folder is checked.
        Me.AttachmentFolderLabel.Enabled = Me.YesToCreateAttachmentFolderOption.Checked
        Me.AttachmentFolderNameMaskTextBox.Enabled = Me.YesToCreateAttachmentFolderOption.Checked
        Me.showAttachmentMacroBuilderDlgButton.Enabled = Me.YesToCreateAttachmentFolderOption.Checked
    End Sub
#End Region


#Region " Overridden methods from WizardPageBase "

    ''' <summary>
    ''' Called when users presses Back, Cancel or Next buttons in the view ctl mgr explicitly to transnfer control from current view to the preferred view.
    ''' It this is the first time the control is getting called, then it is time to initialize the view with data.
    ''' </summary>
    ''' <remarks>Inheritors can add their own methods here. Call the Load method of the base view ctl mgr to prevent Notify method to be called multiple times during a view transition.</remarks>
    Public Overrides Sub Load()
        ' The base Load runs both here and again in Finally, after IsDirty has been cleared.
        MyBase.Load()
        Try
            ' The page's window handle is made the active native handle only for the duration of
            ' loading; Finally resets it to IntPtr.Zero.
            AppEnvironment.NativeHandles.SetActiveHandle(Me.Handle)

            ' CType throws if the navigator is not an ExportNavigator; that exception is caught
            ' below and loading stops with the controls unfilled.
            m_ExportTask = CType(Navigator, ActivityReports.ExportNavigator).TaskSettings
            m_FolderOptions = m_ExportTask.FolderOptions

            'Get the file options
            m_FileOptions = m_ExportTask.FileOptions

            Dim IsViewToConfigureDelta As Boolean = (m_ExportTask.FileOptions.VersionType <> FileOptions.ExportVersionType.Latest)

            ' The comparison ignores case. Site exports disable the top-level folder choice; every
            ' other task type hides the four search folder controls instead.
            If String.Equals(m_ExportTask.TaskType, ExportTask.ExportTaskType.Sites.ToString(), StringComparison.OrdinalIgnoreCase) Then
                'Disable the Lists or Libraries level options
                Me.CreateTopLevelFolderLabel.Enabled = False
                Me.TopLevelFolderPanel.Enabled = False

            Else
                Me.SearchFolderTagPictureBox.Visible = False
                Me.SearchFolderNameLabel.Visible = False
                Me.SearchFolderNameTextBox.Visible = False
                Me.showSearchMacroBuilderDialogButton.Visible = False

            End If

            ' Each No radio is set to the inverse of its stored flag.
            Me.NoToCreateOption.Checked = Not m_FolderOptions.CreateRootFolder
            Me.NoToCreateTimestampFolderOption.Checked = Not m_FolderOptions.CreateTimeStampUnderTargetLocation
            Me.NoToCreateUnavailableFolderOption.Checked = Not m_FolderOptions.CreateUnavailableFolder
            Me.NoToCreateAttachmentFolderOption.Checked = Not m_FolderOptions.CreateFolderForAttachments
            Me.NoToCreateFolderForUnavailableItemOption.Checked = Not m_FolderOptions.CreateTopLevelFolderForEmptyListItems
            ' An empty stored attachment name falls back to the default naming resource, so the
            ' box never starts empty.
            If String.IsNullOrEmpty(m_FileOptions.AttachmentFolderName) Then
                Me.AttachmentFolderNameMaskTextBox.Text = Resources.DefaultAttachmentFolderNaming
            Else
                Me.AttachmentFolderNameMaskTextBox.Text = m_FileOptions.AttachmentFolderName
            End If
            ' Same fallback for the search folder name, using the default search naming resource.
            If String.IsNullOrEmpty(m_ExportTask.FolderOptions.SearchFolderName) Then
                Me.SearchFolderNameTextBox.Text = Resources.DefaultSearchFolderNaming
            Else
                Me.SearchFolderNameTextBox.Text = m_ExportTask.FolderOptions.SearchFolderName
            End If

        Catch exp As System.Exception
            ' Any failure while loading is logged under a fixed category, and the Finally block
            ' still restores the handle and the dirty state.
            Logging.LogManager.Instance.WriteToLog("ctlFolderOptions", Resources.PropName_FolderView, exp.Message)
        Finally
            AppEnvironment.NativeHandles.SetActiveHandle(IntPtr.Zero)
            'Turn off the Dirty bit before calling the Load method of the base Ctl Manager (because of which Notify is called multiple times if Dirty is true).
            IsDirty = False
            MyBase.Load()

        End Try
    End Sub

    ''' <summary>
    ''' Called when users presses Next, Finish, Cancel buttons. You must call the Save method
    ''' of the base view ctl mgr to prevent Notify method to be called multiple times during a view transition.    
    ''' </summary>
    ''' <remarks>Inheritors can add their own methods here.</remarks>
    Public Overrides Sub Save()
        ' The flags are read from the Yes radios, while Load wrote to the No radios.
        Try
            ' Set Folder properties
            ExportTaskFolderOptions.CreateRootFolder = Me.YesToCreateOption.Checked
            ' Set FolderOptions.CreateTimeStampUnderTargetLocation to true/false as per settings
            ExportTaskFolderOptions.CreateTimeStampUnderTargetLocation = Me.YesToCreateTimestampFolderOption.Checked
            ' Set FolderOptions.CreateUnavailableFolder to true/false as per settings
            ExportTaskFolderOptions.CreateUnavailableFolder = Me.YesToCreateUnavailableFolderOption.Checked
            ' Set FolderOptions.CreateTopLevelFolderForEmptyListItems to true/false as per settings
            ExportTaskFolderOptions.CreateTopLevelFolderForEmptyListItems = Me.YesToCreateFolderForUnavailableItemOption.Checked

            'Trim the leading and trailing whitespaces from the Attachment Folder Name property
            If Not String.IsNullOrEmpty(AttachmentFolderNameMaskTextBox.Text.Trim()) Then
                ' A name that is blank after trimming is not written, so the previously stored
                ' name stays in the task.
                m_ExportTask.FileOptions.AttachmentFolderName = AttachmentFolderNameMaskTextBox.Text.Trim()
            End If

            'Trim the leading and trailing whitespaces from the SearchFolderName property
            If Not String.IsNullOrEmpty(Me.SearchFolderNameTextBox.Text.Trim()) Then
                ' Same rule for the search folder name: a blank box keeps the previous value.
                ExportTaskFolderOptions.SearchFolderName = Me.SearchFolderNameTextBox.Text.Trim()
            End If
            ExportTaskFolderOptions.CreateFolderForAttachments = Me.YesToCreateAttachmentFolderOption.Checked


        Catch exp As System.Exception
            ' If saving fails partway, flags written before the failure stay changed, and Finally
            ' still marks the navigator dirty and calls the base Save.
            Logging.LogManager.Instance.WriteToLog("ctlFolderOptions", Resources.Log_ExportTaskSavingError, exp.Message)
        Finally
            'Turn on the Dirty bit before calling the Save method of the base Ctl Manager (so that Notify is called).
            Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' Reads m_ExportTask.FolderOptions on every access, so it always reflects the task that Load
    ''' attached.
    ''' </summary>
    Private ReadOnly Property ExportTaskFolderOptions() As FolderOptions
        Get
            Return m_ExportTask.FolderOptions
        End Get
    End Property

    ''' <summary>
    ''' Called just before users presses Next or Finish button. Determines whether to continue or stop further processing. You must call the Validate method
    ''' of the base view ctl mgr to prevent Notify method to be called multiple times during a view transition.
    ''' </summary>
    ''' <remarks>Inheritors can add their own methods here.</remarks>
    Public Overrides Function Validate() As Boolean
        ' Starts as False; only passing both emptiness checks sets it to True, and at most one
        ' error message is shown.
        Dim bValid As Boolean = False
        If (String.IsNullOrEmpty(AttachmentFolderNameMaskTextBox.Text.Trim)) Then
            ShowErr(Me.AttachmentFolderNameMaskTextBox, Pelvera.SPListX.Exporting.Resources.FolderOptions, Pelvera.SPListX.Exporting.Resources.AttachmentFolderNamePatternGenerationFailure, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf String.IsNullOrEmpty(SearchFolderNameTextBox.Text.Trim) Then
            ShowErr(SearchFolderNameTextBox, Pelvera.SPListX.Exporting.Resources.FolderOptions, Pelvera.SPListX.Exporting.Resources.ErrorMessage_InvalidSearchFolderName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            bValid = True
        End If
        If (bValid) Then
            'Do string pattern validation for Attachment folder name.
            If (Not (CheckFolderNamePatternForAttachment(AttachmentFolderNameMaskTextBox.Text.Trim()))) Then
                ' Exit Function returns the function's default value, False, because Validate has
                ' not been assigned yet; the warning was already shown by the check.
                Exit Function
            End If

            'Do string pattern validation for Search folder name.
            If (Not (CheckFolderNamePatternForSearchFolder(SearchFolderNameTextBox.Text.Trim()))) Then
                ' Same early exit for the search pattern; it is only reached when the attachment
                ' pattern passed.
                Exit Function
            End If
        End If
        ' Reached only when both emptiness checks and both pattern checks passed, or when an
        ' emptiness check failed and bValid is still False.
        Validate = bValid
    End Function
    Private Function CheckFolderNamePatternForAttachment(ByVal attachmentFolderName As String) As Boolean
        ' Stays True unless the folder name check fails, so an exception during checking lets the
        ' pattern pass.
        Dim bValid As Boolean = True
        Try
            ' The known macro tokens are removed first, so their braces and other characters are
            ' not judged as folder name characters; only the literal text around them is checked.
            ' For example, a task name macro followed by "_files" is checked as "_files".
            attachmentFolderName = attachmentFolderName.Replace(MacroFormat.CreatedDate, String.Empty)
            attachmentFolderName = attachmentFolderName.Replace(MacroFormat.CreatedDateTime, String.Empty)
            attachmentFolderName = attachmentFolderName.Replace(MacroFormat.CurrentTime, String.Empty)
            attachmentFolderName = attachmentFolderName.Replace(MacroFormat.TaskName, String.Empty)
            attachmentFolderName = attachmentFolderName.Replace(MacroFormat.CreatedYear, String.Empty)
            attachmentFolderName = attachmentFolderName.Replace(MacroFormat.CreatedMonth, String.Empty)
            If (Not AppEnvironment.AppPaths.IsValidFolderName(attachmentFolderName)) Then
                MessageBox.Show(Pelvera.SPListX.Exporting.Resources.AttachmentFolderNamePatternInvalidChars, Pelvera.SPListX.Exporting.Resources.MessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Selecting the text lets the user retype the pattern right after closing the
                ' warning.
                Me.AttachmentFolderNameMaskTextBox.SelectAll()
                Return False
            End If
        Catch exp As System.Exception
            ' Only logged; bValid is still True here, so the check counts as passed.
            Logging.LogManager.Instance.WriteToLog("ctlFolderOptions", "CheckFolderNamePatternForAttachment", exp.Message)
        End Try
        Return bValid
    End Function

    ''' <summary>
    ''' Despite the parameter name, this receives the search folder pattern.
    ''' </summary>
    Private Function CheckFolderNamePatternForSearchFolder(ByVal attachmentFolderName As String) As Boolean
        Dim bValid As Boolean = True
        Try
            attachmentFolderName = attachmentFolderName.Replace(MacroFormat.CreatedDate, String.Empty)
            attachmentFolderName = attachmentFolderName.Replace(MacroFormat.CreatedDateTime, String.Empty)
            attachmentFolderName = attachmentFolderName.Replace(MacroFormat.CurrentTime, String.Empty)
            attachmentFolderName = attachmentFolderName.Replace(MacroFormat.TaskName, String.Empty)
            ' The whole default search naming string is also removed, so the unchanged default
            ' pattern is always valid.
            attachmentFolderName = attachmentFolderName.Replace(Resources.DefaultSearchFolderNaming, String.Empty)
            ' The security role macros are stripped here as well, matching the entries this page's
            ' search macro builder offers.
            attachmentFolderName = attachmentFolderName.Replace(Pelvera.SPListX.Resources.MacroFormat.SecurityRoleDisplayMacro, String.Empty)
            attachmentFolderName = attachmentFolderName.Replace(Pelvera.SPListX.Resources.MacroFormat.SecurityRoleNameMacro, String.Empty)
            If (Not AppEnvironment.AppPaths.IsValidFolderName(attachmentFolderName)) Then
                MessageBox.Show(String.Format(MessageBoxFormatStrings.InvalidFolderFormat, CaptionText.SearchFolderName), Pelvera.SPListX.Exporting.Resources.MessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Focus comes before SelectAll so the selected invalid pattern is visible and
                ' ready to edit.
                Me.SearchFolderNameTextBox.Focus()
                Me.SearchFolderNameTextBox.SelectAll()
                Return False
            End If
        Catch exp As System.Exception
            ' An exception is logged and the function still returns True, so validation is not
            ' blocked by a failing check.
            Logging.LogManager.Instance.WriteToLog("ctlFolderOptions", "CheckFolderNamePatternForSearchFolder", exp.Message)
        End Try
        Return bValid
    End Function
#End Region

End Class
End Namespace
