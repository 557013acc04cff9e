' Wizard page where the user picks a metadata file, or reuses the batch's own metadata file. For
' spreadsheet-type files it also picks a worksheet, then extracts the metadata through the task
' settings and chooses which columns to import, plus date and time formats. Load copies the stored
' settings into the controls, Save writes them back, and Validate rejects a non-empty file name
' until an extraction has enabled the Clear and View buttons. Each extraction goes through
' processStatusUpdater.StartProcess, whose ProcessStart handler reads the shared lastFilePath and
' m_sheetName fields and sets MetadataAvailable. Callers therefore assign those two fields before
' starting it and read MetadataAvailable afterwards. The suppressEvents and updatingSelection
' flags stop change handlers from re-running extraction or re-checking every column while code,
' not the user, is changing the controls.
Option Explicit On
Option Strict On
Option Infer Off
Imports Pelvera.DocKIT
Imports Pelvera.DocKIT.Configuration
Imports Pelvera.DocKIT.Data
Imports System.IO
Imports Pelvera.DocKIT.Utility
Imports System.Reflection
Imports Pelvera.DocKIT.Importing.Model

Namespace App.Scheduling
Public Class MetadataFilePage
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements Pelvera.Windows.Application.UI.IWizardViewTransition

    ''' <summary>
    ''' Read from the wizard's base object in FillDeselectColumns; only when False does that method
    ''' clear Select All before restoring the saved column checks.
    ''' </summary>
    Dim isNewTask As Boolean = False
    Dim metadataTable As DataTable
    Dim MetadataFilePath As String
    Dim isCsvFile As Boolean = False
    ''' <summary>
    ''' Scratch holder for the path being applied by the checkbox and sheet handlers; it is
    ''' reassigned each time it is used, so it carries no value between events.
    ''' </summary>
    Dim pendingPath As String
    ''' <summary>
    ''' Declared WithEvents so processStatusUpdater_ProcessStart receives its ProcessStart event;
    ''' that handler does the actual extraction and sheet-name loading for this page.
    ''' </summary>
    Private WithEvents processStatusUpdater As New Pelvera.Windows.Application.UI.ProcessStatusUpdater(False)
    ''' <summary>
    ''' Result of the last extraction run by the ProcessStart handler. That handler resets it to
    ''' False before trying again, so a failed or thrown extraction always leaves it False.
    ''' </summary>
    Dim MetadataAvailable As Boolean = False
    ''' <summary>
    ''' Row count reported by the task settings after the last successful extraction; shown in the
    ''' status label by OnExtractMetadata.
    ''' </summary>
    Dim TotalRecordCount As Long = 0
    Dim MetadataColumnCollection As New List(Of String)
    ''' <summary>
    ''' While True, the checkbox and sheet-name change handlers skip their work, so code can set
    ''' those controls during Load and Browse without starting extra extractions or clearing
    ''' content.
    ''' </summary>
    Dim suppressEvents As Boolean = False
    Dim mappingSettings As Pelvera.DocKIT.Controls.MappingSettings
    ''' <summary>
    ''' lastFilePath and m_sheetName are the inputs the ExtractMetadataProcess case reads; every
    ''' caller sets both just before StartProcess, except the Refresh button, which reuses whatever
    ''' was last set.
    ''' </summary>
    Dim lastFilePath As String = String.Empty
    Dim m_sheetName As String = String.Empty
    ''' <summary>
    ''' While True, chkSelectAll_CheckedChanged exits at once, so syncing the Select All box to the
    ''' list's state does not in turn check or uncheck every column.
    ''' </summary>
    Dim updatingSelection As Boolean = False

    Private taskSettings As App2.TaskSettings2

#Region " View Lifecycle Members "

    ''' <summary>
    ''' The settings passed here are kept only until Load, which replaces them with the navigator's
    ''' task settings.
    ''' </summary>
    Public Sub New(ByVal pszTitle As String, ByVal ParentCase As App2.TaskSettings2)
        MyBase.New(pszTitle)
        Me.taskSettings = ParentCase
        Me.InitializeComponent()
        Me.mappingPanel.Visible = True
    End Sub

#End Region

#Region " Wizard Navigation Members "
    ''' <summary>
    ''' Determines if Back operation is supported by the view.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' Back is offered only when the navigator knows a previous page.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Determines if Cancel operation is supported by the view.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Determines if Finish operation is supported by the view.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last page, or on any page when the wizard is editing an
            ' existing task rather than creating one. Or evaluates both sides, which is harmless
            ' here because neither has side effects.
            Return Navigator.NextViewName = String.Empty Or (Not Pelvera.Windows.Application.UI.WizardForm.IsNewTask(Me.ParentForm))
        End Get
    End Property

    ''' <summary>
    ''' Determines if Next operation is supported by the view.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Is called before Back operation to determine whether to validate or not.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            ' Going Back never runs Validate, so the user can leave this page with an unextracted
            ' or empty file.
            Return False
        End Get
    End Property


#End Region

