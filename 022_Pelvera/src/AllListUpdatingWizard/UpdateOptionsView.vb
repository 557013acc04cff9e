' Shows and edits the options a wizard step uses for updating list items: how existing items are
' handled, whether warnings count as errors, whether the item is skipped, and whether missing
' folders are created. Load copies values from the shared TaskSettings into the controls, Validate
' blocks a choice the current action cannot use, and Save writes the controls back into the same
' TaskSettings object. The navigation properties read the Navigator's view names to decide which
' wizard buttons apply. Editing any radio button marks the view dirty.
Imports Pelvera.Windows.Management
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.Controls
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT.AllList
Imports System.Diagnostics
Namespace AllListUpdatingWizard
Friend Class UpdateOptionsView
    Inherits FormView
    Implements IWizardViewTransition

    ''' <summary>
    ''' Settings object passed in by the caller; Load reads from it and Save writes back into it, so
    ''' both act on the same instance.
    ''' </summary>
    Private m_UpdateActionTaskSettings As TaskSettings
    Private m_metadataSource As LookupDataFile

    ''' <summary>
    ''' The settings are stored before InitializeComponent, so they are in place before any
    ''' designer-wired handler can run.
    ''' </summary>
    Friend Sub New(ByVal _HelpID As String, ByVal actionTaskSettings As TaskSettings)
        MyBase.New(_HelpID)
        m_UpdateActionTaskSettings = actionTaskSettings
        InitializeComponent()
        ' Each Using block disposes the sized Icon after ToBitmap, while the controls keep the
        ' separate Bitmap it returns.
        Using informationIcon As New Icon(SystemIcons.Information, 16, 16)
            TimestampFolderBox.Image = informationIcon.ToBitmap()
        End Using
        Using exclamationIcon As New Icon(SystemIcons.Exclamation, 16, 16)
            UpdateWithoutVersionOptionBox.Image = exclamationIcon.ToBitmap()
        End Using
    End Sub

    Public Overrides Sub Load()
        MyBase.Load()
        Try
            ' Errors anywhere in this block are logged, and Load then goes on to set the remaining
            ' controls.
            CredentialHelpers.ControlInvoker.Disable(Me.Handle)
            m_metadataSource = m_UpdateActionTaskSettings.Lookup
            Dim table As DataTable = m_metadataSource.ContentTable

            ImportActionPanel.Visible = m_UpdateActionTaskSettings.ActionType = BaseActionType.UpdateAction

            ' With no reference column, the label reads "none" and the timestamp note is shown
            ' instead.
            If String.IsNullOrEmpty(m_UpdateActionTaskSettings.Metadata.ReferenceColumn) Then
                ReferenceColumnLabel.Text = "none"
                TimestampFolderBox.Visible = True
            Else
                ReferenceColumnLabel.Text = m_UpdateActionTaskSettings.Metadata.ReferenceColumn
                TimestampFolderBox.Visible = False
            End If

            ' All item options stay enabled except for an update action without a reference
            ' column, where only create-as-new remains usable. For example, UpdateAction with
            ' ReferenceColumn "" passes False and greys out the other three.
            EnableOrDisableOptions(Not (m_UpdateActionTaskSettings.ActionType = BaseActionType.UpdateAction AndAlso m_UpdateActionTaskSettings.Metadata.ReferenceColumn = String.Empty))

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Frm_UpdateActiontaskSettings", ResourceStrings.bdd(), ex.Message)
        End Try

        ' Sets a first default from the file options; when StandardActionOption is set, the Select
        ' Case below may check a different radio button.
        If m_UpdateActionTaskSettings.FileOptions.VersionSuppressRequired = True Then
            UpdateWithoutVersionOption.Checked = True
        Else
            UpdateWithVersionOption.Checked = True
        End If

        If m_UpdateActionTaskSettings.Metadata.StandardActionOption = True Then
            WarningPanel.Visible = False

            ' UpdateActionColumn and AddVersion both map to the with-version option, so saving
            ' afterwards stores AddVersion for either one. Any value not listed falls back to
            ' create-as-new.
            Select Case m_UpdateActionTaskSettings.Metadata.ItemAction
                Case ItemActionOptions.None
                    CreateAsNewListItem.Checked = True

                Case ItemActionOptions.UpdateActionColumn, ItemActionOptions.AddVersion
                    UpdateWithVersionOption.Checked = True

                Case ItemActionOptions.Overwrite
                    OverwriteExistingItemOption.Checked = True

                Case ItemActionOptions.Replace
                    UpdateWithoutVersionOption.Checked = True
                Case Else
                    CreateAsNewListItem.Checked = True
            End Select
            ' Recomputed only after the radio buttons are set, because the warning depends on
            ' whether the without-version option is enabled.
            ShowWarningMessage()
        End If

        If m_UpdateActionTaskSettings.Metadata.CountAsError = True Then
            ErrorOptionComboBox.SelectedItem = "an error"
        Else
            ErrorOptionComboBox.SelectedItem = "a warning"
        End If

        ' The checkbox is the inverse of DoesContinueWithWarnings: continuing with warnings means
        ' the item is not skipped.
        If m_UpdateActionTaskSettings.Metadata.DoesContinueWithWarnings = True Then
            SkipTheItemCheckbox.Checked = False
        Else
            SkipTheItemCheckbox.Checked = True
        End If

        ' Update, checkout and checkin actions show the fail-safe panel, but checkin hides the
        ' skip checkbox. Other action types leave both as the designer set them.
        If m_UpdateActionTaskSettings.ActionType = BaseActionType.UpdateAction Or m_UpdateActionTaskSettings.ActionType = BaseActionType.CheckoutAction Then
            FailSafePanel.Visible = True
        ElseIf m_UpdateActionTaskSettings.ActionType = BaseActionType.CheckinAction Then
            FailSafePanel.Visible = True
            SkipTheItemCheckbox.Visible = False
        End If

        CreateUnavailableFolderCheckBox.Checked = m_UpdateActionTaskSettings.FolderOptions.CreateUnavailableFolders

        IsDirty = True
    End Sub

    Public Overrides Function Validate() As Boolean
        Try
            ' Applies when the with-version option is disabled, which EnableOrDisableOptions does
            ' for an update action without a reference column. There, only create-as-new is
            ' accepted. Exceptions are logged and fall through to the base validation.
            If Not UpdateWithVersionOption.Enabled And Not CreateAsNewListItem.Checked Then
                MessageBox.Show(CreateAsNewListItem, ResourceStrings.bul(), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Frm_UpdateActiontaskSettings", ResourceStrings.bir(), ex.Message)
        End Try

        Return MyBase.Validate()
    End Function

    Public Overrides Sub Save()
        MyBase.Save()
        ' Each radio choice clears ActionColumn. AddVersion and Overwrite clear
        ' VersionSuppressRequired, Replace sets it, and None leaves it unchanged. Without
        ' StandardActionOption, the item action is stored as NotAvailable whatever is checked.
        If m_UpdateActionTaskSettings.Metadata.StandardActionOption = True Then
            If CreateAsNewListItem.Checked = True Then
                m_UpdateActionTaskSettings.Metadata.ItemAction = ItemActionOptions.None
                m_UpdateActionTaskSettings.Metadata.ActionColumn = ""
            ElseIf UpdateWithVersionOption.Checked = True Then
                m_UpdateActionTaskSettings.Metadata.ItemAction = ItemActionOptions.AddVersion
                m_UpdateActionTaskSettings.Metadata.ActionColumn = ""
                m_UpdateActionTaskSettings.FileOptions.VersionSuppressRequired = False
            ElseIf OverwriteExistingItemOption.Checked = True Then
                m_UpdateActionTaskSettings.Metadata.ItemAction = ItemActionOptions.Overwrite
                m_UpdateActionTaskSettings.Metadata.ActionColumn = ""
                m_UpdateActionTaskSettings.FileOptions.VersionSuppressRequired = False
            ElseIf UpdateWithoutVersionOption.Checked = True Then
                m_UpdateActionTaskSettings.Metadata.ItemAction = ItemActionOptions.Replace
                m_UpdateActionTaskSettings.Metadata.ActionColumn = ""
                m_UpdateActionTaskSettings.FileOptions.VersionSuppressRequired = True
            End If
        Else
            m_UpdateActionTaskSettings.Metadata.ItemAction = ItemActionOptions.NotAvailable
        End If

        ' Any selection other than the exact text "an error", including no selection, saves
        ' CountAsError as False.
        If ErrorOptionComboBox.SelectedItem = "an error" Then
            m_UpdateActionTaskSettings.Metadata.CountAsError = True
        Else
            m_UpdateActionTaskSettings.Metadata.CountAsError = False
        End If

        If SkipTheItemCheckbox.Checked = True Then
            m_UpdateActionTaskSettings.Metadata.DoesContinueWithWarnings = False
        Else
            m_UpdateActionTaskSettings.Metadata.DoesContinueWithWarnings = True
        End If

        m_UpdateActionTaskSettings.FolderOptions.CreateUnavailableFolders = CreateUnavailableFolderCheckBox.Checked
        ' Marks the Navigator dirty as well as the view, so the saved change is visible at wizard
        ' level.
        Navigator.IsDirty = True
    End Sub

    ''' <summary>
    ''' Shows the warning when at least one of the eight file or folder date and user options
    ''' differs from DoNotUpdate, and only while the without-version option is enabled. Any
    ''' exception hides the panel.
    ''' </summary>
    Private Sub ShowWarningMessage()
        Try
            WarningPanel.Visible = (m_UpdateActionTaskSettings.Metadata.FileCreatedDateOptions <> SystemDateUpdateOptions.DoNotUpdate OrElse _
                    m_UpdateActionTaskSettings.Metadata.FileModifiedDateOptions <> SystemDateUpdateOptions.DoNotUpdate OrElse _
                    m_UpdateActionTaskSettings.Metadata.FileCreatedByOptions <> SystemUserUpdateOptions.DoNotUpdate OrElse _
                    m_UpdateActionTaskSettings.Metadata.FileModifiedByOptions <> SystemUserUpdateOptions.DoNotUpdate OrElse _
                    m_UpdateActionTaskSettings.Metadata.FolderCreatedDateOptions <> SystemDateUpdateOptions.DoNotUpdate OrElse _
                    m_UpdateActionTaskSettings.Metadata.FolderModifiedDateOptions <> SystemDateUpdateOptions.DoNotUpdate OrElse _
                    m_UpdateActionTaskSettings.Metadata.FolderCreatedByOptions <> SystemUserUpdateOptions.DoNotUpdate OrElse _
                    m_UpdateActionTaskSettings.Metadata.FolderModifiedByOptions <> SystemUserUpdateOptions.DoNotUpdate) _
                    And (UpdateWithoutVersionOption.Enabled)
        Catch
            WarningPanel.Visible = False
        End Try
    End Sub

    Private Sub VersionOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        IsDirty = True
        UpdateControlBackColor()
    End Sub

    ''' <summary>
    ''' This one handler is wired to all four item radio buttons, so a change to any of them marks
    ''' the view dirty.
    ''' </summary>
    Private Sub UpdateWithoutVersionOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UpdateWithVersionOption.CheckedChanged, UpdateWithoutVersionOption.CheckedChanged, CreateAsNewListItem.CheckedChanged, OverwriteExistingItemOption.CheckedChanged
        IsDirty = True
        UpdateControlBackColor()
    End Sub

    Private Sub CreateAsNewListItem_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        IsDirty = True
        UpdateControlBackColor()
    End Sub

    Private Sub OverwriteExistingVersion_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        IsDirty = True
        UpdateControlBackColor()
    End Sub

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            ' Back is offered only when the Navigator names a previous view.
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Finish and Next are mutually exclusive: Finish applies when no next view is named,
            ' and Next applies otherwise.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' A True argument enables the three existing-item options, and False disables them.
    ''' Create-as-new is always enabled.
    ''' </summary>
    Private Sub EnableOrDisableOptions(ByVal GreyOutAddVersion As Boolean)
        CreateAsNewListItem.Enabled = True
        UpdateWithVersionOption.Enabled = GreyOutAddVersion
        OverwriteExistingItemOption.Enabled = GreyOutAddVersion
        UpdateWithoutVersionOption.Enabled = GreyOutAddVersion
    End Sub

    ''' <summary>
    ''' Selects the exact text match, or the first item when none matches, and does nothing on an
    ''' empty list. Failures are logged, not raised.
    ''' </summary>
    Private Sub SelectItemInComboBox(ByVal comboBox As ComboBox, ByVal propValue As String)
        Try
            Dim index As Integer = comboBox.FindStringExact(propValue)
            If index < 0 Then
                index = 0
            End If
            If comboBox.Items.Count > 0 Then
                comboBox.SelectedIndex = index
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.buj(), ResourceStrings.buk(), ex.Message)
        End Try
    End Sub

    Private Sub MoreInfoLabel_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
        ' Builds the target from two resource strings around the application start-up path and
        ' hands it to Process.Start.
        Process.Start(ResourceStrings.bug() & Application.StartupPath & ResourceStrings.bui())

    End Sub

    Private Sub WarningLinkMoreInfoLabel_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles WarningLinkMoreInfoLabel.LinkClicked
        ' Uses the same prefix and start-up path as the other link, with a different resource
        ' suffix.
        Process.Start(ResourceStrings.bug() & Application.StartupPath & ResourceStrings.buh())

    End Sub
End Class
End Namespace
