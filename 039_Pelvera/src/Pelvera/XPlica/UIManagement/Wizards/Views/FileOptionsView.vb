' Lets a wizard page show and edit how an export task treats files that already exist at the
' destination, and what to do with files checked out by the current user. Load copies the task's
' FileOptions into radio buttons and text boxes, Save writes the checked choices back, and
' Validate checks the prepend and append texts when new file names are chosen. CheckedChanged
' handlers keep the append panel and the checked-out group enabled to match the selection. The
' wizard-transition properties tell the navigator which buttons this page allows.
Imports PelveraTaskScheduler
Imports Pelvera.Windows
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.ApplicationServices
Imports Pelvera.XPlica.UIManagement.IncludeExcludeManagement
Imports Pelvera.XPlica.UIManagement.UIservices
Imports Pelvera.XPlica.Exporting.Model
Namespace Pelvera.XPlica.UIManagement.Wizards.Views
Friend Class FileOptionsView
    Inherits FormView
    Implements IWizardViewTransition
    ''' <summary>
    ''' Task settings given to the constructor; Load reads from its FileOptions and Save writes into
    ''' them.
    ''' </summary>
    Private _taskSettings As TaskSettings

    ''' <summary>
    ''' The settings are stored before InitializeComponent runs, so they are already set when the
    ''' controls are created.
    ''' </summary>
    Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        Me._taskSettings = settings
        Me.InitializeComponent()
    End Sub

    Public Overrides Sub Load()
        Try
            ' Window redraw is locked while many controls change at once, and it is released in
            ' the Finally block even if loading fails.
            GridView.LockWindowUpdate(Me.Handle)
            ' The new-version-as-new-file choice is offered only when the task's VersionType is 0.
            Me.NewVersionOption.Enabled = Me._taskSettings.FileOptions.VersionType = 0
            If (Not Me.newFileNameOption.Checked) Then
                Me.AppendPanel.Enabled = False
            Else
                Me.AppendPanel.Enabled = True
            End If
            ' The stored Option picks which single radio button starts checked. Only
            ' CreateWithNewFileName also fills the prepend and append text boxes.
            Select Case Me._taskSettings.FileOptions.Option
                Case Exporting.Model.FileOptions.ExistingFileSettingsOptions.DonotOverWrite
                    Me.DonotOverwriteFileRadioButton.Checked = True
                    Exit Select
                Case Exporting.Model.FileOptions.ExistingFileSettingsOptions.OverWrite
                    Me.OverwriteFileRadioButton.Checked = True
                    Exit Select
                Case Exporting.Model.FileOptions.ExistingFileSettingsOptions.CreateNewVersion
                    Me.CreateNewVersionRadioButton.Checked = True
                    Exit Select
                Case Exporting.Model.FileOptions.ExistingFileSettingsOptions.CreateNewVersionNewFile
                    Me.NewVersionOption.Checked = True
                    Exit Select
                Case Exporting.Model.FileOptions.ExistingFileSettingsOptions.CreateWithNewFileName
                    Me.newFileNameOption.Checked = True
                    Me.txtPrepend.Text = Me._taskSettings.FileOptions.PrependText
                    Me.txtAppend.Text = Me._taskSettings.FileOptions.AppendText
                    Exit Select
            End Select
            Select Case Me._taskSettings.FileOptions.UserCheckedOutAction
                Case Exporting.Model.FileOptions.CheckedOutUserOptions.LeaveAsIs
                    Me.CULeaveAsIsOption.Checked = True
                    Exit Select
                Case Exporting.Model.FileOptions.CheckedOutUserOptions.OverWriteVerision
                    Me.CUOverwriteOption.Checked = True
                    Exit Select
                Case Exporting.Model.FileOptions.CheckedOutUserOptions.Checkin
                    Me.CUCheckinOption.Checked = True
                    Exit Select
            End Select
            ' This enables the checked-out group from the stored Option, not from the radio
            ' buttons, so it matches the settings as loaded.
            Me.InvalidateControls()
            Me.AddMetadataFields()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, Resources.LoadingMessageLabel, ex.Message)
        Finally
            GridView.LockWindowUpdate(IntPtr.Zero)
            ' The base Load runs in Finally, so it still runs after an exception has been logged.
            MyBase.Load()
        End Try
    End Sub

    Public Overrides Sub Save()
        Try
            ' The first checked button in this order wins. For example, with newFileNameOption
            ' checked, Option becomes CreateWithNewFileName, both texts are copied, and
            ' UserCheckedOutAction is left unchanged.
            If (Me.DonotOverwriteFileRadioButton.Checked = True) Then
                Me._taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.DonotOverWrite
            ElseIf (Me.OverwriteFileRadioButton.Checked = True) Then
                Me._taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.OverWrite
            ElseIf Me.newFileNameOption.Checked Then
                Me._taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.CreateWithNewFileName
                Me._taskSettings.FileOptions.PrependText = Me.txtPrepend.Text
                Me._taskSettings.FileOptions.AppendText = Me.txtAppend.Text
            Else
                ' The checked-out action is saved only in this branch, that is, when neither
                ' overwrite choice nor new-file-name is checked.
                If Me.NewVersionOption.Checked Then
                    Me._taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.CreateNewVersionNewFile
                ElseIf Me.CreateNewVersionRadioButton.Checked Then
                    Me._taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.CreateNewVersion
                End If
                If Me.CULeaveAsIsOption.Checked Then
                    Me._taskSettings.FileOptions.UserCheckedOutAction = Exporting.Model.FileOptions.CheckedOutUserOptions.LeaveAsIs
                ElseIf Me.CUOverwriteOption.Checked Then
                    Me._taskSettings.FileOptions.UserCheckedOutAction = Exporting.Model.FileOptions.CheckedOutUserOptions.OverWriteVerision
                ElseIf Me.CUCheckinOption.Checked Then
                    Me._taskSettings.FileOptions.UserCheckedOutAction = Exporting.Model.FileOptions.CheckedOutUserOptions.Checkin
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, Resources.SavingMessageLabel, ex.Message)
        Finally
            MyBase.Save()
        End Try
    End Sub

    Public Overrides Function Validate() As Boolean
        Dim isValid As Boolean = True
        Try
            ' The texts are checked only when new file names are chosen. If both texts are empty,
            ' one message is shown. Otherwise each text is checked on its own, so two messages can
            ' appear.
            If newFileNameOption.Checked Then
                If String.IsNullOrEmpty(txtPrepend.Text) AndAlso String.IsNullOrEmpty(txtAppend.Text) Then
                    Me.ShowErrorMessage(Me.newFileNameOption, Resources.FileNameDefaultError, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    isValid = False
                Else
                    ' An empty text passes this check, since IndexOfAny on an empty string returns
                    ' -1. For example, prepend "v2_" and append "" is valid.
                    If Not IsValidFileName(txtAppend.Text) Then
                        isValid = False
                        Me.ShowErrorMessage(Me.newFileNameOption, Resources.errorMsgD, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    If Not IsValidFileName(txtPrepend.Text) Then
                        isValid = False
                        Me.ShowErrorMessage(Me.newFileNameOption, Resources.errorMsgD, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, Resources.ValidatingText, ex.Message)
        Finally
            GridView.LockWindowUpdate(IntPtr.Zero)
            MyBase.Load()
        End Try
        ' The error display is cleared only on success, so a failing check leaves its message
        ' against newFileNameOption.
        If (isValid) Then
            Me.ClearError()
        End If
        Return isValid
    End Function

    ''' <summary>
    ''' Handles three of the radio buttons. newFileNameOption has its own handler, and
    ''' NewVersionOption is not listed here.
    ''' </summary>
    Private Sub FileOptions_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles DonotOverwriteFileRadioButton.CheckedChanged, _
        OverwriteFileRadioButton.CheckedChanged, CreateNewVersionRadioButton.CheckedChanged
        Me.ClearError()
        ' The checked-out-user group applies only when a new version is being created, either in
        ' place or as a new file.
        Dim isEnabled As Boolean = (Me.CreateNewVersionRadioButton.Checked Or Me.NewVersionOption.Checked)
        If (Not Me.newFileNameOption.Checked) Then
            Me.AppendPanel.Enabled = False
        Else
            Me.AppendPanel.Enabled = True
        End If
        Me.CurrentUserCheckedOutGroupBox.Enabled = isEnabled
        ' Any change among these buttons marks the page as changed.
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' Builds the macro dialog's extra values. "Task Name" uses the task's name, or a resource
    ''' placeholder when the name is empty, and "Directory" uses the destination site's context
    ''' name. The dialog is then shown modally with exclamation-style macro braces.
    ''' </summary>
    Private Sub ShowMacroBuilderButton_Click(sender As System.Object, e As System.EventArgs)
        Dim builder As MacroBuilderDialog = Nothing
        Dim additionalData As Dictionary(Of String, String) = Nothing
        Try
            additionalData = New Dictionary(Of String, String)()
            If String.IsNullOrEmpty(Me._taskSettings.TaskName) = False Then
                additionalData.Add("Task Name", Me._taskSettings.TaskName)
            Else
                additionalData.Add("Task Name", Resources.CurrentTask)
            End If
            additionalData.Add("Directory", Me._taskSettings.DestinationSite.UserContextName)
            builder = New MacroBuilderDialog(additionalData)
            builder.CanResultBeEmpty = True
            builder.Text = ""
            builder.SetMacroHeaderTitle("Directory", Resources.ValuesFoundinTask)
            builder.MacroBraceStyle = MacroFieldParenthesis.Exclamation
            builder.ShowDialog()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Name, Resources.LaunchingText, ex.Message)
        Finally
            ' The dialog is disposed in Finally, whether it closed normally or an exception was
            ' logged.
            additionalData = Nothing
            If (builder IsNot Nothing) Then
                builder.Dispose()
                builder = Nothing
            End If
        End Try
    End Sub

    Private Sub InvalidateControls()
        ' Enabled only for CreateNewVersion or CreateNewVersionNewFile, the same rule the
        ' CheckedChanged handlers apply to the radio buttons.
        Dim isEnabled As Boolean = If(Me._taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.CreateNewVersion Or Me._taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.CreateNewVersionNewFile, True, False)
        Me.CurrentUserCheckedOutGroupBox.Enabled = isEnabled
        Me.CurrentUserCheckedOutGroupBox.Enabled = isEnabled
        String.IsNullOrEmpty(Me._taskSettings.Lookup.MetadataFile)
    End Sub

    Private Sub AddMetadataFields()
        Try
            If (String.IsNullOrEmpty(Me._taskSettings.Lookup.MetadataFile) = False AndAlso Me._taskSettings.Lookup.ContentTable IsNot Nothing AndAlso Me._taskSettings.Lookup.ContentTable.Columns.Count > 0) Then
                Dim column As DataColumn
                For Each column In Me._taskSettings.Lookup.ContentTable.Columns
                    If column.ColumnName.ToLower <> "_type_" And column.ColumnName.ToLower <> "path" And column.ColumnName.ToLower <> "name" Then
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, Resources.MetadataText, ex.Message)
        End Try
    End Sub

    Private Sub FindAndSelectMetadataField(ByVal sender As ComboBox, ByVal find As String)
        Try
            ' If the text is not found, FindStringExact gives -1 and the first item is chosen
            ' instead. For example, finding "Title" in a list without it selects index 0.
            Dim index As Integer = sender.FindStringExact(find)
            If index < 0 Then
                index = 0
            End If
            ' An empty list is left with no selection, because index 0 would be out of range.
            If sender.Items.Count > 0 Then
                sender.SelectedIndex = index
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.MetaDataView, Resources.SettingDefaultMetadata, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike FileOptions_CheckedChanged, this handler neither clears errors nor sets IsDirty. It
    ''' only syncs the append panel and the checked-out group.
    ''' </summary>
    Private Sub newFileNameOption_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles newFileNameOption.CheckedChanged
        Me.AppendPanel.Enabled = Me.newFileNameOption.Checked
        Me.CurrentUserCheckedOutGroupBox.Enabled = Me.CreateNewVersionRadioButton.Checked Or Me.NewVersionOption.Checked
    End Sub

    Private Function InvalidCharacters() As Char()
        ' The invalid characters are read from the resource string each time they are needed.
        Return Resources.InvalidChars.ToCharArray()
    End Function

    Private Function IsValidFileName(ByVal filename As String) As Boolean
        ' A name is valid when it contains none of the resource characters.
        Return filename.IndexOfAny(Me.InvalidCharacters()) < 0
    End Function

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish is offered on the last page, or on any page when the wizard is editing an existing
    ''' object rather than creating one. Or evaluates both sides.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            Return (Navigator.NextViewName = String.Empty) Or (TaskWizardManager.GetWizardObjectIsNewValue(MyBase.ParentForm) = False)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            ' An empty previous-view name means this is the first page, so Back is hidden.
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            ' Next is offered only when the navigator names a following view.
            Return (Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Going back never runs Validate, so invalid prepend or append text does not block moving to
    ''' the previous page.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property

End Class
End Namespace