#Region " Base Class Overrides "

    ''' <summary>
    ''' Loads data into the view.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Load()
        ' Events are suppressed for the whole setup so the checkbox and sheet handlers do not
        ' extract while controls are being filled. TextChanged does not check the flag, so each
        ' assignment to txtFileName still loads sheet names.
        MyBase.Load()
        suppressEvents = True
        ' The navigator's settings replace the constructor argument; every later read and write on
        ' this page uses this object.
        taskSettings = CType(Me.Navigator, App2.TaskNavigator).Tasksettings

        ' Only DBA and Category tasks show the "use batch file as metadata" panel; any other task
        ' type just shows the stored metadata path.
        If CType(taskSettings, Contracts.ITaskSettings).GetTaskType() = DBA Or CType(taskSettings, Contracts.ITaskSettings).GetTaskType() = Category Then

            ' Case: no metadata path saved yet but a batch file is set. The box stays unticked,
            ' and the text becomes the empty stored path, so TextChanged exits early.
            If String.IsNullOrEmpty(taskSettings.GetMetadataSettings().GetMetadataFilePath()) = True And CType(taskSettings, Contracts.ITaskSettings).GetBatchFilePath() <> "" Then
                Me.pnlUseBatchAsMetadata.Visible = True
                Me.UseBatchFileAsMetadataCheckBox.Checked = False
                Me.txtFileName.Text = taskSettings.GetMetadataSettings().GetMetadataFilePath()

            ElseIf String.IsNullOrEmpty(taskSettings.GetMetadataSettings().GetMetadataFilePath()) = True And taskSettings.IsBatchMode() = True And String.IsNullOrEmpty(CType(taskSettings, Contracts.ITaskSettings).GetBatchFilePath()) = True Then
                Me.pnlUseBatchAsMetadata.Visible = True
                Me.txtFileName.ForeColor = Color.Gray
                Me.cmdBrowse.Focus()
                Me.UseBatchFileAsMetadataCheckBox.Checked = True
                Me.txtFileName.Text = taskSettings.GetBatchSettings().GetMetadataFilePath()

            ElseIf taskSettings.GetMetadataSettings().GetMetadataFilePath() <> "" And taskSettings.IsBatchMode() = True And CType(taskSettings, Contracts.ITaskSettings).GetBatchFilePath() <> "" Then
                Me.pnlUseBatchAsMetadata.Visible = True
                If taskSettings.GetBatchSettings().GetMetadataFilePath() = taskSettings.GetMetadataSettings().GetMetadataFilePath() Then
                    Me.UseBatchFileAsMetadataCheckBox.Checked = True
                Else
                    Me.UseBatchFileAsMetadataCheckBox.Checked = False
                End If
                Me.txtFileName.ForeColor = Color.Gray
                Me.txtFileName.Text = taskSettings.GetMetadataSettings().GetMetadataFilePath()

            ElseIf taskSettings.GetMetadataSettings().GetMetadataFilePath() <> "" And taskSettings.IsMetadataFileModified() = True And CType(taskSettings, Contracts.ITaskSettings).GetBatchFilePath() <> "" Then
                If taskSettings.GetBatchSettings().GetMetadataFilePath() = taskSettings.GetMetadataSettings().GetMetadataFilePath() Then
                    Me.UseBatchFileAsMetadataCheckBox.Checked = True
                    Me.txtFileName.ForeColor = Color.Gray
                Else
                    Me.UseBatchFileAsMetadataCheckBox.Checked = False
                    Me.txtFileName.ForeColor = Color.Black
                End If
                Me.txtFileName.Text = taskSettings.GetMetadataSettings().GetMetadataFilePath()
            Else
                Me.pnlUseBatchAsMetadata.Visible = True
                If taskSettings.GetBatchSettings().GetMetadataFilePath() = taskSettings.GetMetadataSettings().GetMetadataFilePath() Then
                    Me.txtFileName.ForeColor = Color.Gray
                    Me.UseBatchFileAsMetadataCheckBox.Checked = True
                    Me.txtFileName.Text = taskSettings.GetBatchSettings().GetMetadataFilePath()
                Else
                    If String.IsNullOrEmpty(taskSettings.GetMetadataSettings().GetMetadataFilePath()) Then
                        Me.txtFileName.ForeColor = Color.Gray
                        Me.UseBatchFileAsMetadataCheckBox.Checked = True
                        Me.txtFileName.Text = taskSettings.GetBatchSettings().GetMetadataFilePath()
                        Me.cboSheetName.Text = taskSettings.GetBatchSettings().GetSheetName()
                    Else
                        Me.UseBatchFileAsMetadataCheckBox.Checked = False
                        Me.txtFileName.ForeColor = Color.Black
                        Me.txtFileName.Text = taskSettings.GetMetadataSettings().GetMetadataFilePath()
                    End If
                End If
            End If
        Else
            ' Outside DBA and Category tasks the batch option is hidden, and the stored path is
            ' used as is.
            Me.pnlUseBatchAsMetadata.Visible = False
            Me.txtFileName.Text = taskSettings.GetMetadataSettings().GetMetadataFilePath()
        End If

        ' The sheet list is only filled if setting txtFileName above ran TextChanged on a file
        ' with a matching extension. When a saved sheet exists, it is reselected; otherwise the
        ' first sheet is used.
        If taskSettings.GetMetadataSettings().GetSheetName() <> "" AndAlso cboSheetName.Items.Count > 0 Then
            Dim index As Integer = cboSheetName.FindStringExact(taskSettings.GetMetadataSettings().GetSheetName())
            ' FindStringExact returns -1 when not found; an index of 0 also falls to the else
            ' branch, which selects the same first item. For example, with sheets {"A","B"} and
            ' saved "B", index 1 selects "B"; with saved "Z", index -1 selects "A".
            If index > 0 Then
                cboSheetName.Text = taskSettings.GetMetadataSettings().GetSheetName()
            Else
                cboSheetName.SelectedIndex = 0
            End If
        End If

        ' Date and time formats only matter once a file is named, so the panel stays disabled on
        ' an empty path.
        DateFormatPanel.Enabled = Not String.IsNullOrEmpty(taskSettings.GetMetadataSettings().GetMetadataFilePath())

        ' An empty stored format maps to the first list entry, and Save maps the first entry back
        ' to an empty string, so the default round-trips as "".
        If taskSettings.GetMetadataSettings().GetDateFormat() = "" Then
            Me.cboDateFormat.SelectedIndex = 0
        Else
            Me.cboDateFormat.Text = taskSettings.GetMetadataSettings().GetDateFormat()
        End If

        If taskSettings.GetMetadataSettings().GetTimeFormat() = "" Then
            Me.cboTimeFormat.SelectedIndex = 0
        Else
            Me.cboTimeFormat.Text = taskSettings.GetMetadataSettings().GetTimeFormat()
        End If

        Me.cmdClear.Enabled = Not String.IsNullOrEmpty(Me.txtFileName.Text)

        Contracts.GridHelper.ReleaseMemory(IntPtr.Zero)

        ' Events are turned back on before extraction so later user changes behave normally; the
        ' extraction below is started explicitly, not through a handler.
        suppressEvents = False
        ' Extraction runs on load only when a file is named and the error provider holds no
        ' message for the text box.
        If txtFileName.Text <> "" And GetError(txtFileName) = "" Then
            lastFilePath = txtFileName.Text
            m_sheetName = cboSheetName.Text
            ' Both branches start an extraction. They differ only in whether the View button
            ' follows MetadataAvailable or is enabled outright when the settings say metadata was
            ' already extracted.
            If (taskSettings.GetMetadataSettings().IsMetadataExtracted() = False) Then
                Me.processStatusUpdater.StartProcess(Me, Literals.ProcessName.ExtractMetadataProcess, Nothing)
                Me.cmdClear.Enabled = True
                Me.cmdViewExtractedMetadata.Enabled = MetadataAvailable
                If MetadataAvailable Then
                    PopulateMetadataColumns()
                End If
            Else
                Me.processStatusUpdater.StartProcess(Me, Literals.ProcessName.ExtractMetadataProcess, Nothing)
                Me.cmdClear.Enabled = True
                Me.cmdViewExtractedMetadata.Enabled = True
                If MetadataAvailable Then
                    PopulateMetadataColumns()
                End If

            End If
        End If
        ' Saved column choices are applied after PopulateMetadataColumns has listed the columns,
        ' because FillDeselectColumns looks each saved name up in the list.
        If (MetadataAvailable) Then
            FillDeselectColumns()
        End If

    End Sub

    ''' <summary>
    ''' Rules: an empty name passes except for Forms tasks. A non-empty name needs both Clear and
    ''' View enabled, and extraction leaves View enabled only on success, so a file that failed to
    ''' extract blocks Next.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If Not MyBase.Validate() Then
            Return False
        End If
        ' Trim means a name of only spaces counts as empty.
        If Trim(Me.txtFileName.Text) = "" Then

            If CType(taskSettings, Contracts.ITaskSettings).GetTaskType() = Forms Then
                Me.ShowValidationError(Me.txtFileName, Literals.InvalidFile)
            Else
                Return True
            End If
            Return False
        End If

        If Not cmdClear.Enabled Then
            Me.ShowValidationError(Me.txtFileName, Literals.InvalidFile)
            Return False
        End If

        If Not cmdViewExtractedMetadata.Enabled Then
            Me.ShowValidationError(Me.txtFileName, Literals.InvalidFile)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Saves the data in the view.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Save()

        ' The file name is saved as typed; OnExtractMetadata is the only place that lowercases it.
        taskSettings.GetMetadataSettings().SetMetadataFilePath(Me.txtFileName.Text)
        ' SheetNamePanel is enabled only by TextChanged, for names ending in ext or ext0 that
        ' yielded sheets, so other files store an empty sheet name.
        If Me.SheetNamePanel.Enabled Then
            taskSettings.GetMetadataSettings().SetSheetName(Me.cboSheetName.Text)
        Else
            taskSettings.GetMetadataSettings().SetSheetName("")
        End If

        taskSettings.GetMetadataSettings().SetUseBatchFileAsMetadata(Me.UseBatchFileAsMetadataCheckBox.Checked)

        ' Index 0 is the default entry and is stored as an empty format, matching how Load reads
        ' it back.
        If cboDateFormat.SelectedIndex = 0 Then
            taskSettings.GetMetadataSettings().SetDateFormat("")
        Else
            taskSettings.GetMetadataSettings().SetDateFormat(cboDateFormat.Text)
        End If
        If cboTimeFormat.SelectedIndex = 0 Then
            taskSettings.GetMetadataSettings().SetTimeFormat("")
        Else
            taskSettings.GetMetadataSettings().SetTimeFormat(cboTimeFormat.Text)
        End If

        ' The checked columns are written before the base Save runs, and the navigator is then
        ' marked dirty so the wizard knows settings changed.
        SaveSelectedColumns()
        MyBase.Save()
        Navigator.IsDirty = True
    End Sub
