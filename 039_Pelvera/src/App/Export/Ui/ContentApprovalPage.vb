' A wizard page that lets the user choose how content approval status is applied to folders and to
' files, restoring those choices from the task settings in Load and writing them back in Save.
' Each side (folder and file) has a None or Custom radio and a mode combo whose indices 0, 1 and 2
' mean specified value, reset and take from column. That index order is fixed by FillModeLists,
' and Load, Validate, Save and UpdateFieldStates all rely on it. The checkbox, combo and text
' event handlers keep the controls' enabled and visible states in step and mark the page dirty.
' Load must run before Save, because Load assigns approvalMetadata and canSetApproval, which Save
' reads.
Imports ApplicationServices
Imports Pelvera.XPlica.Exporting.Model
Imports WizardFramework

Namespace App.Export.Ui
Partial Friend Class ContentApprovalPage
    Inherits WizardPageBase
    Implements IDataTaskUIView


    ''' <summary>
    ''' Task settings passed in by the wizard. Load reads the file options, metadata, lookup and
    ''' source type from it, and FillModeLists casts it to TaskBase.
    ''' </summary>
    Private settings As TaskSettings
    ''' <summary>
    ''' Approval options object taken from settings.Metadata in Load. Load reads it to restore the
    ''' controls, and Save writes the user's choices back into it.
    ''' </summary>
    Private approvalMetadata As ContentApprovalStatus


    ''' <summary>
    ''' settings is stored before InitializeComponent and FillModeLists run, because FillModeLists
    ''' reads from it.
    ''' </summary>
    Friend Sub New(ByVal viewName As String, ByVal taskData As TaskSettings)
        MyBase.New(viewName)
        Me.settings = taskData

        InitializeComponent()
        ' Must follow InitializeComponent, since the mode combos it fills are created there.
        FillModeLists()
    End Sub

    ''' <summary>
    ''' Set in Load from the task's source type. When it is False, both group panels are disabled
    ''' and Save forces both sides to NoChange.
    ''' </summary>
    Private canSetApproval As Boolean

