' Lets a wizard user decide, for folders and files separately, whether created-by and modified-by
' values are imported and where each value comes from: the choices ResourceStrings.bbp(), bbq() (a
' typed name) or bbr() (a column of the lookup data file). Load copies the task's MetadataSettings
' into the controls, Validate checks that a column is chosen wherever the bbr choice is in force,
' and Save writes the controls back into the same MetadataSettings object. Between those calls,
' event handlers keep dependent controls in step: a checkbox enables its option combo, the combo's
' choice decides whether the text box or the column combo shows, and the fail-safe panel is
' enabled while any option combo is. Each event handler also marks the page dirty and clears the
' shown error.
Imports WizardFramework
Imports Pelvera.XPlica

Namespace App.Export.Ui
''' <summary>
''' Holds four parallel rows (folder created, folder modified, file created, file modified), each
''' with a checkbox, an option combo, a label and a panel holding a text box and a column combo;
''' nearly every method repeats the same steps per row, so a change to one row usually belongs in
''' all four.
''' </summary>
Friend Class SystemUserOptionsPage
    Implements IWizardPageView

    ''' <summary>
    ''' Taken from taskSettings in Load; Save writes straight into this object, so Save before Load
    ''' throws, and the exception is only logged.
    ''' </summary>
    Private metadata As Pelvera.XPlica.Exporting.Model.MetadataSettings
    Private taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
    ''' <summary>
    ''' Only its MetadataFile is read, to decide whether column names are offered in the column
    ''' combos.
    ''' </summary>
    Private lookup As Exporting.Model.LookupDataFile
    ''' <summary>
    ''' Set in Load for the bac task type; later methods test the panels' Enabled flags, not this
    ''' field.
    ''' </summary>
    Private isLocked As Boolean = False

    ''' <summary>
    ''' The option combos are filled here, after InitializeComponent creates them, so their item
    ''' order is fixed before Load runs: index 0 holds bbp(), 1 holds bbq(), 2 holds bbr().
    ''' </summary>
    Friend Sub New(ByVal title As String, ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings)
        MyBase.New(title)
        taskSettings = settings
        InitializeComponent()
        PopulateOptionCombos()
    End Sub

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardPageView.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish is offered only where the navigator names no next view.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardPageView.SupportsFinish
        Get
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardPageView.SupportsBack
        Get
            ' Back is offered whenever a previous view exists.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardPageView.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardPageView.ValidateOnBack
        Get
            ' Going back skips Validate, so an unfinished column choice doesn't block leaving the
            ' page backwards.
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Load the source settings parameters into GUI compounds
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Load()
        ' Order matters here: each Checked and SelectedIndex assignment below raises the page's
        ' handlers when the value actually changes, which recompute combo, panel and label states
        ' and mark the page dirty.
        Try
            lookup = taskSettings.Lookup
            metadata = taskSettings.Metadata
            ' For the bac task type all three panels are disabled, and because both option panels
            ' are then off, the block further down that restores stored options and columns is
            ' skipped.
            If (taskSettings.GetTaskType() = ResourceStrings.bac()) Then
                isLocked = True
                FolderOptionsPanel.Enabled = Not isLocked
                FileOptionsPanel.Enabled = Not isLocked
                FailSafePanel.Enabled = Not isLocked
            Else
                FolderOptionsPanel.Enabled = True
                FileOptionsPanel.Enabled = True
                FailSafePanel.Enabled = True
            End If
            ' Checkboxes first take the plain import flags and each option combo starts on index
            ' 0; the stored option codes only override these inside the block further down.
            ImportFolderCreatedByCheck.Checked = metadata.ImportFolderCreatedBy
            FolderCreatedByCombo.SelectedIndex = 0
            ImportFolderModifiedByCheck.Checked = metadata.ImportFolderModifiedBy
            FolderModifiedByCombo.SelectedIndex = 0

            ' For the bbz and bca task types the file created-by checkbox is disabled and keeps
            ' whatever check state it already has, and its option combo gets no starting index
            ' here.
            If (taskSettings.GetTaskType() = ResourceStrings.bbz()) Or (taskSettings.GetTaskType() = ResourceStrings.bca()) Then
                ImportFileCreatedByCheck.Enabled = False
            Else
                ImportFileCreatedByCheck.Checked = metadata.ImportFileCreatedBy
                FileCreatedByCombo.SelectedIndex = 0
            End If
            ImportFileModifiedByCheck.Checked = metadata.ImportFileModifiedBy
            FileModifiedByCombo.SelectedIndex = 0

            ' Index 1 is only a starting value, replaced by the stored fail-safe index when a
            ' panel is enabled; a programmatic change raises no SelectionChangeCommitted, so this
            ' doesn't mark the page dirty.
            FailSafeActionCombo.SelectedIndex = 1
            ' Overrides the Enabled value just given to FailSafePanel above: from here on it
            ' follows whether any option combo is enabled.
            UpdateFailSafePanel()

            If FileOptionsPanel.Enabled Or FolderOptionsPanel.Enabled Then

                ' A failure while restoring options is logged under its own messages and does not
                ' stop the fail-safe index at the end of this block from being restored.
                Try
                    Dim ContentTable As System.Data.DataTable = taskSettings.Lookup.ContentTable
                    ' Column combos are emptied first so repeated loads don't duplicate entries;
                    ' they stay empty when there is no metadata file name or no content table, and
                    ' SelectComboItem then selects nothing.
                    ClearUserCombos()
                    If lookup.MetadataFile <> String.Empty Then
                        If Not ContentTable Is Nothing Then
                            ' Every column name goes into all four column combos in the same
                            ' order, which is what lets SelectDefaultUserColumns reuse one index
                            ' across combos.
                            For Each _collumn As DataColumn In ContentTable.Columns
                                AddUserColumn(_collumn.ColumnName)
                            Next
                            SelectDefaultUserColumns()
                        End If
                    End If
                    ' Stored codes map onto combo indexes: 0 unchecks the row, 3 selects index 0,
                    ' 1 selects index 1 and restores the typed name, 2 selects index 2 and selects
                    ' the stored column. Any other code leaves the index 0 set earlier. For
                    ' example code 2 with FolderCreatedBy naming an existing column selects that
                    ' column; if the name is missing, the first column is selected instead.
                    Select Case metadata.FolderCreatedByOptions
                        Case 0
                            ImportFolderCreatedByCheck.Checked = False
                        Case 3
                            FolderCreatedByCombo.SelectedIndex = 0
                        Case 1
                            FolderCreatedByCombo.SelectedIndex = 1
                            FolderCreatedByTextBox.Text = metadata.FolderCreatedBy
                        Case 2
                            FolderCreatedByCombo.SelectedIndex = 2
                            SelectComboItem(FolderCreatedByUserCombo, metadata.FolderCreatedBy)
                    End Select
                    ' Same code-to-index mapping as the folder created-by row.
                    Select Case metadata.FolderModifiedByOptions
                        Case 0
                            ImportFolderModifiedByCheck.Checked = False
                        Case 3
                            FolderModifiedByCombo.SelectedIndex = 0
                        Case 1
                            FolderModifiedByCombo.SelectedIndex = 1
                            FolderModifiedByTextBox.Text = metadata.FolderModifiedBy
                        Case 2
                            FolderModifiedByCombo.SelectedIndex = 2
                            SelectComboItem(FolderModifiedByUserCombo, metadata.FolderModifiedBy)
                    End Select
                    ' For the bbz and bca task types the checkbox is disabled, yet code 0 still
                    ' unchecks it and codes 1 to 3 still set its combo.
                    Select Case metadata.FileCreatedByOptions
                        Case 0
                            ImportFileCreatedByCheck.Checked = False
                        Case 3
                            FileCreatedByCombo.SelectedIndex = 0
                        Case 1
                            FileCreatedByCombo.SelectedIndex = 1
                            FileCreatedByTextBox.Text = metadata.FileCreatedBy
                        Case 2
                            FileCreatedByCombo.SelectedIndex = 2
                            SelectComboItem(FileCreatedByUserCombo, metadata.FileCreatedBy)
                    End Select
                    ' Same code-to-index mapping as the other three rows.
                    Select Case metadata.FileModifiedByOptions
                        Case 0
                            ImportFileModifiedByCheck.Checked = False
                        Case 3
                            FileModifiedByCombo.SelectedIndex = 0
                        Case 1
                            FileModifiedByCombo.SelectedIndex = 1
                            FileModifiedByTextBox.Text = metadata.FileModifiedBy
                        Case 2
                            FileModifiedByCombo.SelectedIndex = 2
                            SelectComboItem(FileModifiedByUserCombo, metadata.FileModifiedBy)
                    End Select
                Catch e As Exception
                    Global.ApplicationServices.AppHost.GetErrorLogWriter().WriteToLog(ResourceStrings.bcb(), ResourceStrings.bcc(), e.Message)
                End Try

                ' The stored value is used directly as the combo index, so it must lie within the
                ' combo's item range; an out-of-range value throws and is caught by the outer
                ' handler.
                FailSafeActionCombo.SelectedIndex = metadata.SystemUserFailSafeOptions
            End If

        Catch ex As Exception
            ' Logged with an empty first argument; any remaining steps of Load are skipped.
            Global.ApplicationServices.AppHost.GetErrorLogWriter().WriteToLog("", ResourceStrings.bal(), ex.Message)
        Finally
            ' Runs even after a failure, so the base Load always completes.
            MyBase.Load()
        End Try
    End Sub
    ''' <summary>
    ''' Validates and dispay error message if the validation fails.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Validate() As Boolean
        ' Only the bbr choice, which takes the name from a data column, is checked: it fails when
        ' the column combo is shown and enabled but nothing is selected. Rows whose checkbox is
        ' off, or whose panel group is disabled, are not checked, and a typed name under bbq
        ' passes even when empty.
        Try
            If FolderOptionsPanel.Enabled Then
                If ImportFolderCreatedByCheck.Checked Then
                    Select Case FolderCreatedByCombo.Text
                        Case ResourceStrings.bbr()
                            ' Visible and Enabled keep the check from rejecting a combo the user
                            ' can't reach, such as one hidden behind the text box or disabled
                            ' along with its panel.
                            If FolderCreatedByUserCombo.Visible AndAlso FolderCreatedByUserCombo.Enabled AndAlso FolderCreatedByUserCombo.SelectedItem Is Nothing Then
                                ' The first failing row shows its message on that combo and ends
                                ' the checks, so only one error is reported at a time.
                                ShowFieldError(FolderCreatedByUserCombo, ResourceStrings.bbu(), ResourceStrings.ay5xMZ, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                    End Select
                End If
                If ImportFolderModifiedByCheck.Checked Then
                    Select Case FolderModifiedByCombo.Text
                        Case ResourceStrings.bbr()
                            If FolderModifiedByUserCombo.Visible AndAlso FolderModifiedByUserCombo.Enabled AndAlso FolderModifiedByUserCombo.SelectedItem Is Nothing Then
                                ShowFieldError(FolderModifiedByUserCombo, ResourceStrings.bbv(), ResourceStrings.ay5xMZ, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                    End Select
                End If
            End If
            ' Same check for the file rows, reached only after every folder row passes.
            If FileOptionsPanel.Enabled Then
                If ImportFileCreatedByCheck.Checked Then
                    Select Case FileCreatedByCombo.Text
                        Case ResourceStrings.bbr()
                            If FileCreatedByUserCombo.Visible AndAlso FileCreatedByUserCombo.Enabled AndAlso FileCreatedByUserCombo.SelectedItem Is Nothing Then
                                ShowFieldError(FileCreatedByUserCombo, ResourceStrings.bbw(), ResourceStrings.ay5xMZ, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                    End Select
                End If
                If ImportFileModifiedByCheck.Checked Then
                    Select Case FileModifiedByCombo.Text
                        Case ResourceStrings.bbr()
                            If FileModifiedByUserCombo.Visible AndAlso FileModifiedByUserCombo.Enabled AndAlso FileModifiedByUserCombo.SelectedItem Is Nothing Then
                                ShowFieldError(FileModifiedByUserCombo, ResourceStrings.bbx(), ResourceStrings.ay5xMZ, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                    End Select
                End If
            End If
        Catch e As Exception
            ' The exception is logged and control falls through to Return True, so the page is
            ' then treated as valid.
            Global.ApplicationServices.AppHost.GetErrorLogWriter().WriteToLog(ResourceStrings.bbl(), ResourceStrings.bby(), e.Message)
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Store the GUI compound values into source settings parameters
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Save()
        ' The four import flags are written before the panel test, so they are stored even for the
        ' locked task type, where the option fields below keep their loaded values.
        Try
            metadata.ImportFolderCreatedBy = ImportFolderCreatedByCheck.Checked
            metadata.ImportFolderModifiedBy = ImportFolderModifiedByCheck.Checked
            metadata.ImportFileCreatedBy = ImportFileCreatedByCheck.Checked
            metadata.ImportFileModifiedBy = ImportFileModifiedByCheck.Checked

            ' Each row maps its combo text back to the code Load reads: bbp() to 3 (folder
            ' created-by) or SystemUserUpdateOptions.NullValue (other rows), bbq() to 1, bbr() to
            ' 2 or SystemUserUpdateOptions.Person. An unchecked row stores 0 with an empty name.
            ' Text matching none of the three items leaves that row's option and name unchanged.
            If FolderOptionsPanel.Enabled Or FileOptionsPanel.Enabled Then
                If ImportFolderCreatedByCheck.Checked Then

                    metadata.ImportFolderCreatedBy = True
                    Select Case FolderCreatedByCombo.Text
                        Case ResourceStrings.bbp()
                            metadata.FolderCreatedByOptions = 3
                            metadata.FolderCreatedBy = ""
                        Case ResourceStrings.bbq()
                            metadata.FolderCreatedByOptions = 1
                            ' The name is taken only from the control that UpdateCreatedByControls
                            ' made visible for this choice; trimming keeps stray spaces out of the
                            ' stored name.
                            If FolderCreatedByTextBox.Visible Then
                                metadata.FolderCreatedBy = FolderCreatedByTextBox.Text.Trim
                            Else
                                metadata.FolderCreatedBy = ""
                            End If
                        Case ResourceStrings.bbr()
                            metadata.FolderCreatedByOptions = 2
                            ' Stores the column name, not its index, so Load finds it again by
                            ' exact text even if the column order changes.
                            If FolderCreatedByUserCombo.Visible Then
                                metadata.FolderCreatedBy = FolderCreatedByUserCombo.Text
                            Else
                                metadata.FolderCreatedBy = ""
                            End If
                    End Select
                Else
                    metadata.ImportFolderCreatedBy = False
                    metadata.FolderCreatedByOptions = 0
                    metadata.FolderCreatedBy = ""
                End If

                If ImportFolderModifiedByCheck.Checked Then
                    metadata.ImportFolderModifiedBy = True
                    Select Case FolderModifiedByCombo.Text
                        Case ResourceStrings.bbp()
                            metadata.FolderModifiedByOptions = Exporting.Model.SystemUserUpdateOptions.NullValue
                            metadata.FolderModifiedBy = ""
                        Case ResourceStrings.bbq()
                            metadata.FolderModifiedByOptions = 1
                            If FolderModifiedByTextBox.Visible Then
                                metadata.FolderModifiedBy = FolderModifiedByTextBox.Text.Trim
                            Else
                                metadata.FolderModifiedBy = ""
                            End If
                        Case ResourceStrings.bbr()
                            metadata.FolderModifiedByOptions = Exporting.Model.SystemUserUpdateOptions.Person
                            If FolderModifiedByUserCombo.Visible Then
                                metadata.FolderModifiedBy = FolderModifiedByUserCombo.Text
                            Else
                                metadata.FolderModifiedBy = ""
                            End If
                    End Select
                Else
                    metadata.ImportFolderModifiedBy = False
                    metadata.FolderModifiedByOptions = 0
                    metadata.FolderModifiedBy = ""
                End If

                If ImportFileCreatedByCheck.Checked Then
                    metadata.ImportFileCreatedBy = True
                    Select Case FileCreatedByCombo.Text
                        Case ResourceStrings.bbp()
                            metadata.FileCreatedByOptions = Exporting.Model.SystemUserUpdateOptions.NullValue
                            metadata.FileCreatedBy = ""
                        Case ResourceStrings.bbq()
                            metadata.FileCreatedByOptions = 1
                            If FileCreatedByTextBox.Visible Then
                                metadata.FileCreatedBy = FileCreatedByTextBox.Text.Trim
                            Else
                                metadata.FileCreatedBy = ""
                            End If
                        Case ResourceStrings.bbr()
                            metadata.FileCreatedByOptions = 2
                            If FileCreatedByUserCombo.Visible Then
                                metadata.FileCreatedBy = FileCreatedByUserCombo.Text
                            Else
                                metadata.FileCreatedBy = ""
                            End If
                    End Select
                Else
                    metadata.ImportFileCreatedBy = False
                    metadata.FileCreatedByOptions = 0
                    metadata.FileCreatedBy = ""
                End If

                If ImportFileModifiedByCheck.Checked Then
                    metadata.ImportFileModifiedBy = True
                    Select Case FileModifiedByCombo.Text
                        Case ResourceStrings.bbp()
                            metadata.FileModifiedByOptions = Exporting.Model.SystemUserUpdateOptions.NullValue
                            metadata.FileModifiedBy = ""
                        Case ResourceStrings.bbq()
                            metadata.FileModifiedByOptions = 1
                            If FileModifiedByTextBox.Visible Then
                                metadata.FileModifiedBy = FileModifiedByTextBox.Text.Trim
                            Else
                                metadata.FileModifiedBy = ""
                            End If
                        Case ResourceStrings.bbr()
                            metadata.FileModifiedByOptions = 2
                            If FileModifiedByUserCombo.Visible Then
                                metadata.FileModifiedBy = FileModifiedByUserCombo.Text
                            Else
                                metadata.FileModifiedBy = ""
                            End If
                    End Select
                Else
                    metadata.ImportFileModifiedBy = False
                    metadata.FileModifiedByOptions = 0
                    metadata.FileModifiedBy = ""
                End If
                ' Every save with a panel enabled sets the query type to UserID, whatever was
                ' stored before.
                metadata.SystemUserIDQueryType = Pelvera.SharePoint.Remoting. _
                                    RequestManagement.UserIDQueryType.UserID
                ' Stored as the raw index, which Load assigns straight back to the same combo, so
                ' the order of that combo's items must stay fixed.
                metadata.SystemUserFailSafeOptions = FailSafeActionCombo.SelectedIndex
            End If

        Catch ex As Exception
            ' A failure part-way through leaves the fields written before it already changed in
            ' metadata.
            Global.ApplicationServices.AppHost.GetErrorLogWriter().WriteToLog(ResourceStrings.bbl(), ResourceStrings.µ(), ex.Message)
        Finally
            ' The base Save runs even after a failure.
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' Changing a combo's Enabled value raises its EnabledChanged handler, which updates that row's
    ''' label and panel; the fail-safe panel is recomputed last from the new combo states.
    ''' </summary>
    Private Sub UpdateComboStates()
        FolderCreatedByCombo.Enabled = ImportFolderCreatedByCheck.Checked
        FolderModifiedByCombo.Enabled = ImportFolderModifiedByCheck.Checked
        FileCreatedByCombo.Enabled = ImportFileCreatedByCheck.Checked
        FileModifiedByCombo.Enabled = ImportFileModifiedByCheck.Checked
        UpdateFailSafePanel()
    End Sub

    ''' <summary>
    ''' Refreshes both created-by rows whichever combo raised the event, since one handler serves
    ''' both. For bbp() the panel and label are disabled but the text box and column combo keep
    ''' their previous visibility; for bbq() the text box shows, for bbr() the column combo shows,
    ''' each enabled only while the option combo is. A row with no selection is left unchanged.
    ''' </summary>
    Private Sub UpdateCreatedByControls()
        Dim enabled As Boolean = FolderCreatedByCombo.Enabled
        If FolderCreatedByCombo.SelectedItem IsNot Nothing Then
            Dim selection As String = CType(FolderCreatedByCombo.SelectedItem, String)
            Select Case selection
                Case ResourceStrings.bbp()
                    FolderCreatedByPanel.Enabled = False
                    FolderCreatedByLabel.Enabled = False
                Case ResourceStrings.bbq()
                    FolderCreatedByPanel.Enabled = enabled
                    FolderCreatedByLabel.Enabled = enabled
                    FolderCreatedByLabel.Text = ResourceStrings.bbs()
                    FolderCreatedByUserCombo.Visible = False
                    FolderCreatedByTextBox.Visible = True
                Case ResourceStrings.bbr()
                    FolderCreatedByPanel.Enabled = enabled
                    FolderCreatedByLabel.Enabled = enabled
                    FolderCreatedByLabel.Text = ResourceStrings.bbt()
                    FolderCreatedByUserCombo.Visible = True
                    FolderCreatedByTextBox.Visible = False
            End Select
        End If
        enabled = FileCreatedByCombo.Enabled
        If FileCreatedByCombo.SelectedItem IsNot Nothing Then
            Dim fileSelection As String = CType(FileCreatedByCombo.SelectedItem, String)
            Select Case fileSelection
                Case ResourceStrings.bbp()
                    FileCreatedByPanel.Enabled = False
                    FileCreatedByLabel.Enabled = False
                Case ResourceStrings.bbq()
                    FileCreatedByPanel.Enabled = enabled
                    FileCreatedByLabel.Enabled = enabled
                    FileCreatedByLabel.Text = ResourceStrings.bbs()
                    FileCreatedByUserCombo.Visible = False
                    FileCreatedByTextBox.Visible = True
                Case ResourceStrings.bbr()
                    FileCreatedByPanel.Enabled = enabled
                    FileCreatedByLabel.Enabled = enabled
                    FileCreatedByLabel.Text = ResourceStrings.bbt()
                    FileCreatedByUserCombo.Visible = True
                    FileCreatedByTextBox.Visible = False
            End Select
        End If
        UpdateFailSafePanel()
    End Sub


    ''' <summary>
    ''' Mirror of UpdateCreatedByControls for the two modified-by rows, with the same three choices
    ''' driving the same visibility.
    ''' </summary>
    Private Sub UpdateModifiedByControls()
        Dim enabled As Boolean = FolderModifiedByCombo.Enabled
        If FolderModifiedByCombo.SelectedItem IsNot Nothing Then
            Dim selection As String = CType(FolderModifiedByCombo.SelectedItem, String)

            Select Case selection
                Case ResourceStrings.bbp()
                    FolderModifiedByPanel.Enabled = False
                    FolderModifiedByLabel.Enabled = False
                Case ResourceStrings.bbq()
                    FolderModifiedByPanel.Enabled = enabled
                    FolderModifiedByLabel.Enabled = enabled
                    FolderModifiedByLabel.Text = ResourceStrings.bbs()
                    FolderModifiedByUserCombo.Visible = False
                    FolderModifiedByTextBox.Visible = True
                Case ResourceStrings.bbr()
                    FolderModifiedByPanel.Enabled = enabled
                    FolderModifiedByLabel.Enabled = enabled
                    FolderModifiedByLabel.Text = ResourceStrings.bbt()
                    FolderModifiedByUserCombo.Visible = True
                    FolderModifiedByTextBox.Visible = False
            End Select
        End If

        enabled = FileModifiedByCombo.Enabled
        If FileModifiedByCombo.SelectedItem IsNot Nothing Then
            Dim fileSelection As String = CType(FileModifiedByCombo.SelectedItem, String)
            Select Case fileSelection
                Case ResourceStrings.bbp()
                    FileModifiedByPanel.Enabled = False
                    FileModifiedByLabel.Enabled = False
                Case ResourceStrings.bbq()
                    FileModifiedByPanel.Enabled = enabled
                    FileModifiedByLabel.Enabled = enabled
                    FileModifiedByLabel.Text = ResourceStrings.bbs()
                    FileModifiedByUserCombo.Visible = False
                    FileModifiedByTextBox.Visible = True
                Case ResourceStrings.bbr()
                    FileModifiedByPanel.Enabled = enabled
                    FileModifiedByLabel.Enabled = enabled
                    FileModifiedByLabel.Text = ResourceStrings.bbt()
                    FileModifiedByUserCombo.Visible = True
                    FileModifiedByTextBox.Visible = False
            End Select
        End If
        UpdateFailSafePanel()
    End Sub

    ''' <summary>
    ''' Enabled while at least one option combo is: with only the file modified-by box checked it
    ''' stays enabled, and with all four unchecked it is disabled.
    ''' </summary>
    Private Sub UpdateFailSafePanel()
        Dim anyEnabled As Boolean = FolderCreatedByCombo.Enabled Or FolderModifiedByCombo.Enabled Or FileCreatedByCombo.Enabled Or FileModifiedByCombo.Enabled
        FailSafePanel.Enabled = anyEnabled

    End Sub

    ''' <summary>
    ''' One handler serves all four checkboxes, so each change re-derives every combo's Enabled
    ''' state rather than only the clicked one.
    ''' </summary>
    Private Sub ImportCheck_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles ImportFolderCreatedByCheck.CheckedChanged, ImportFolderModifiedByCheck.CheckedChanged, ImportFileCreatedByCheck.CheckedChanged, ImportFileModifiedByCheck.CheckedChanged
        UpdateComboStates()
        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' The label and panel follow the combo's Enabled state but stay disabled while bbp() is
    ''' selected, matching what UpdateCreatedByControls does on a selection change.
    ''' </summary>
    Private Sub FolderCreatedByCombo_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles FolderCreatedByCombo.EnabledChanged
        Dim enabled As Boolean = FolderCreatedByCombo.Enabled And (FolderCreatedByCombo.SelectedItem <> ResourceStrings.bbp())
        FolderCreatedByLabel.Enabled = enabled
        FolderCreatedByPanel.Enabled = enabled

        IsDirty = True
        ClearError()
    End Sub

    Private Sub FileCreatedByCombo_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles FileCreatedByCombo.EnabledChanged
        Dim enabled As Boolean = FileCreatedByCombo.Enabled And (FileCreatedByCombo.SelectedItem <> ResourceStrings.bbp())
        FileCreatedByLabel.Enabled = enabled
        FileCreatedByPanel.Enabled = enabled

        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' Raised by both created-by combos; UpdateCreatedByControls refreshes both rows either way.
    ''' </summary>
    Private Sub CreatedByCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles FolderCreatedByCombo.SelectedIndexChanged, FileCreatedByCombo.SelectedIndexChanged
        UpdateCreatedByControls()
        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' Same rule as the created-by rows: label and panel stay disabled while bbp() is selected.
    ''' </summary>
    Private Sub FolderModifiedByCombo_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles FolderModifiedByCombo.EnabledChanged
        Dim enabled As Boolean = FolderModifiedByCombo.Enabled And (FolderModifiedByCombo.SelectedItem <> ResourceStrings.bbp())
        FolderModifiedByLabel.Enabled = enabled
        FolderModifiedByPanel.Enabled = enabled

        IsDirty = True
        ClearError()
    End Sub

    Private Sub FileModifiedByCombo_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles FileModifiedByCombo.EnabledChanged
        Dim enabled As Boolean = FileModifiedByCombo.Enabled And (FileModifiedByCombo.SelectedItem <> ResourceStrings.bbp())
        FileModifiedByLabel.Enabled = enabled
        FileModifiedByPanel.Enabled = enabled

        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' Raised by both modified-by combos; UpdateModifiedByControls refreshes both rows either way.
    ''' </summary>
    Private Sub ModifiedByCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles FolderModifiedByCombo.SelectedIndexChanged, FileModifiedByCombo.SelectedIndexChanged
        UpdateModifiedByControls()
        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' Typing a name only marks the page dirty; Save reads the text again itself.
    ''' </summary>
    Private Sub UserTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles FolderCreatedByTextBox.TextChanged, FolderModifiedByTextBox.TextChanged, FileCreatedByTextBox.TextChanged, FileModifiedByTextBox.TextChanged
        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted fires only for user choices, so the index Load sets doesn't mark
    ''' the page dirty, unlike the other handlers here.
    ''' </summary>
    Private Sub FailSafeActionCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) _
      Handles FailSafeActionCombo.SelectionChangeCommitted
        IsDirty = True
        ClearError()
    End Sub

    Private Sub UserCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles FolderCreatedByUserCombo.SelectedIndexChanged, FolderModifiedByUserCombo.SelectedIndexChanged, FileCreatedByUserCombo.SelectedIndexChanged, FileModifiedByUserCombo.SelectedIndexChanged
        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' The three items are added in the same order to each combo; Load selects by position while
    ''' Save, Validate and the update methods compare by item text, so reordering or renaming items
    ''' changes what is stored.
    ''' </summary>
    Private Sub PopulateOptionCombos()
        Dim _tasktype As String = taskSettings.GetTaskType()

        FolderCreatedByCombo.Items.Clear()
        FolderCreatedByCombo.Items.Add(ResourceStrings.bbp())
        FolderCreatedByCombo.Items.Add(ResourceStrings.bbq())
        FolderCreatedByCombo.Items.Add(ResourceStrings.bbr())

        FolderModifiedByCombo.Items.Clear()
        FolderModifiedByCombo.Items.Add(ResourceStrings.bbp())
        FolderModifiedByCombo.Items.Add(ResourceStrings.bbq())
        FolderModifiedByCombo.Items.Add(ResourceStrings.bbr())

        FileCreatedByCombo.Items.Clear()
        FileCreatedByCombo.Items.Add(ResourceStrings.bbp())
        FileCreatedByCombo.Items.Add(ResourceStrings.bbq())
        FileCreatedByCombo.Items.Add(ResourceStrings.bbr())

        FileModifiedByCombo.Items.Clear()
        FileModifiedByCombo.Items.Add(ResourceStrings.bbp())
        FileModifiedByCombo.Items.Add(ResourceStrings.bbq())
        FileModifiedByCombo.Items.Add(ResourceStrings.bbr())
    End Sub

    ''' <summary>
    ''' Called before refilling in Load so repeated loads start from empty column lists.
    ''' </summary>
    Private Sub ClearUserCombos()
        FolderCreatedByUserCombo.Items.Clear()
        FolderModifiedByUserCombo.Items.Clear()
        FileCreatedByUserCombo.Items.Clear()
        FileModifiedByUserCombo.Items.Clear()
    End Sub

    ''' <summary>
    ''' Keeps the four column combos identical in content and order.
    ''' </summary>
    Private Sub AddUserColumn(ByVal columnName As String)
        FolderCreatedByUserCombo.Items.Add(columnName)
        FolderModifiedByUserCombo.Items.Add(columnName)
        FileCreatedByUserCombo.Items.Add(columnName)
        FileModifiedByUserCombo.Items.Add(columnName)
    End Sub

    ''' <summary>
    ''' Picks default columns by exact name: the created-by pair looks up ResourceStrings.bbn(), the
    ''' modified-by pair ResourceStrings.bbo(), each falling back to the first column. The index
    ''' found in the folder combo is reused for the file combo. Example: with columns A, B, C and
    ''' bbn() matching B, both created-by combos select index 1; with no match both select A.
    ''' </summary>
    Private Sub SelectDefaultUserColumns()
        ' Testing one combo's count covers all four since they hold the same items; with no
        ' columns nothing is selected.
        If (FolderCreatedByUserCombo.Items.Count > 0) Then
            Dim k As Integer = 0
            k = FolderCreatedByUserCombo.FindStringExact(ResourceStrings.bbn())
            If (k < 0) Then
                k = 0
            End If
            FolderCreatedByUserCombo.SelectedIndex = k

            FileCreatedByUserCombo.SelectedIndex = k

            k = FolderModifiedByUserCombo.FindStringExact(ResourceStrings.bbo())

            If (k < 0) Then
                k = 0
            End If
            FolderModifiedByUserCombo.SelectedIndex = k
            FileModifiedByUserCombo.SelectedIndex = k
        End If

    End Sub

    ''' <summary>
    ''' Selects the item whose text equals value, or the first item when none does; an empty combo
    ''' is left with no selection. Example: items A and B with value C gives index 0, so A is
    ''' selected. Load calls this after SelectDefaultUserColumns, so a stored column overrides the
    ''' default.
    ''' </summary>
    Private Sub SelectComboItem(ByVal combo As ComboBox, ByVal value As String)
        Try
            Dim k As Integer = 0
            k = combo.FindStringExact(value)
            'If the selected domain name is not found set the index as zero.
            If (k < 0) Then
                k = 0
            End If

            'Set the selected index if there are any items in the specified dropdownlist.
            If (combo.Items.Count > 0) Then
                combo.SelectedIndex = k
            End If
        Catch ex As Exception
            ' Errors are logged and swallowed so one row's failure doesn't abort the caller.
            Global.ApplicationServices.AppHost.GetErrorLogWriter().WriteToLog(ResourceStrings.bbl(), ResourceStrings.bbm(), ex.Message)
        End Try
    End Sub

End Class
End Namespace