#End Region

#Region " Formview Error "

    'Methods added to reduce as clean the code more.
    Protected Sub ShowValidationError(ByVal control As Control, ByVal errorMessage As String)
        ' Shows the error both as an icon beside the control and as a modal warning titled with
        ' the owning form's caption.
        Me.FormViewError.SetIconAlignment(control, System.Windows.Forms.ErrorIconAlignment.MiddleRight)
        Me.FormViewError.SetError(control, errorMessage)
        MessageBox.Show(errorMessage, control.FindForm().Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    Protected Sub ClearError(ByVal control As Control)
        Me.FormViewError.SetError(control, String.Empty)
    End Sub

    ''' <summary>
    ''' Returns the error provider's text for the control; Load treats an empty string as "no
    ''' error".
    ''' </summary>
    Protected Function GetError(ByVal textBoxObject As Control) As String
        Return Me.FormViewError.GetError(textBoxObject)
    End Function

    Protected Sub ClearAllErrors()
        Me.FormViewError.Clear()
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Extracts metadata directly rather than through the ProcessStart handler. blnIsExtracted
    ''' starts as MetadataAvailable, and a thrown error sets it to False and shows the message on
    ''' the file box. Unlike PopulateMetadataColumns, it lists every column, with none filtered out,
    ''' all checked.
    ''' </summary>
    Private Sub OnExtractMetadata()
        Dim blnIsExtracted As Boolean = False
        Me.Cursor = Cursors.WaitCursor
        Contracts.GridHelper.ReleaseMemory(IntPtr.Zero)
        Refresh()
        processStatusUpdater.StartProcess(Me, "", Nothing)
        blnIsExtracted = MetadataAvailable
        Try
            ' The path is stored lowercased before extraction, and the current sheet selection is
            ' stored with it.
            taskSettings.GetMetadataSettings().SetMetadataFilePath(txtFileName.Text.ToLower())
            taskSettings.GetMetadataSettings().SetSheetName(Me.cboSheetName.Text)
            blnIsExtracted = taskSettings.ExtractMetadata()
        Catch ex As Exception
            blnIsExtracted = False
            ShowValidationError(Me.txtFileName, ex.Message)
        End Try

        Me.LBColumns.Items.Clear()
        Refresh()

        If blnIsExtracted Then
            ' TotalRecordCount is whatever the last ProcessStart extraction stored; this method
            ' does not refresh it.
            Me.StatusLabel.Text = CStr(TotalRecordCount) & Literals.RecordsLoaded
            'Populate the checkbox
            Dim mdColumn As DataColumn
            For Each mdColumn In taskSettings.MetadataTable.Columns
                LBColumns.Items.Add(mdColumn.ColumnName, True)
            Next
            Me.chkSelectAll.Enabled = True
            Me.chkSelectAll.Checked = True
            Me.DateFormatPanel.Enabled = True
            Me.DateFormatPanel.Visible = True
        Else
            Me.StatusLabel.Text = String.Empty
            Me.DateFormatPanel.Enabled = False
        End If

        Contracts.GridHelper.ReleaseMemory(Me.Handle)
        ' View follows the extraction result, while Clear is enabled either way so a bad file can
        ' still be cleared.
        Me.cmdViewExtractedMetadata.Enabled = blnIsExtracted
        Me.cmdClear.Enabled = True
        Me.Cursor = Cursors.Default
        Contracts.GridHelper.ReleaseMemory(IntPtr.Zero)
        Refresh()
    End Sub

    ''' <summary>
    ''' Resets the page to "no file". Setting the text to empty runs TextChanged, which disables the
    ''' sheet panel and marks the page dirty. If the batch box was ticked, unticking it runs its
    ''' handler, which calls this method once more; that second pass finds the box already unticked
    ''' and stops.
    ''' </summary>
    Private Sub ClearContent()
        Me.txtFileName.Text = ""
        Me.UseBatchFileAsMetadataCheckBox.Checked = False
        Me.cmdViewExtractedMetadata.Enabled = False
        Me.LBColumns.Items.Clear()
        ' The saved column filter is emptied too, so clearing the file also drops the column
        ' selection that Save would otherwise write.
        taskSettings.GetMetadataSettings().GetColumnFilter().Clear()
        Me.cboSheetName.Items.Clear()
        Me.cmdClear.Enabled = False
        Me.DateFormatPanel.Enabled = False
        Me.Panel20.Enabled = False
        Me.chkSelectAll.Checked = False
        Me.lblCounts.Text = "0"
        Me.StatusLabel.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Fills the sheet dropdown from the workbook named in the text box; on failure the list stays
    ''' empty and the message is shown on the file box, which leaves TextChanged disabling the sheet
    ''' panel.
    ''' </summary>
    Private Sub OnLoadWorksheetsInDropdownList()
        Me.cboSheetName.Items.Clear()
        Try
            Me.cboSheetName.Items.AddRange(Contracts.ConnectionStringBuilder.GetSheetNames(txtFileName.Text).ToArray())
        Catch ex As Exception
            ShowValidationError(Me.txtFileName, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Populate the metadata columns based on the checkbox selection
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopulateMetadataColumns()
        ' Rebuilds the column list from the extracted table, skipping any column whose name
        ' matches RFID or Title ignoring case. Every listed column starts checked; the saved
        ' filter is applied afterwards by FillDeselectColumns.
        Try
            LBColumns.Items.Clear()
            If MetadataAvailable Then
                Panel20.Enabled = True
                'Populate the checkbox
                Dim mdColumn As DataColumn
                For Each mdColumn In taskSettings.MetadataTable.Columns
                    If Not String.Equals(RFID, mdColumn.ColumnName.ToLower, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(Title, mdColumn.ColumnName.ToLower, StringComparison.InvariantCultureIgnoreCase) Then
                        LBColumns.Items.Add(mdColumn.ColumnName, True)
                    End If
                Next
                ' updatingSelection is cleared first, so ticking Select All runs its handler and
                ' keeps every item checked, then the label shows the count. For example, 5 columns
                ' with one named like Title gives "4".
                updatingSelection = False
                Me.chkSelectAll.Checked = True
                Me.lblCounts.Text = LBColumns.CheckedItems.Count.ToString()
            Else
                Panel20.Enabled = False
                Me.chkSelectAll.Checked = False
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.FullName, MetadataCopy, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the columns checked by the user
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveSelectedColumns()
        ' The filter is cleared before the checked names are added, so it ends up matching the
        ' list exactly; with nothing checked, an empty filter is committed.
        Try
            taskSettings.GetMetadataSettings().GetColumnFilter().Clear()

            For Each m_columnName As String In LBColumns.CheckedItems
                Me.taskSettings.GetMetadataSettings().GetColumnFilter().AddColumn(m_columnName)
            Next

            taskSettings.GetMetadataSettings().GetColumnFilter().Commit()

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.FullName, "Unable to save metadata columns to import.", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Update the columns selected by the user
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillDeselectColumns()
        ' Restores saved column choices onto a freshly populated list. For an existing task,
        ' Select All is unticked first, and its handler unchecks every item. Then only the saved
        ' names are rechecked, for example columns A, B, C with saved {A, C}, giving a count of 2.
        Try
            isNewTask = CType(Me.ParentForm, Pelvera.Windows.Application.UI.WizardForm).WizardBaseObject.ISNewTask
            ' A column count is never negative, so this test turns on isNewTask alone.
            If taskSettings.GetMetadataSettings().GetColumnFilter().GetColumns().Count >= 0 And isNewTask = False Then
                Me.chkSelectAll.Checked = False
            End If

            Dim strCommas As String
            For Each strCommas In taskSettings.GetMetadataSettings().GetColumnFilter().GetColumns()
                Try
                    ' Saved names no longer in the list return -1 and are skipped, so a column
                    ' dropped from the file is silently ignored.
                    Dim found As Integer = Me.LBColumns.Items.IndexOf(strCommas)
                    If Not found.Equals(-1) Then
                        Me.LBColumns.SetItemChecked(found, True)
                    End If
                    ' Once every item is checked, Select All is ticked with updatingSelection set,
                    ' so its handler does not run a second check-all pass.
                    If Me.LBColumns.CheckedItems.Count = Me.LBColumns.Items.Count Then
                        Me.updatingSelection = True
                        Me.chkSelectAll.Checked = True
                        Me.updatingSelection = False
                    End If
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.FullName, "Unable to filter columns.", ex.Message)
                End Try
            Next
            Me.lblCounts.Text = Me.LBColumns.CheckedItems.Count.ToString()
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.FullName, "Unable to load column names.", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks or unchecks all columns in the listbox
    ''' </summary>
    ''' <param name="userClick">True to check all columns, False to uncheck them</param>
    ''' <remarks></remarks>
    Private Sub SetAllColumnsChecked(ByVal userClick As Boolean)
        ' Each SetItemChecked raises ItemCheck, which keeps the count label and Select All in step
        ' as items change.
        Try
            Dim intCount As Integer = 0
            For intCount = 0 To Me.LBColumns.Items.Count - 1
                Me.LBColumns.SetItemChecked(intCount, userClick)
            Next
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.FullName, "Unable to check all items in the Column listbox.", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Set focus to the columns listbox
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LBColumns_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBColumns.MouseHover
        ' Gives the column list focus on hover, so the mouse wheel and keys act on it without a
        ' click.
        Me.LBColumns.Select()

    End Sub

    ''' <summary>
    ''' Set Dirty flag to true
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MarkDirty(ByVal sender As Object, ByVal e As System.EventArgs)
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Fired when a process is started
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' Does the work for the page's two named processes; extraction and sheet loading both go
        ' through here.
        Select Case e.ProcessName

            Case Literals.ProcessName.ExtractMetadataProcess
                ' Reset before trying, so any exception below leaves the flag False for the caller
                ' to read.
                MetadataAvailable = False
                Try
                    processStatusUpdater.OnProcessStatusUpdate(Literals.FetchingSchema)
                    processStatusUpdater.MarqueeStyle = True

                    ' Inputs come from lastFilePath and m_sheetName, not the controls, which is
                    ' why callers set those fields before StartProcess.
                    taskSettings.MetadataFileName = lastFilePath
                    taskSettings.MetadataSheetName = m_sheetName

                    taskSettings.GetMetadataSettings().SetMetadataFilePath(lastFilePath)
                    taskSettings.GetMetadataSettings().SetSheetName(m_sheetName)
                    MetadataAvailable = taskSettings.ExtractMetadata()
                    TotalRecordCount = taskSettings.GetRecordCount()
                    Me.cmdViewExtractedMetadata.Enabled = MetadataAvailable
                    Me.DateFormatPanel.Enabled = MetadataAvailable
                    Me.cmdClear.Enabled = True
                Catch ex As Exception
                    MetadataAvailable = False
                    ' The error is shown through Invoke with ShowErrorDelegate, so
                    ' ShowValidationError runs on the control's own thread.
                    Me.Invoke(New ShowErrorDelegate(AddressOf ShowValidationError), Me.txtFileName, ex.Message)
                Finally
                    ' The marquee is switched off whether extraction succeeded or threw.
                    processStatusUpdater.MarqueeStyle = False
                End Try

            ' Sheet names are loaded into the dropdown; errors are handled inside
            ' OnLoadWorksheetsInDropdownList.
            Case Literals.ProcessName.GetSheetNamesProcess
                processStatusUpdater.MarqueeStyle = True
                processStatusUpdater.OnProcessStatusUpdate(Literals.FetchingWorksheets)
                OnLoadWorksheetsInDropdownList()
                processStatusUpdater.MarqueeStyle = False
        End Select
    End Sub

    ''' <summary>
    ''' Set Dirty flag to true when the date or time format changes.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DateTimeFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTimeFormat.SelectedIndexChanged, cboDateFormat.SelectedIndexChanged
        ' Only marks the page dirty; the chosen formats are read from the combo boxes in Save.
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Export Metadata to CSV file
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CSVToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CSVToolStripMenuItem.Click

        ' Copies an embedded sample CSV into a new timestamped folder under the temporary path and
        ' opens it with the shell. Forms tasks get one sample and all other task types another;
        ' any failure is logged and nothing is shown.
        Dim strData As Stream = Nothing

        Dim bf As FileStream = Nothing
        Dim blReader As StreamReader = Nothing
        Dim gstrContent As String = Nothing

        Dim m_fileStreamWriter As StreamWriter = Nothing

        Dim filePath As String = Nothing
        Dim dateTimeFormat As String = My.Resources.DateTimeFormat

        Try
            'GET THE TEMP PATH
            filePath = System.IO.Path.Combine(Contracts.AppPaths.TemporaryFolderPath(), Date.Now.ToString(dateTimeFormat))

            If CType(taskSettings, Contracts.ITaskSettings).GetTaskType() = Forms Then
                'READ FROM THE RESOURCE
                strData = Assembly.GetExecutingAssembly().GetManifestResourceStream(My.Resources.forms31csv)
                'CHECK WHETHER THE STREAM IS AVAILABLE OR NOT
                If strData IsNot Nothing Then
                    'CHECK WHETHER THE DIRECTORY EXISTS OR NOT
                    If Not Directory.Exists(filePath) Then
                        'IF NOT CREATE A NEW DIRECTORY
                        Directory.CreateDirectory(filePath)
                    End If
                    'CREATE THE CSV FILE 
                    bf = New FileStream(String.Concat(filePath, My.Resources.formelvia31csv), FileMode.OpenOrCreate, FileAccess.ReadWrite)
                    blReader = New StreamReader(strData)
                    gstrContent = blReader.ReadToEnd()
                    m_fileStreamWriter = New StreamWriter(bf)
                    m_fileStreamWriter.Write(gstrContent)
                    If m_fileStreamWriter IsNot Nothing Then
                        m_fileStreamWriter.Flush()
                    End If
                    ' Process.Start on a file path opens it with whatever program the system
                    ' associates with that file type.
                    Diagnostics.Process.Start(String.Concat(filePath, My.Resources.formelvia31csv))
                End If
            Else
                'READ FROM THE RESOURCE
                strData = Assembly.GetExecutingAssembly().GetManifestResourceStream(My.Resources.forms32csv)
                'CHECK WHETHER THE STREAM IS AVAILABLE OR NOT
                If strData IsNot Nothing Then
                    'CHECK WHETHER THE DIRECTORY EXISTS OR NOT
                    If Not Directory.Exists(filePath) Then
                        'IF NOT CREATE A NEW DIRECTORY
                        Directory.CreateDirectory(filePath)
                    End If
                    'CREATE THE CSV FILE 
                    bf = New FileStream(String.Concat(filePath, My.Resources.formelvia32csv), FileMode.OpenOrCreate, FileAccess.ReadWrite)
                    blReader = New StreamReader(strData)
                    gstrContent = blReader.ReadToEnd()
                    m_fileStreamWriter = New StreamWriter(bf)
                    m_fileStreamWriter.Write(gstrContent)
                    If m_fileStreamWriter IsNot Nothing Then
                        m_fileStreamWriter.Flush()
                    End If
                    Diagnostics.Process.Start(String.Concat(filePath, My.Resources.formelvia32csv))
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ApplicationName, My.Resources.ExportToCsvMessage, ex)
        Finally
            ' The resource stream is closed and the writer flushed and closed here on both success
            ' and failure; closing the writer also closes its file stream.
            If strData IsNot Nothing Then
                strData.Close()
                strData.Dispose()
                strData = Nothing
            End If
            If m_fileStreamWriter IsNot Nothing Then
                m_fileStreamWriter.Flush()
                m_fileStreamWriter.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Export Metadata to Excel
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub EXCELToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EXCELToolStripMenuItem.Click

        ' Same flow as the CSV export, but the workbook is binary, so it is copied in raw byte
        ' chunks instead of read as text.
        Dim strData As Stream = Nothing

        Dim bf As FileStream = Nothing
        Dim blReader As BinaryReader = Nothing
        Dim gstrContent As String = Nothing

        Dim m_fileStreamWriter As BinaryWriter = Nothing

        Dim filePath As String = Nothing
        Dim dateTimeFormat As String = My.Resources.DateTimeFormat

        Try
            'GET THE TEMP PATH
            filePath = System.IO.Path.Combine(Contracts.AppPaths.TemporaryFolderPath(), Date.Now.ToString(dateTimeFormat))
            If CType(taskSettings, Contracts.ITaskSettings).GetTaskType() = Forms Then
                'READ FROM THE RESOURCE
                strData = Assembly.GetExecutingAssembly().GetManifestResourceStream(My.Resources.forms31xls)
                'CHECK WHETHER THE STREAM IS AVAILABLE OR NOT
                If strData IsNot Nothing Then
                    'CHECK WHETHER THE DIRECTORY EXISTS OR NOT
                    If Not Directory.Exists(filePath) Then
                        'IF NOT CREATE A NEW DIRECTORY
                        Directory.CreateDirectory(filePath)
                    End If
                    'CREATE THE EXCEL FILE 
                    bf = New FileStream(String.Concat(filePath, My.Resources.formelvia31xls), FileMode.OpenOrCreate, FileAccess.ReadWrite)
                    m_fileStreamWriter = New BinaryWriter(bf)
                    If m_fileStreamWriter IsNot Nothing Then
                        ' In VB this array has 4097 elements. A 10000-byte resource is read as
                        ' 4097, 4097 and 1806 bytes, then 0 ends the loop; only byteReadLength
                        ' bytes are written each pass, so clearing the buffer does not change the
                        ' output.
                        Dim bytes(4096) As Byte
                        Dim byteReadLength As Integer = strData.Read(bytes, 0, bytes.Length)
                        While byteReadLength > 0
                            m_fileStreamWriter.Write(bytes, 0, byteReadLength)
                            Array.Clear(bytes, 0, bytes.Length)
                            byteReadLength = strData.Read(bytes, 0, bytes.Length)
                        End While
                    End If
                    If m_fileStreamWriter IsNot Nothing Then
                        m_fileStreamWriter.Flush()
                    End If
                    Diagnostics.Process.Start(String.Concat(filePath, My.Resources.formelvia31xls))
                End If
            Else
                'READ FROM THE RESOURCE
                strData = Assembly.GetExecutingAssembly().GetManifestResourceStream(My.Resources.forms32xls)
                'CHECK WHETHER THE STREAM IS AVAILABLE OR NOT
                If strData IsNot Nothing Then
                    'CHECK WHETHER THE DIRECTORY EXISTS OR NOT
                    If Not Directory.Exists(filePath) Then
                        'IF NOT CREATE A NEW DIRECTORY
                        Directory.CreateDirectory(filePath)
                    End If
                    'CREATE THE EXCEL FILE 
                    bf = New FileStream(String.Concat(filePath, My.Resources.formelvia32xls), FileMode.OpenOrCreate, FileAccess.ReadWrite)
                    m_fileStreamWriter = New BinaryWriter(bf)
                    If m_fileStreamWriter IsNot Nothing Then
                        Dim bytes(4096) As Byte
                        Dim byteReadLength As Integer = strData.Read(bytes, 0, bytes.Length)
                        While byteReadLength > 0
                            m_fileStreamWriter.Write(bytes, 0, byteReadLength)
                            Array.Clear(bytes, 0, bytes.Length)
                            byteReadLength = strData.Read(bytes, 0, bytes.Length)
                        End While
                    End If
                    If m_fileStreamWriter IsNot Nothing Then
                        m_fileStreamWriter.Flush()
                    End If
                    Diagnostics.Process.Start(String.Concat(filePath, My.Resources.formelvia32xls))
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ApplicationName, My.Resources.ExportToCsvMessage, ex)
        Finally
            If strData IsNot Nothing Then
                strData.Close()
                strData.Dispose()
                strData = Nothing
            End If
            If m_fileStreamWriter IsNot Nothing Then
                m_fileStreamWriter.Flush()
                m_fileStreamWriter.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Browse the file via OpenDialog and start the extract metadata process
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click

        ' Picks a file and extracts it at once. suppressEvents stays True throughout, so the sheet
        ' selection made by TextChanged does not trigger a second extraction through
        ' cboSheetName_SelectedIndexChanged.
        Try
            ClearError(Me.txtFileName)
            suppressEvents = True
            Me.ExternalMetadataFileSelectorDialog.Title = "Select a Metadata File"
            ' On Cancel, Exit Sub still runs the Finally block, so suppressEvents is restored.
            If ExternalMetadataFileSelectorDialog.ShowDialog() = DialogResult.Cancel Then

                ' The file dialog can change the process's current directory, so it is reset to
                ' the application path on both cancel and accept.
                Environment.CurrentDirectory = Contracts.AppPaths.ApplicationPath()
                Exit Sub
            End If

            Environment.CurrentDirectory = Contracts.AppPaths.ApplicationPath()
            Refresh()
            txtFileName.Text = ExternalMetadataFileSelectorDialog.FileName

            lastFilePath = txtFileName.Text
            m_sheetName = cboSheetName.Text
            processStatusUpdater.StartProcess(Me, Literals.ProcessName.ExtractMetadataProcess, Nothing)
            ' MetadataAvailable is read here as the ProcessStart handler left it, and the column
            ' list is rebuilt only when extraction succeeded.
            If MetadataAvailable Then
                PopulateMetadataColumns()
            End If
            Me.cmdClear.Enabled = True

            Me.cmdViewExtractedMetadata.Enabled = MetadataAvailable
            ' Ticked only when the chosen file is the batch metadata file, as TextChanged set it.
            ' Set while suppressEvents is True, so the chosen file and its columns stay in place.
            Me.UseBatchFileAsMetadataCheckBox.Checked = (taskSettings.GetBatchSettings().GetMetadataFilePath() = txtFileName.Text)
            Me.DateFormatPanel.Enabled = MetadataAvailable
            ClearError(Me.txtFileName)
        Catch ex As Exception
            ' On failure, Clear and View are disabled, so Validate rejects the page until another
            ' file is chosen.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.Name, Literals.SelectFileMessage, ex.Message)
            Me.cmdClear.Enabled = False
            Me.cmdViewExtractedMetadata.Enabled = False

            Me.DateFormatPanel.Enabled = False

            Me.ClearError(Me.txtFileName)

        Finally
            suppressEvents = False
        End Try

    End Sub

    ''' <summary>
    ''' Show the menu of sample metadata files
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ViewSampleMetadataButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewSampleMetadataButton.Click

        ' Drops the sample-file menu directly below the button: x 0, y equal to the button's
        ' height.
        Me.ContextMenuStrip1.Show(Me.ViewSampleMetadataButton, New Point(0, Me.ViewSampleMetadataButton.Height))
    End Sub

    ''' <summary>
    ''' Show a Inputbox and accept user input
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HiddenSheetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HiddenSheetButton.Click

        Dim strSheetName As String = String.Empty
        ' InputBox returns an empty string on Cancel, and that case, like a name already listed,
        ' adds nothing.
        strSheetName = InputBox(Literals.HiddenSheetMessage, Literals.HiddenSheetAction)

        If Not String.IsNullOrEmpty(strSheetName) And Not cboSheetName.Items.Contains(strSheetName) Then
            Dim index As Integer = cboSheetName.Items.Add(strSheetName)
            ' Selecting the new entry raises cboSheetName_SelectedIndexChanged, which extracts
            ' when events are not suppressed; extraction is then started here as well.
            cboSheetName.SelectedIndex = index
            lastFilePath = txtFileName.Text
            m_sheetName = cboSheetName.Text
            processStatusUpdater.StartProcess(Me, Literals.ProcessName.ExtractMetadataProcess, Nothing)
            If MetadataAvailable Then
                PopulateMetadataColumns()
            End If
        End If
    End Sub

    Private Sub cmdViewExtractedMetadata_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdViewExtractedMetadata.Click
        ' Extraction is re-run from the current text and sheet before the viewer opens, so the
        ' dialog shows the file as it is now.
        lastFilePath = txtFileName.Text
        m_sheetName = cboSheetName.Text

        processStatusUpdater.StartProcess(Me, Literals.ProcessName.ExtractMetadataProcess, Nothing)
        Me.cmdClear.Enabled = True
        Me.cmdViewExtractedMetadata.Enabled = MetadataAvailable
        Me.DateFormatPanel.Enabled = MetadataAvailable
        If MetadataAvailable Then
            Dim frmData As ActivityDialogs.ComputationDialog
            ' The dialog pages through records using the task settings as its reader, and it is
            ' disposed as soon as its modal display ends.
            frmData = New ActivityDialogs.ComputationDialog(True)
            frmData.ShowComputation = False
            frmData.RecordCount = taskSettings.GetRecordCount()
            frmData.PagewiseReader = Me.taskSettings
            frmData.m_tasksettings = Me.taskSettings
            frmData.ShowDialog()
            frmData.Dispose()
            frmData = Nothing
        End If
        Me.FindForm().Refresh()
    End Sub

    ''' <summary>
    ''' Clearing counts as a change, so the page is marked dirty even when it was already empty.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Me.ClearContent()
        ClearError(Me.txtFileName)

        IsDirty = True
    End Sub

    Private Sub ShowMetadataDetails(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Opens a modal details view over the same task settings.
        Dim detailsDialog As ActivityDialogs.MetadataDetailsDialog = New ActivityDialogs.MetadataDetailsDialog(taskSettings)
        detailsDialog.ShowDialog()
    End Sub

    Private Sub UseBatchFileAsMetadataCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseBatchFileAsMetadataCheckBox.CheckedChanged

        Try
            ' Skipped while code is setting the box (Load, Browse, or TextChanged's unticking), so
            ' only user clicks load or clear content.
            If suppressEvents = False Then
                If Me.UseBatchFileAsMetadataCheckBox.Checked Then
                    ' Ticking loads the batch's metadata path into the box, which runs TextChanged
                    ' to load sheets, then extracts. An empty batch path changes nothing but still
                    ' marks the page dirty.
                    pendingPath = taskSettings.GetBatchSettings().GetMetadataFilePath()
                    If pendingPath <> "" Then
                        Me.txtFileName.ForeColor = Color.Gray
                        Me.txtFileName.Text = pendingPath
                        lastFilePath = txtFileName.Text
                        m_sheetName = cboSheetName.Text
                        processStatusUpdater.StartProcess(Me, Literals.ProcessName.ExtractMetadataProcess, Nothing)
                        If MetadataAvailable Then
                            PopulateMetadataColumns()
                        End If
                    End If
                Else
                    ' Unticking empties the file box and clears all extracted content and the
                    ' saved column filter.
                    pendingPath = taskSettings.GetBatchSettings().GetMetadataFilePath()
                    Me.txtFileName.Text = ""
                    If suppressEvents = False Then
                        ClearContent()
                    End If
                End If
                IsDirty = True
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.Name, Literals.SelectSheetMessage, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on every text change, even while suppressEvents is True. It disables the sheet panel
    ''' first, then re-enables it only for names ending in ext or ext0 that yield at least one
    ''' sheet.
    ''' </summary>
    Private Sub txtFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged

        Try
            SheetNamePanel.Enabled = False

            ClearError(Me.txtFileName)
            IsDirty = True
            ' An empty or blank name stops here, leaving the sheet panel disabled and the error
            ' cleared.
            If Trim(txtFileName.Text) = "" Then
                Exit Sub
            End If

            ' Names without those endings (case is ignored) get no sheet list; the batch box is
            ' still synced to whether the name equals the batch metadata path.
            If Not (txtFileName.Text.ToLower().EndsWith(ext) Or txtFileName.Text.ToLower().EndsWith(ext0)) Then
                Me.cboSheetName.Items.Clear()
                If taskSettings.GetBatchSettings().GetMetadataFilePath() = txtFileName.Text Then
                    Me.txtFileName.ForeColor = Color.Gray
                    ' If this changes the checkbox while suppressEvents is False, its
                    ' CheckedChanged handler runs. The unchecking below is done with events
                    ' suppressed, so the typed name and the content stay.
                    Me.UseBatchFileAsMetadataCheckBox.Checked = True
                Else
                    Dim wasSuppressed As Boolean = suppressEvents
                    suppressEvents = True
                    Me.UseBatchFileAsMetadataCheckBox.Checked = False
                    suppressEvents = wasSuppressed
                    Me.txtFileName.ForeColor = Color.Black
                End If
                Exit Sub
            End If

            Me.ParentForm.Refresh()
            Me.SheetNamePanel.Enabled = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' Sheet loading goes through the ProcessStart handler, and the wait cursor is shown
            ' for its duration.
            processStatusUpdater.StartProcess(Me, Literals.ProcessName.GetSheetNamesProcess, Nothing)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Me.cboSheetName.Enabled = cboSheetName.Items.Count > 0
            SheetNamePanel.Enabled = cboSheetName.Enabled
            If cboSheetName.Enabled Then
                ' Same rule as in Load: reselect the saved sheet if it sits past the first entry,
                ' otherwise pick the first sheet.
                Dim index As Integer = cboSheetName.FindStringExact(taskSettings.GetMetadataSettings().GetSheetName())
                If index > 0 Then
                    cboSheetName.Text = taskSettings.GetMetadataSettings().GetSheetName()
                Else
                    cboSheetName.SelectedIndex = 0
                End If
                ClearError(Me.txtFileName)
            End If
            ' The box is ticked only when the name equals the batch metadata path. Ticking with
            ' events on extracts through CheckedChanged, while unticking is done suppressed so the
            ' typed name is kept.
            If taskSettings.GetBatchSettings().GetMetadataFilePath() = txtFileName.Text Then
                Me.txtFileName.ForeColor = Color.Gray
                Me.UseBatchFileAsMetadataCheckBox.Checked = True
            Else
                Dim wasSuppressed As Boolean = suppressEvents
                suppressEvents = True
                Me.UseBatchFileAsMetadataCheckBox.Checked = False
                suppressEvents = wasSuppressed
                Me.txtFileName.ForeColor = Color.Black
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.Name, Literals.ChangeFileMessage, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A user picking another sheet re-extracts the same file with that sheet and rebuilds the
    ''' column list. Text colour shows whether the file is the batch's own metadata file.
    ''' </summary>
    Private Sub cboSheetName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSheetName.SelectedIndexChanged
        Try
            If suppressEvents = False Then
                ClearError(Me.txtFileName)
                pendingPath = txtFileName.Text
                If pendingPath <> "" Then
                    If pendingPath = taskSettings.GetBatchSettings().GetMetadataFilePath() Then
                        Me.txtFileName.ForeColor = Color.Gray
                    Else
                        Me.txtFileName.ForeColor = Color.Black
                    End If
                    Me.txtFileName.Text = pendingPath
                    lastFilePath = txtFileName.Text
                    m_sheetName = cboSheetName.Text
                    processStatusUpdater.StartProcess(Me, Literals.ProcessName.ExtractMetadataProcess, Nothing)
                    PopulateMetadataColumns()
                    Me.cmdClear.Enabled = True
                    Me.cmdViewExtractedMetadata.Enabled = MetadataAvailable
                    Me.DateFormatPanel.Enabled = MetadataAvailable
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.Name, Literals.ChangeSheetMessage, ex.Message)
        Finally
            ' The page is marked dirty in Finally, even when events were suppressed or the
            ' extraction threw.
            IsDirty = True
        End Try

    End Sub

    Private Sub UseBatchFileAsMetadataCheckBox_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseBatchFileAsMetadataCheckBox.CheckStateChanged

    End Sub

    ''' <summary>
    ''' Checks or unchecks all columns when Select All is changed by the user
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged

        ' A user change to Select All checks or unchecks every column. When code sets the box with
        ' updatingSelection True, nothing happens.
        Try
            If updatingSelection Then
                Exit Sub
            End If

            IsDirty = True
            SetAllColumnsChecked(Me.chkSelectAll.Checked)
            Me.lblCounts.Text = Me.LBColumns.CheckedItems.Count.ToString()
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.FullName, "Unable to select or deselect all items in the column listbox.", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Chnages dirty state to true if the state is changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LBColumns_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBColumns.MouseCaptureChanged
        ' Syncs Select All and the count after mouse interaction; with an empty list 0 equals 0,
        ' so Select All becomes ticked.
        Try

            IsDirty = True
            updatingSelection = True
            If Me.LBColumns.CheckedItems.Count = Me.LBColumns.Items.Count Then
                Me.chkSelectAll.Checked = True
            Else
                Me.chkSelectAll.Checked = False
            End If
            Me.lblCounts.Text = Me.LBColumns.CheckedItems.Count.ToString()
            updatingSelection = False

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.FullName, "Unable to select or deselect the event.", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Same sync as the mouse-capture handler; updatingSelection keeps the Select All change from
    ''' rechecking every item.
    ''' </summary>
    Private Sub LBColumns_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBColumns.SelectedIndexChanged
        Try
            IsDirty = True
            updatingSelection = True
            If Me.LBColumns.CheckedItems.Count = Me.LBColumns.Items.Count Then
                Me.chkSelectAll.Checked = True
            Else
                Me.chkSelectAll.Checked = False
            End If
            Me.lblCounts.Text = Me.LBColumns.CheckedItems.Count.ToString()
            updatingSelection = False

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.FullName, "Unable to select or deselect the event.", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the item's state changes, so CheckedItems.Count is the old count. For
    ''' example, with 4 items and 3 checked, checking the fourth gives 3 + 1 = 4, ticks Select All
    ''' and shows "4".
    ''' </summary>
    Private Sub LBColumns_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LBColumns.ItemCheck
        Try
            Dim count As Integer = Me.LBColumns.CheckedItems.Count
            If e.NewValue = CheckState.Checked Then
                IsDirty = True
                updatingSelection = True
                If count + 1 = Me.LBColumns.Items.Count Then
                    Me.chkSelectAll.Checked = True
                Else
                    Me.chkSelectAll.Checked = False
                End If
                Me.lblCounts.Text = (count + 1).ToString()
                updatingSelection = False
            ElseIf e.NewValue = CheckState.Unchecked Then
                ' Any uncheck means not all items are checked, so Select All is cleared without
                ' comparing counts.
                updatingSelection = True
                Me.chkSelectAll.Checked = False
                updatingSelection = False
                IsDirty = True
                Me.lblCounts.Text = (count - 1).ToString()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ButtonRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonRefresh.Click
        Try
            ' Re-extracts from the last stored lastFilePath and m_sheetName rather than the
            ' current controls, then relists the columns on success.
            processStatusUpdater.StartProcess(Me, Literals.ProcessName.ExtractMetadataProcess, Nothing)
            If MetadataAvailable Then
                PopulateMetadataColumns()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Matches ShowValidationError's signature so the extraction handler can pass it to Invoke.
    ''' </summary>
    Private Delegate Sub ShowErrorDelegate(ByVal textBoxObject As Control, ByVal errorMessage As String)

#End Region

End Class
End Namespace