#Region "IDataTaskUIView implementation"

    Public ReadOnly Property SupportsCancel() As Boolean Implements IDataTaskUIView.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish is offered only when the navigator has no next view, so this page ends the wizard
    ''' only when it is the last one.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements IDataTaskUIView.SupportsFinish
        Get
            Return (Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Back is offered whenever a previous view is named, and Next whenever a following view is
    ''' named.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements IDataTaskUIView.SupportsBack
        Get
            Return (Me.Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IDataTaskUIView.SupportsNext
        Get
            Return (Me.Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Returning False lets the user go back without passing Validate, even if a required selection
    ''' is still missing.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IDataTaskUIView.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Builds the column lists and restores the saved approval choices into the controls. Any
    ''' exception is logged and swallowed, and the base Load still runs from Finally.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            ' The owner handle points at this page only for the duration of Load. Finally resets
            ' it to IntPtr.Zero, even when an exception is thrown.
            ControlHost.Current.SetOwnerHandle(Me.Handle)

            Me.FileOptions = Me.settings.FileOptions
            Me.approvalMetadata = Me.settings.Metadata
            ' Lookup has to be assigned here, because the metadata-file check below reads it
            ' through Me.Lookup.
            Me.Lookup = Me.settings.Lookup

            'Get the metadata file table
            Dim contentTable As DataTable = Me.settings.Lookup.ContentTable

            ' Approval can be set only when the task's source type equals the resource-defined
            ' source id. If the cast to TaskBase fails, the exception skips everything down to the
            ' Catch, and canSetApproval keeps its earlier value.
            If (CType(Me.settings, Pelvera.XPlica.TaskBase).GetSourceType() = ResourceStrings.SourceTypeId()) Then
                Me.canSetApproval = True
            Else
                Me.canSetApproval = False
            End If

            Me.FolderGroupPanel.Enabled = Me.canSetApproval
            Me.FileGroupPanel.Enabled = Me.canSetApproval
            ' Both sides start at mode 0 (specified value) and the first status. The Select Case
            ' below then overrides these for the stored mode.
            FolderModeComboBox.SelectedIndex = 0
            FolderStatusComboBox.SelectedIndex = 0
            FileModeComboBox.SelectedIndex = 0
            FileStatusComboBox.SelectedIndex = 0

            ' The column lists are rebuilt only when approval can be set. Clearing them first
            ' stops a repeated Load from adding duplicate column names.
            If (Me.canSetApproval) Then
                'Clear combo box items
                FolderApprovalColumnComboBox.Items.Clear()
                FolderColumnComboBox.Items.Clear()
                FileApprovalColumnComboBox.Items.Clear()
                FileColumnComboBox.Items.Clear()

                ' Columns are listed only when a metadata file is named. Otherwise the column
                ' combos stay empty, and column mode then fails Validate because nothing is
                ' selected.
                If (Me.Lookup.MetadataFile <> String.Empty) Then
                    If (Not contentTable Is Nothing) Then
                        ' Every column name goes into all four combos in the same order. This is
                        ' what lets an index found in a folder combo be reused for the matching
                        ' file combo below.
                        For Each column As DataColumn In contentTable.Columns
                            FolderApprovalColumnComboBox.Items.Add(column.ColumnName)

                            FolderColumnComboBox.Items.Add(column.ColumnName)
                            FileApprovalColumnComboBox.Items.Add(column.ColumnName)
                            FileColumnComboBox.Items.Add(column.ColumnName)
                        Next
                    End If

                    'Pre-select the first item
                    If (FolderApprovalColumnComboBox.Items.Count > 0) Then
                        Dim selectedIndex As Integer

                        'Set the status column combo
                        selectedIndex = FolderApprovalColumnComboBox.FindStringExact(ResourceStrings.DefaultStatusColumnName())
                        If (selectedIndex < 0) Then selectedIndex = 0
                        FolderApprovalColumnComboBox.SelectedIndex = selectedIndex

                        ' This reuse is valid only because both combos were filled from the same
                        ' column loop.
                        FileApprovalColumnComboBox.SelectedIndex = selectedIndex

                        'Set the comment column combo
                        selectedIndex = FolderColumnComboBox.FindStringExact(ResourceStrings.DefaultCommentColumnName())
                        If (selectedIndex < 0) Then selectedIndex = 0
                        FolderColumnComboBox.SelectedIndex = selectedIndex

                        FileColumnComboBox.SelectedIndex = selectedIndex
                    End If
                End If


                ' The stored folder option is mapped back to controls as follows: NoChange checks
                ' None; Reset picks mode 1; UseColumn picks mode 2 and re-selects the saved
                ' columns. Any other value is treated as a concrete status whose numeric value is
                ' used directly as the status combo index.
                Select Case approvalMetadata.FolderContentApprovalStatus
                    Case ContentApprovalStatusOptions.NoChange
                        Me.FolderNoneRadio.Checked = True
                    Case ContentApprovalStatusOptions.Reset
                        Me.FolderCustomRadio.Checked = True
                        Me.FolderModeComboBox.SelectedIndex = 1
                    Case ContentApprovalStatusOptions.UseColumn
                        Me.FolderCustomRadio.Checked = True
                        Me.FolderModeComboBox.SelectedIndex = 2
                        ' In column mode the Comment property holds the comment column's name, not
                        ' comment text. SelectComboItem falls back to the first column when the
                        ' saved name is no longer present.
                        SelectComboItem(FolderApprovalColumnComboBox, Me.approvalMetadata.FolderContentApprovalStatusColumnName)
                        SelectComboItem(FolderColumnComboBox, Me.approvalMetadata.FolderContentApprovalStatusComment)
                    Case Else
                        Me.FolderCustomRadio.Checked = True
                        Me.FolderModeComboBox.SelectedIndex = 0
                        ' This relies on the status combo's item order matching the numeric values
                        ' of ContentApprovalStatusOptions. Save reverses it with CType of the
                        ' selected index.
                        Me.FolderStatusComboBox.SelectedIndex = CInt(Me.approvalMetadata.FolderContentApprovalStatus)
                        Me.FolderCommentTextBox.Text = Me.approvalMetadata.FolderContentApprovalStatusComment
                End Select

                ' Same mapping as the folder side, applied to the file controls.
                Select Case approvalMetadata.FileContentApprovalStatus
                    Case ContentApprovalStatusOptions.NoChange
                        Me.FileNoneRadio.Checked = True
                    Case ContentApprovalStatusOptions.Reset
                        Me.FileCustomRadio.Checked = True
                        Me.FileModeComboBox.SelectedIndex = 1
                    Case ContentApprovalStatusOptions.UseColumn
                        Me.FileCustomRadio.Checked = True
                        Me.FileModeComboBox.SelectedIndex = 2
                        SelectComboItem(FileApprovalColumnComboBox, Me.approvalMetadata.FileContentApprovalStatusColumnName)
                        SelectComboItem(FileColumnComboBox, Me.approvalMetadata.FileContentApprovalStatusComment)
                    Case Else
                        Me.FileCustomRadio.Checked = True
                        Me.FileModeComboBox.SelectedIndex = 0
                        Me.FileStatusComboBox.SelectedIndex = CInt(Me.approvalMetadata.FileContentApprovalStatus)
                        Me.FileCommentTextBox.Text = Me.approvalMetadata.FileContentApprovalStatusComment
                End Select

            End If
        Catch ex As Exception
            ' Only the message is logged, under the load-error source. The page is left in
            ' whatever partial state it reached before the exception.
            AppHost.GetInstance().WriteToLog(String.Empty, ResourceStrings.LoadErrorSource(), ex.Message)
        Finally
            ControlHost.Current.SetOwnerHandle(IntPtr.Zero)

            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Checks only sides whose panel is enabled and whose Custom radio is checked. Mode 0 needs a
    ''' status, mode 2 needs both a status column and a comment column, and mode 1 (reset) needs
    ''' nothing. On the first gap it shows a warning at that control and returns False.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Try
            If (Me.FolderGroupPanel.Enabled) Then
                If (Me.FolderCustomRadio.Checked) Then
                    Select Case FolderModeComboBox.SelectedIndex
                        Case 0
                            If (Me.FolderStatusComboBox.SelectedItem Is Nothing) Then
                                ShowMessage(FolderStatusComboBox, ResourceStrings.SelectFolderStatusMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                        Case 2
                            If (Me.FolderApprovalColumnComboBox.SelectedItem Is Nothing) Then
                                ShowMessage(FolderApprovalColumnComboBox, ResourceStrings.SelectStatusColumnMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If

                            If (Me.FolderColumnComboBox.SelectedItem Is Nothing) Then
                                ShowMessage(FolderColumnComboBox, ResourceStrings.SelectCommentColumnMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                    End Select
                End If
            End If

            ' The same checks, applied to the file side.
            If (FileGroupPanel.Enabled) Then
                If (FileCustomRadio.Checked) Then
                    Select Case Me.FileModeComboBox.SelectedIndex
                        Case 0
                            If (Me.FileStatusComboBox.SelectedItem Is Nothing) Then
                                ShowMessage(FileStatusComboBox, ResourceStrings.SelectFileStatusMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                        Case 2
                            If (Me.FileApprovalColumnComboBox.SelectedItem Is Nothing) Then
                                ShowMessage(FileApprovalColumnComboBox, ResourceStrings.SelectStatusColumnMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If

                            If (Me.FileColumnComboBox.SelectedItem Is Nothing) Then
                                ShowMessage(FileColumnComboBox, ResourceStrings.SelectCommentColumnMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                    End Select
                End If

            End If

        Catch ex As Exception
            AppHost.GetInstance().WriteToLog(String.Empty, ResourceStrings.ValidateErrorSource(), ex.Message)
        Finally

        End Try

        ' Reached when every check passes, and also after a logged exception, so an exception
        ' inside Validate never blocks navigation.
        Return True
    End Function

    ''' <summary>
    ''' Translates the controls back into approvalMetadata, the reverse of Load. Exceptions are
    ''' logged, and the base Save always runs from Finally.
    ''' </summary>
    Public Overrides Sub Save()
        Try

            If (Me.canSetApproval) Then
                If (Me.FolderGroupPanel.Enabled) Then
                    ' If neither radio is checked, the folder values already in approvalMetadata
                    ' are left unchanged.
                    If (Me.FolderNoneRadio.Checked) Then
                        Me.approvalMetadata.FolderContentApprovalStatus = ContentApprovalStatusOptions.NoChange
                        Me.approvalMetadata.FolderContentApprovalStatusColumnName = String.Empty
                        Me.approvalMetadata.FolderContentApprovalStatusComment = String.Empty
                    ElseIf (Me.FolderCustomRadio.Checked) Then
                        Select Case Me.FolderModeComboBox.SelectedIndex
                            Case 0
                                ' The selected status index is cast straight to the enum. For
                                ' example, selecting the third status stores the option whose
                                ' value is 2. The comment is trimmed, so text made only of spaces
                                ' is saved as empty.
                                Me.approvalMetadata.FolderContentApprovalStatus = CType(FolderStatusComboBox.SelectedIndex, ContentApprovalStatusOptions)
                                Me.approvalMetadata.FolderContentApprovalStatusColumnName = String.Empty
                                Me.approvalMetadata.FolderContentApprovalStatusComment = Me.FolderCommentTextBox.Text.Trim
                            Case 1
                                Me.approvalMetadata.FolderContentApprovalStatus = ContentApprovalStatusOptions.Reset
                                Me.approvalMetadata.FolderContentApprovalStatusColumnName = String.Empty
                                Me.approvalMetadata.FolderContentApprovalStatusComment = String.Empty
                            Case 2
                                Me.approvalMetadata.FolderContentApprovalStatus = ContentApprovalStatusOptions.UseColumn
                                ' Column mode stores two column names. The status column goes in
                                ' ColumnName, and the comment column goes in the Comment property.
                                Me.approvalMetadata.FolderContentApprovalStatusColumnName = CStr(Me.FolderApprovalColumnComboBox.SelectedItem)
                                Me.approvalMetadata.FolderContentApprovalStatusComment = CStr(Me.FolderColumnComboBox.SelectedItem)
                        End Select
                    End If
                End If

                ' The file side follows exactly the same rules as the folder side.
                If (Me.FileGroupPanel.Enabled) Then
                    If (Me.FileNoneRadio.Checked) Then
                        Me.approvalMetadata.FileContentApprovalStatus = ContentApprovalStatusOptions.NoChange
                        Me.approvalMetadata.FileContentApprovalStatusColumnName = String.Empty
                        Me.approvalMetadata.FileContentApprovalStatusComment = String.Empty
                    ElseIf (FileCustomRadio.Checked) Then
                        Select Case Me.FileModeComboBox.SelectedIndex
                            Case 0
                                Me.approvalMetadata.FileContentApprovalStatus = CType(Me.FileStatusComboBox.SelectedIndex, ContentApprovalStatusOptions)
                                Me.approvalMetadata.FileContentApprovalStatusColumnName = String.Empty
                                Me.approvalMetadata.FileContentApprovalStatusComment = Me.FileCommentTextBox.Text.Trim
                            Case 1
                                Me.approvalMetadata.FileContentApprovalStatus = ContentApprovalStatusOptions.Reset
                                Me.approvalMetadata.FileContentApprovalStatusColumnName = String.Empty
                                Me.approvalMetadata.FileContentApprovalStatusComment = String.Empty
                            Case 2
                                Me.approvalMetadata.FileContentApprovalStatus = ContentApprovalStatusOptions.UseColumn
                                Me.approvalMetadata.FileContentApprovalStatusColumnName = CStr(Me.FileApprovalColumnComboBox.SelectedItem)
                                Me.approvalMetadata.FileContentApprovalStatusComment = CStr(Me.FileColumnComboBox.SelectedItem)
                        End Select
                    End If
                End If

            Else
                ' When approval cannot be set, both sides are forced to NoChange with empty column
                ' and comment values. Anything restored from settings is discarded.
                Me.approvalMetadata.FolderContentApprovalStatus = ContentApprovalStatusOptions.NoChange
                Me.approvalMetadata.FolderContentApprovalStatusColumnName = String.Empty
                Me.approvalMetadata.FolderContentApprovalStatusComment = String.Empty
                Me.approvalMetadata.FileContentApprovalStatus = ContentApprovalStatusOptions.NoChange
                Me.approvalMetadata.FileContentApprovalStatusColumnName = String.Empty
                Me.approvalMetadata.FileContentApprovalStatusComment = String.Empty
            End If


        Catch ex As Exception
            AppHost.GetInstance().WriteToLog(String.Empty, ResourceStrings.SaveErrorSource(), ex.Message)
        Finally
            ' The base Save runs even if writing approvalMetadata threw.
            MyBase.Save()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' For each side, shows either the value controls (status combo and comment box) or the column
    ''' controls (two column combos), and relabels them to match the mode. A side is skipped while
    ''' its mode combo has no selection, which happens after Items.Clear.
    ''' </summary>
    Private Sub UpdateFieldStates()
        Dim modeEnabled As Boolean = FolderModeComboBox.Enabled

        If (FolderModeComboBox.SelectedIndex > -1) Then

            Select Case Me.FolderModeComboBox.SelectedIndex
                Case 0
                    ' The panels follow the mode combo's Enabled state, so a side whose None radio
                    ' is checked keeps its value panels disabled even in mode 0.
                    Me.FolderValuePanel.Enabled = modeEnabled
                    Me.FolderColumnPanel.Enabled = modeEnabled

                    Me.FolderStatusComboBox.Visible = True
                    Me.FolderStatusLabel.Enabled = True
                    Me.FolderStatusLabel.Text = ResourceStrings.StatusLabelText()
                    Me.FolderApprovalColumnComboBox.Visible = False
                    Me.FolderApprovalCommentTextBox.Visible = False
                    Me.FolderCommentLabel.Enabled = True
                    Me.FolderCommentLabel.Text = ResourceStrings.CommentLabelText()
                    Me.FolderColumnComboBox.Visible = False
                    Me.FolderCommentTextBox.Visible = True
                ' Reset disables the panels and labels but leaves the inner controls' visibility
                ' as the previous mode set it.
                Case 1
                    Me.FolderValuePanel.Enabled = False
                    Me.FolderColumnPanel.Enabled = False

                    Me.FolderStatusLabel.Enabled = False
                    Me.FolderCommentLabel.Enabled = False
                Case 2
                    Me.FolderValuePanel.Enabled = modeEnabled
                    Me.FolderColumnPanel.Enabled = modeEnabled

                    ' Column mode hides the status combo and comment box and shows the column
                    ' combos, so the user only sees the inputs that Save reads in mode 2.
                    Me.FolderStatusComboBox.Visible = False
                    Me.FolderStatusLabel.Enabled = True
                    Me.FolderStatusLabel.Text = ResourceStrings.StatusColumnLabelText()
                    Me.FolderApprovalColumnComboBox.Visible = True
                    Me.FolderApprovalCommentTextBox.Visible = False
                    Me.FolderCommentLabel.Enabled = True
                    Me.FolderCommentLabel.Text = ResourceStrings.CommentColumnLabelText()
                    Me.FolderColumnComboBox.Visible = True
                    Me.FolderCommentTextBox.Visible = False
            End Select

        End If

        ' The file side is evaluated independently, using its own mode combo's Enabled state.
        modeEnabled = Me.FileModeComboBox.Enabled
        If (Me.FileModeComboBox.SelectedIndex > -1) Then

            Select Case Me.FileModeComboBox.SelectedIndex
                Case 0
                    Me.FileValuePanel.Enabled = modeEnabled
                    Me.FileColumnPanel.Enabled = modeEnabled

                    Me.FileStatusComboBox.Visible = True
                    Me.FileStatusLabel.Enabled = True
                    Me.FileStatusLabel.Text = ResourceStrings.StatusLabelText()
                    Me.FileApprovalColumnComboBox.Visible = False
                    Me.FileApprovalCommentTextBox.Visible = False
                    Me.FileCommentLabel.Enabled = True
                    Me.FileCommentLabel.Text = ResourceStrings.CommentLabelText()
                    Me.FileColumnComboBox.Visible = False
                    Me.FileCommentTextBox.Visible = True
                Case 1
                    Me.FileValuePanel.Enabled = False
                    Me.FileColumnPanel.Enabled = False

                    Me.FileStatusLabel.Enabled = False
                    Me.FileCommentLabel.Enabled = False
                Case 2
                    Me.FileValuePanel.Enabled = modeEnabled
                    Me.FileColumnPanel.Enabled = modeEnabled

                    Me.FileStatusComboBox.Visible = False
                    Me.FileStatusLabel.Enabled = True
                    Me.FileStatusLabel.Text = ResourceStrings.StatusColumnLabelText()
                    Me.FileApprovalColumnComboBox.Visible = True
                    Me.FileApprovalCommentTextBox.Visible = False
                    Me.FileCommentLabel.Enabled = True
                    Me.FileCommentLabel.Text = ResourceStrings.CommentColumnLabelText()
                    Me.FileColumnComboBox.Visible = True
                    Me.FileCommentTextBox.Visible = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Shared by all four radios. Both mode combos are recomputed on every change, and changing
    ''' their Enabled state raises EnabledChanged, which in turn updates the panels and labels.
    ''' </summary>
    Private Sub ModeRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderCustomRadio.CheckedChanged, FolderNoneRadio.CheckedChanged, FileNoneRadio.CheckedChanged, FileCustomRadio.CheckedChanged
        Me.FolderModeComboBox.Enabled = FolderCustomRadio.Checked
        Me.FileModeComboBox.Enabled = FileCustomRadio.Checked

        Me.IsDirty = True
        Me.NotifyStateChanged()
    End Sub

    ''' <summary>
    ''' Shared by every combo on the page. Because of that, both sides are refreshed whichever combo
    ''' changed.
    ''' </summary>
    Private Sub Selection_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileStatusComboBox.SelectedIndexChanged, FolderApprovalColumnComboBox.SelectedIndexChanged, FolderStatusComboBox.SelectedIndexChanged, FolderColumnComboBox.SelectedIndexChanged, FolderModeComboBox.SelectedIndexChanged, FileModeComboBox.SelectedIndexChanged, FileApprovalColumnComboBox.SelectedIndexChanged, FileColumnComboBox.SelectedIndexChanged
        UpdateFieldStates()
        Me.IsDirty = True
        Me.NotifyStateChanged()
    End Sub

    Private Sub Text_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileCommentTextBox.TextChanged, FolderApprovalCommentTextBox.TextChanged, FolderCommentTextBox.TextChanged, FileApprovalCommentTextBox.TextChanged
        Me.IsDirty = True
        Me.NotifyStateChanged()
    End Sub

    ''' <summary>
    ''' A side's labels and panels are enabled only when its mode combo is enabled and the selected
    ''' mode text is not the reset option. For example, if Custom is checked but the mode is reset,
    ''' the inputs stay disabled.
    ''' </summary>
    Private Sub ModeCombo_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderModeComboBox.EnabledChanged, FileModeComboBox.EnabledChanged
        Dim isEnabled As Boolean

        ' The comparison uses the item text, not index 1, so it depends on the combo holding
        ' exactly the string that FillModeLists added.
        isEnabled = Me.FolderModeComboBox.Enabled And Me.FolderModeComboBox.SelectedItem <> ResourceStrings.ResetOption()
        Me.FolderStatusLabel.Enabled = isEnabled
        Me.FolderValuePanel.Enabled = isEnabled
        Me.FolderCommentLabel.Enabled = isEnabled
        Me.FolderColumnPanel.Enabled = isEnabled

        isEnabled = Me.FileModeComboBox.Enabled And Me.FileModeComboBox.SelectedItem <> ResourceStrings.ResetOption()
        Me.FileStatusLabel.Enabled = isEnabled
        Me.FileValuePanel.Enabled = isEnabled
        Me.FileCommentLabel.Enabled = isEnabled
        Me.FileColumnPanel.Enabled = isEnabled

        Me.IsDirty = True
        Me.NotifyStateChanged()
    End Sub

    ''' <summary>
    ''' Selects the item that exactly matches itemText, or the first item when there is no match. It
    ''' does nothing on an empty list. Exceptions are logged under a fixed source name.
    ''' </summary>
    Private Sub SelectComboItem(ByVal comboBox As System.Windows.Forms.ComboBox, ByVal itemText As String)
        Try
            Dim index As Integer

            index = comboBox.FindStringExact(itemText)
            If (index < 0) Then index = 0
            If (comboBox.Items.Count > 0) Then
                comboBox.SelectedIndex = index
            End If

        Catch ex As Exception
            AppHost.GetInstance().WriteToLog("SharePointContentApprovalStatusView", ResourceStrings.SelectItemErrorSource(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills both mode combos with the three modes. Load, Save, Validate and UpdateFieldStates
    ''' interpret the resulting indices 0, 1 and 2.
    ''' </summary>
    Private Sub FillModeLists()
        Dim sourceType As String

        sourceType = CType(Me.settings, Pelvera.XPlica.TaskBase).GetSourceType()

        FolderModeComboBox.Items.Clear()
        ' The order of these adds defines what each index means: 0 is the specified value, 1 is
        ' reset and 2 is from column. Reordering them would change what Save stores for each
        ' index.
        FolderModeComboBox.Items.Add(ResourceStrings.SpecifiedValueOption())
        FolderModeComboBox.Items.Add(ResourceStrings.ResetOption())
        FolderModeComboBox.Items.Add(ResourceStrings.FromColumnOption())

        FileModeComboBox.Items.Clear()
        FileModeComboBox.Items.Add(ResourceStrings.SpecifiedValueOption())
        FileModeComboBox.Items.Add(ResourceStrings.ResetOption())
        FileModeComboBox.Items.Add(ResourceStrings.FromColumnOption())
    End Sub

End Class
End Namespace
