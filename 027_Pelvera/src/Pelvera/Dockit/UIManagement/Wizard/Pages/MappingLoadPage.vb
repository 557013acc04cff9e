' A wizard page where the user picks a metadata file, or reuses the batch file, then picks a sheet
' and date and time formats, extracts the metadata table and chooses which of its columns to keep.
' Load restores the page from the navigator's TaskSettings, Validate checks that extraction
' succeeded, and Save writes the choices back. Extraction and sheet listing both go through
' processStatusUpdater.StartProcess. Its ProcessStart handler dispatches on the process name and
' sets _extractionCompleted, which callers read as soon as StartProcess returns. The flags
' _isDuringEventFired and selectAllByCode stop control changes made by code from running the
' handlers meant for user actions.
Imports System
Imports System.Collections.Generic
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports System.Windows.Forms
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.DMS
Imports System.Data
Imports Pelvera.Dockit.UIManagement.Wizard
Imports System.IO
Imports System.Reflection
Imports Pelvera.Dockit.UIManagement.Dialogs


Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
''' <summary>
''' The page implements IWizardViewTransition, so the wizard asks it which of Back, Next, Finish and
''' Cancel to offer, and whether to validate when moving back.
''' </summary>
Public Class MappingLoadPage
    Implements Pelvera.Windows.Application.UI.IWizardViewTransition

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Caches whether the wizard's task is new. CheckSelectedItems sets it and uses it to decide
    ''' whether saved column choices replace the default all-checked state.
    ''' </summary>
    Private _isnew As Boolean = False
    ''' <summary>
    ''' The settings object the page reads and writes. The constructor sets it, but Load replaces it
    ''' with the navigator's settings, so after Load both point at the navigator's object.
    ''' </summary>
    Private m_TaskSettings As TaskSettings
    Private m_ExternalTable As DataTable
    Private m_TaskType As String
    Private m_ItemCheckedByCode As Boolean = False
    ''' <summary>
    ''' Holds a file name for the checkbox and sheet handlers while they compare it with the batch
    ''' file name.
    ''' </summary>
    Private m_FileName As String


    ''' <summary>
    ''' The settings are stored before InitializeComponent, and the mapping panel is forced visible
    ''' whatever the designer set.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal taskSettings As TaskSettings)
        MyBase.New(viewName)

        m_TaskSettings = taskSettings

        InitializeComponent()
        mappingPanel.Visible = True
    End Sub

    ''' <summary>
    ''' Back is offered only when the navigator reports a non-empty previous view name.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            Return Me.Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last page (no next view name), or on any page when the
            ' wizard object is not new. For example, when editing an existing task this page
            ' offers Finish even though a later page exists.
            Return (Me.Navigator.NextViewName = String.Empty) Or Not (WizardContainer.GetWizardObjectIsNewValue(Me.ParentForm))
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            ' Next is offered only when a following view name exists.
            Return Me.Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            ' Moving back skips Validate, so an unfinished metadata selection does not block
            ' leaving the page backwards.
            Return False
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Restores the page for the current task type and task state, then starts extraction again
    ''' when a usable file name is present, so the column list shows the current file's columns.
    ''' </summary>
    Public Overrides Sub Load()
        MyBase.Load()
        ' While this flag is set, the checkbox and sheet handlers fired by the assignments below
        ' skip their own extraction work. It is cleared again before this method starts extraction
        ' itself.
        Me._isDuringEventFired = True
        ' The settings come from the navigator cast to IFilesystemImporttoLibrary. The cast throws
        ' if the navigator does not implement that interface.
        m_TaskSettings = CType(Me.Navigator, IFilesystemImporttoLibrary).Tasksettings

        ' Only the two task types returned by bo.bwi() and bo.bwj() offer the option of using the
        ' batch file as metadata. Every other type hides that panel and just shows the stored
        ' metadata file.
        If m_TaskSettings.TaskType = bo.bwi() Or m_TaskSettings.TaskType = bo.bwj() Then

            ' A named task with no metadata file: the panel is shown with the checkbox unchecked,
            ' and the text box gets the stored value, which is empty or Nothing here.
            If String.IsNullOrEmpty(m_TaskSettings.MappingMetadata.MetadataFile) And m_TaskSettings.TaskName <> "" Then
                Me.pnlUseBatchAsMetadata.Visible = True
                Me.UseBatchFileAsMetadataCheckBox.Checked = False
                Me.txtFileName.Text = m_TaskSettings.MappingMetadata.MetadataFile
            ElseIf String.IsNullOrEmpty(m_TaskSettings.MappingMetadata.MetadataFile) And m_TaskSettings.IsReimportTaskCreation And String.IsNullOrEmpty(m_TaskSettings.TaskName) Then
                Me.pnlUseBatchAsMetadata.Visible = True
                Me.txtFileName.ForeColor = System.Drawing.Color.Gray
                Me.cmdBrowse.Focus()
                Me.UseBatchFileAsMetadataCheckBox.Checked = True
                Me.txtFileName.Text = m_TaskSettings.BatchFile.BatchFileName
            ElseIf m_TaskSettings.MappingMetadata.MetadataFile <> "" And m_TaskSettings.IsReimportTaskCreation And m_TaskSettings.TaskName <> "" Then
                Me.pnlUseBatchAsMetadata.Visible = True
                If m_TaskSettings.BatchFile.BatchFileName = m_TaskSettings.MappingMetadata.MetadataFile Then
                    Me.UseBatchFileAsMetadataCheckBox.Checked = True
                Else
                    Me.UseBatchFileAsMetadataCheckBox.Checked = False
                End If
                Me.txtFileName.ForeColor = Color.Gray
                Me.txtFileName.Text = m_TaskSettings.MappingMetadata.MetadataFile
            ElseIf m_TaskSettings.MappingMetadata.MetadataFile <> "" And m_TaskSettings.IsTaskReimport And m_TaskSettings.TaskName <> "" Then
                If m_TaskSettings.BatchFile.BatchFileName = m_TaskSettings.MappingMetadata.MetadataFile Then
                    Me.UseBatchFileAsMetadataCheckBox.Checked = True
                    Me.txtFileName.ForeColor = Color.Gray
                Else
                    Me.UseBatchFileAsMetadataCheckBox.Checked = False
                    Me.txtFileName.ForeColor = Color.Black
                End If
                Me.txtFileName.Text = m_TaskSettings.MappingMetadata.MetadataFile
            Else
                Me.pnlUseBatchAsMetadata.Visible = True
                ' Remaining cases: a metadata file equal to the batch file is shown as the batch
                ' file, and an empty metadata file also defaults to the batch file and its sheet.
                ' Any other file is shown in black as a separate file.
                If m_TaskSettings.BatchFile.BatchFileName = m_TaskSettings.MappingMetadata.MetadataFile Then
                    Me.txtFileName.ForeColor = Color.Gray
                    Me.UseBatchFileAsMetadataCheckBox.Checked = True
                    Me.txtFileName.Text = m_TaskSettings.BatchFile.BatchFileName
                ElseIf String.IsNullOrEmpty(m_TaskSettings.MappingMetadata.MetadataFile) Then
                    Me.txtFileName.ForeColor = Color.Gray
                    UseBatchFileAsMetadataCheckBox.Checked = True
                    Me.txtFileName.Text = m_TaskSettings.BatchFile.BatchFileName
                    Me.cboSheetName.Text = m_TaskSettings.BatchFile.BatchSheetName
                Else
                    Me.UseBatchFileAsMetadataCheckBox.Checked = False
                    Me.txtFileName.ForeColor = Color.Black
                    Me.txtFileName.Text = m_TaskSettings.MappingMetadata.MetadataFile
                End If
            End If
        Else
            Me.pnlUseBatchAsMetadata.Visible = False
            Me.txtFileName.Text = m_TaskSettings.MappingMetadata.MetadataFile
        End If

        ' A stored sheet is restored only when the combo already has entries. An exact match at an
        ' index above zero is shown, and otherwise the first entry is selected.
        If m_TaskSettings.MappingMetadata.MetadataSheet <> "" Then
            If Me.cboSheetName.Items.Count > 0 Then
                If Me.cboSheetName.FindStringExact(m_TaskSettings.MappingMetadata.MetadataSheet) > 0 Then
                    Me.cboSheetName.Text = m_TaskSettings.MappingMetadata.MetadataSheet
                Else
                    Me.cboSheetName.SelectedIndex = 0
                End If
            End If
        End If
        ' Date and time formats can be edited only when a metadata file is stored.
        DateFormatPanel.Enabled = Not String.IsNullOrEmpty(m_TaskSettings.MappingMetadata.MetadataFile)

        ' An empty stored format maps to entry 0, and Save maps entry 0 back to an empty string. A
        ' task with no format therefore keeps none after a Load and Save round trip.
        If m_TaskSettings.MappingMetadata.DateFormat = "" Then
            cboDateFormat.SelectedIndex = 0
        Else
            cboDateFormat.Text = m_TaskSettings.MappingMetadata.DateFormat
        End If


        If m_TaskSettings.MappingMetadata.TimeFormat = "" Then
            cboTimeFormat.SelectedIndex = 0
        Else
            cboTimeFormat.Text = m_TaskSettings.MappingMetadata.TimeFormat
        End If

        ' Clear is enabled only when the text box holds a file name.
        Me.cmdClear.Enabled = Not String.IsNullOrEmpty(Me.txtFileName.Text)
        GridView.LockWindowUpdate(IntPtr.Zero)
        ' The guard is dropped here so that later events from the extraction run through their
        ' normal handlers.
        Me._isDuringEventFired = False
        ' Extraction starts again only when a file name is present and no error is recorded on the
        ' text box. A failed earlier load therefore does not trigger it.
        If txtFileName.Text <> "" And GetError(txtFileName) = "" Then
            _metadataFileName = txtFileName.Text
            _metadataSheetName = cboSheetName.Text
            ' Both branches start the same extraction. When the batch file doubles as the metadata
            ' file, View is enabled whatever the result; otherwise View follows
            ' _extractionCompleted.
            If Not m_TaskSettings.MappingMetadata.IsBatchFileUsedAsMetadataFile Then
                Me.processStatusUpdater.StartProcess(Me, bo.Ю(), Nothing)
                Me.cmdClear.Enabled = True
                Me.cmdViewExtractedMetadata.Enabled = Me._extractionCompleted
                If (Me._extractionCompleted) Then
                    Me.Populate()
                End If
            Else

                Me.processStatusUpdater.StartProcess(Me, bo.Ю(), Nothing)
                Me.cmdClear.Enabled = True
                Me.cmdViewExtractedMetadata.Enabled = True
                If (Me._extractionCompleted) Then
                    Me.Populate()
                End If
            End If
        End If
        ' After a successful extraction, the saved column selection is applied on top of the
        ' all-checked list that Populate builds.
        If (Me._extractionCompleted) Then
            Me.CheckSelectedItems()
        End If
    End Sub

    ''' <summary>
    ''' An empty file name passes, except for the task type from bo.Ψ(), which requires a metadata
    ''' file. A non-empty name passes only while both Clear and View are enabled. The extraction
    ''' paths enable View only on success, apart from the batch-file branch in Load. Each failure
    ''' raises a message box through SetError.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If Not MyBase.Validate Then Return False
        If Trim(txtFileName.Text) = "" Then
            If m_TaskSettings.TaskType = bo.Ψ() Then
                SetError(txtFileName, bo.cef())
            Else : Return True
            End If
            Return False
        ElseIf Not cmdClear.Enabled Then
            SetError(txtFileName, bo.cef())
            Return False
        ElseIf Not cmdViewExtractedMetadata.Enabled Then
            SetError(txtFileName, bo.cef())
            Return False
        Else : Return True
        End If
    End Function

    ''' <summary>
    ''' Copies the page state into MappingMetadata. The sheet is kept only while the sheet panel is
    ''' enabled, that is, while the file offered sheets; otherwise it is stored as empty.
    ''' </summary>
    Public Overrides Sub Save()

        m_TaskSettings.MappingMetadata.MetadataFile = txtFileName.Text

        If SheetNamePanel.Enabled Then
            m_TaskSettings.MappingMetadata.MetadataSheet = cboSheetName.Text
        Else
            m_TaskSettings.MappingMetadata.MetadataSheet = ""
        End If
        m_TaskSettings.MappingMetadata.IsBatchFileUsedAsMetadataFile = UseBatchFileAsMetadataCheckBox.Checked

        ' Entry 0 stands for "no format" and is stored as an empty string, matching the mapping in
        ' Load.
        If cboDateFormat.SelectedIndex = 0 Then
            m_TaskSettings.MappingMetadata.DateFormat = ""
        Else
            m_TaskSettings.MappingMetadata.DateFormat = cboDateFormat.Text
        End If

        If cboTimeFormat.SelectedIndex = 0 Then
            m_TaskSettings.MappingMetadata.TimeFormat = ""
        Else
            m_TaskSettings.MappingMetadata.TimeFormat = cboTimeFormat.Text
        End If
        ' The checked columns are persisted before the base save, and the navigator is then marked
        ' dirty.
        Me.SaveSelectedColumns()
        MyBase.Save()

        Me.Navigator.IsDirty = True
    End Sub
#Region " Error Management "

    ''' <summary>
    ''' Besides showing the error icon beside the control, this opens a modal message box titled
    ''' with the control's form caption. Every validation or load error therefore interrupts the
    ''' user, and the control must already sit on a form.
    ''' </summary>
    Protected Sub SetError(ByVal control As Control, ByVal Message As String)
        FormViewError.SetIconAlignment(control, ErrorIconAlignment.MiddleRight)
        FormViewError.SetError(control, Message)
        MessageBox.Show(Message, control.FindForm().Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    Protected Sub ClearError(ByVal control As Control)
        FormViewError.SetError(control, "")
    End Sub

    ''' <summary>
    ''' Returns the empty string when no error is set. Load relies on this to decide whether to
    ''' extract again.
    ''' </summary>
    Protected Function GetError(ByVal control As Control) As String
        Return FormViewError.GetError(control)
    End Function

    Protected Sub ClearAllErrors()
        FormViewError.Clear()
    End Sub

#End Region
#Region " ExtractMetadata "
    ''' <summary>
    ''' The shared result of the last extraction. The ProcessStart handler writes it, and every
    ''' caller reads it right after StartProcess.
    ''' </summary>
    Private _extractionCompleted As Boolean = False
    ''' <summary>
    ''' The record count reported by the task settings after the last extraction.
    ''' </summary>
    Private _totalRecordCount As Long = 0
    Private metadatafileList As New List(Of String)
    Private Sub ExtractMetadataFile()

        Dim loadSuccessful As Boolean = False
        Me.Cursor = Cursors.WaitCursor
        GridView.LockWindowUpdate(IntPtr.Zero)
        Me.Refresh()
        Me.processStatusUpdater.StartProcess(Me, "", Nothing)
        loadSuccessful = _extractionCompleted
        Try

            m_TaskSettings.MappingMetadata.MetadataFile = Me.txtFileName.Text.ToLower
            m_TaskSettings.MappingMetadata.MetadataSheet = Me.cboSheetName.Text
            loadSuccessful = m_TaskSettings.IsValidMetadataTable


        Catch ex As Exception
            loadSuccessful = False
            SetError(txtFileName, ex.Message)
        End Try
        Me.LBColumns.Items.Clear()
        Me.Refresh()
        If loadSuccessful Then
            Me.StatusLabel.Text = Me._totalRecordCount & bo.cnx()
            For Each column As DataColumn In m_TaskSettings.MetadataTable.Columns
                Me.LBColumns.Items.Add(column.ColumnName, True)
            Next
            Me.chkSelectAll.Enabled = True
            Me.chkSelectAll.Checked = True
            Me.DateFormatPanel.Enabled = True
            Me.DateFormatPanel.Visible = True
        Else
            Me.StatusLabel.Text = ""
            Me.DateFormatPanel.Enabled = False
        End If

        GridView.LockWindowUpdate(Me.Handle)
        Me.cmdViewExtractedMetadata.Enabled = loadSuccessful
        Me.cmdClear.Enabled = True
        Me.Cursor = Cursors.Default
        GridView.LockWindowUpdate(IntPtr.Zero)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Returns the page to the no-file state. It also clears SelectedColumns in the task settings
    ''' themselves, so the stored column choice is lost before any Save. Unchecking the checkbox can
    ''' run its handler, which calls back into this method once; that nested call finds the box
    ''' already unchecked and goes no deeper.
    ''' </summary>
    Private Sub ClearControls()
        txtFileName.Text = ""
        Me.UseBatchFileAsMetadataCheckBox.Checked = False
        Me.cmdViewExtractedMetadata.Enabled = False
        Me.LBColumns.Items.Clear()
        Me.m_TaskSettings.MappingMetadata.SelectedColumns.Clear()
        Me.cboSheetName.Items.Clear()
        Me.cmdClear.Enabled = False
        Me.DateFormatPanel.Enabled = False
        Me.Panel20.Enabled = False
        Me.chkSelectAll.Checked = False
        Me.lblCounts.Text = bo.η()
        Me.StatusLabel.Text = ""
    End Sub

    ''' <summary>
    ''' Fills the sheet combo from the file named in the text box. On failure the error is shown and
    ''' the list stays empty.
    ''' </summary>
    Private Sub LoadSheets()
        Me.cboSheetName.Items.Clear()

        Try
            Me.cboSheetName.Items.AddRange(FileInfoFetcher.GetSheetNames(Me.txtFileName.Text).ToArray)
        Catch ex As Exception
            SetError(txtFileName, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the column checklist from the extracted metadata table. Two columns whose names
    ''' come from bo.ι() and bo.κ() are left out, compared without regard to case, and every other
    ''' column is added checked. Exceptions are logged, not shown.
    ''' </summary>
    Private Sub Populate()
        Try
            Me.LBColumns.Items.Clear()


            If _extractionCompleted Then
                Me.Panel20.Enabled = True
                For Each column As DataColumn In m_TaskSettings.MetadataTable.Columns
                    If (Not String.Equals(bo.ι(), column.ColumnName.ToLower(), StringComparison.InvariantCultureIgnoreCase)) AndAlso (Not String.Equals(bo.κ(), column.ColumnName.ToLower(), StringComparison.InvariantCultureIgnoreCase)) Then
                        Me.LBColumns.Items.Add(column.ColumnName, True)
                    End If
                Next
                ' With selectAllByCode false, ticking select-all runs its handler, which checks
                ' every item and marks the page dirty. If the box was already ticked, no event
                ' fires and the count below is still set.
                Me.selectAllByCode = False
                Me.chkSelectAll.Checked = True
                Me.lblCounts.Text = Me.LBColumns.CheckedItems.Count.ToString
            Else
                Me.Panel20.Enabled = False
                Me.chkSelectAll.Checked = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.cnm(), bo.cnw(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the stored column list with the currently checked items, in list order, and
    ''' persists it. Failures are logged, and the page's Save carries on.
    ''' </summary>
    Private Sub SaveSelectedColumns()
        Try
            m_TaskSettings.MappingMetadata.SelectedColumns.Clear()
            For Each column As String In Me.LBColumns.CheckedItems
                m_TaskSettings.MappingMetadata.SelectedColumns.AddColumn(column)
            Next
            m_TaskSettings.MappingMetadata.SelectedColumns.Save()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.cnm(), bo.cnv(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Re-applies the saved column choice. For example, with columns A, B and C and a saved list of
    ''' [B]: on an existing task the select-all box is cleared first, which unchecks all items, so
    ''' only B ends up checked and the count shows 1. On a new task all three stay checked.
    ''' </summary>
    Private Sub CheckSelectedItems()
        Try
            ' The parent form must be a WizardContainer; otherwise the cast throws and the outer
            ' handler logs it.
            _isnew = CType(MyBase.ParentForm, WizardContainer).WizardBaseObject.ISNewTask
            ' A column count is never negative, so the task not being new is what decides whether
            ' the select-all box is cleared here.
            If (Me.m_TaskSettings.MappingMetadata.SelectedColumns.Columns.Count >= 0) And Not (_isnew) Then
                Me.chkSelectAll.Checked = False
            End If
            For Each column As String In Me.m_TaskSettings.MappingMetadata.SelectedColumns.Columns
                Try
                    ' Saved names that are not in the current list, such as columns absent from a
                    ' newly chosen file, are skipped.
                    Dim itemIndex As Integer = Me.LBColumns.Items.IndexOf(column)
                    If (Not (itemIndex.Equals(-1))) Then
                        Me.LBColumns.SetItemChecked(itemIndex, True)
                    End If
                    ' When every item is checked, select-all is ticked with selectAllByCode set,
                    ' so its handler does not run SetAllSelected again.
                    If Me.LBColumns.CheckedItems.Count = Me.LBColumns.Items.Count Then
                        Me.selectAllByCode = True
                        Me.chkSelectAll.Checked = True
                        Me.selectAllByCode = False
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.cnm(), bo.cnt(), ex.Message)
                End Try
            Next
            Me.lblCounts.Text = Me.LBColumns.CheckedItems.Count.ToString
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.cnm(), bo.cnu(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each SetItemChecked call raises ItemCheck, which keeps the count label and the select-all
    ''' box in step item by item.
    ''' </summary>
    Private Sub SetAllSelected(ByVal Selected As Boolean)
        Try
            For i As Integer = 0 To Me.LBColumns.Items.Count - 1
                Me.LBColumns.SetItemChecked(i, Selected)
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.cnm(), bo.cns(), ex.Message)
        End Try
    End Sub

#End Region
    Private Sub LBColumns_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBColumns.MouseHover
        ' Hovering gives the list focus.
        Me.LBColumns.Select()
    End Sub

    Private Sub ChkBAllowFillInSettings_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        IsDirty = True
    End Sub

#Region " Process Status "

    ''' <summary>
    ''' WithEvents lets the ProcessStart handler below receive the process runs that this page
    ''' starts.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

    ''' <summary>
    ''' Dispatches on the process name: bo.Ю() runs metadata extraction, and bo.cnq() loads the
    ''' sheet list.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Dim processName As String = e.ProcessName
        If processName = bo.Ю() Then
            ' The flag is reset first, so any failure below leaves it false.
            Me._extractionCompleted = False
            Try
                Me.processStatusUpdater.OnProcessStatusUpdate(bo.г())
                Me.processStatusUpdater.MarqueeStyle = True
                ' The inputs come from _metadataFileName and _metadataSheetName, which every
                ' caller sets before StartProcess. IsValidMetadataTable then decides success and
                ' the record count is read.
                m_TaskSettings.MetadataFileName = _metadataFileName
                m_TaskSettings.MetadataSheetName = _metadataSheetName
                m_TaskSettings.MappingMetadata.MetadataFile = _metadataFileName
                m_TaskSettings.MappingMetadata.MetadataSheet = _metadataSheetName
                Me._extractionCompleted = m_TaskSettings.IsValidMetadataTable
                Me._totalRecordCount = m_TaskSettings.TotalMeatadataCount
                Me.cmdViewExtractedMetadata.Enabled = Me._extractionCompleted
                Me.DateFormatPanel.Enabled = Me._extractionCompleted
                Me.cmdClear.Enabled = True
            Catch ex As Exception
                Me._extractionCompleted = False
                ' The error is shown through Control.Invoke, which runs SetError on the thread
                ' that owns the page.
                Me.Invoke(New SetErrorCallBack(AddressOf SetError), Me.txtFileName, ex.Message)
            Finally
                ' The marquee is switched off whether or not extraction succeeded.
                Me.processStatusUpdater.MarqueeStyle = False
            End Try
        ElseIf processName = bo.cnq() Then
            Me.processStatusUpdater.MarqueeStyle = True
            Me.processStatusUpdater.OnProcessStatusUpdate(bo.cnr())
            ' LoadSheets reports its own errors, so nothing is caught here.
            Me.LoadSheets()
            Me.processStatusUpdater.MarqueeStyle = False
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Handles both the date and the time combo and only marks the page dirty; Save reads the
    ''' values.
    ''' </summary>
    Private Sub DateAndTimeFormat_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDateFormat.SelectedIndexChanged, cboTimeFormat.SelectedIndexChanged
        IsDirty = True
    End Sub
    ''' <summary>
    ''' Writes an embedded text resource to a file in a time-stamped folder under
    ''' TaskManager.TempFolderPath, then opens that file through the shell. The task type from
    ''' bo.Ψ() picks one resource and file name pair, and every other type picks the other.
    ''' </summary>
    Private Sub CSVToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CSVToolStripMenuItem.Click
        Dim strm As Stream = Nothing
        Dim fs As FileStream = Nothing
        Dim r As StreamWriter = Nothing
        Dim datastr As String = Nothing
        Dim excelPath As String = Nothing
        Dim datestr As String = bo.Ф()
        Try
            ' The folder name is the current time formatted with bo.Ф(), so clicks at different
            ' times write to different folders.
            excelPath = System.IO.Path.Combine(TaskManager.TempFolderPath, DateTime.Now.ToString(datestr))
            If m_TaskSettings.TaskType = bo.Ψ() Then
                strm = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(bo.cec())
                ' If the resource is not found, nothing is written or opened.
                If strm IsNot Nothing Then
                    If Directory.Exists(excelPath) = False Then
                        Directory.CreateDirectory(excelPath)
                    End If

                    fs = New FileStream(excelPath + bo.ced(), FileMode.OpenOrCreate, FileAccess.ReadWrite)
                    datastr = New StreamReader(strm).ReadToEnd()
                    r = New StreamWriter(fs)
                    r.Write(datastr)
                    If Not r Is Nothing Then
                        ' The writer is flushed before the file is opened, so the launched program
                        ' sees the whole content.
                        r.Flush()
                    End If
                    System.Diagnostics.Process.Start(excelPath + bo.ced())
                End If

            Else
                strm = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(bo.Щ())
                If strm IsNot Nothing Then
                    If Directory.Exists(excelPath) = False Then
                        Directory.CreateDirectory(excelPath)
                    End If

                    fs = New FileStream(excelPath + bo.Ъ(), FileMode.OpenOrCreate, FileAccess.ReadWrite)
                    datastr = New StreamReader(strm).ReadToEnd()
                    r = New StreamWriter(fs)
                    r.Write(datastr)
                    If Not r Is Nothing Then
                        r.Flush()
                    End If
                    System.Diagnostics.Process.Start(excelPath + bo.Ъ())
                End If

            End If

        Catch ex As Exception
            ' Errors are only logged; the user gets no message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.dzh(), bo.Ш(), ex)
        Finally
            ' Closing the StreamWriter also closes the FileStream beneath it.
            If Not strm Is Nothing Then
                strm.Close()
                strm.Dispose()
                strm = Nothing
            End If
            If Not r Is Nothing Then
                r.Flush()
                r.Close()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Does the same as the CSV handler, but copies the embedded resource byte for byte through a
    ''' BinaryWriter, so binary content reaches the file unchanged.
    ''' </summary>
    Private Sub ExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EXCELToolStripMenuItem.Click
        Dim strm As Stream = Nothing
        Dim fs As FileStream = Nothing
        Dim r As BinaryWriter = Nothing
        Dim excelPath As String = Nothing
        Dim datestr As String = bo.Ф()
        Try
            excelPath = System.IO.Path.Combine(TaskManager.TempFolderPath, DateTime.Now.ToString(datestr))

            If m_TaskSettings.TaskType = bo.Ψ() Then
                strm = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(bo.cea())
                If strm IsNot Nothing Then
                    If Directory.Exists(excelPath) = False Then
                        Directory.CreateDirectory(excelPath)
                    End If

                    fs = New FileStream(excelPath + bo.ceb(), FileMode.OpenOrCreate, FileAccess.ReadWrite)
                    r = New BinaryWriter(fs)
                    If Not r Is Nothing Then

                        ' VB array bounds are inclusive, so this buffer holds 4097 bytes. Only
                        ' readcount bytes are written on each pass, so the buffer size does not
                        ' affect the output.
                        Dim content(4096) As Byte

                        Dim readcount As Integer = strm.Read(content, 0, content.Length)
                        ' Stream.Read returns 0 at the end of the resource, which ends the copy.
                        While (readcount > 0)
                            r.Write(content, 0, readcount)
                            System.Array.Clear(content, 0, content.Length)
                            readcount = strm.Read(content, 0, content.Length)
                        End While
                    End If
                    If Not r Is Nothing Then
                        r.Flush()
                    End If
                    System.Diagnostics.Process.Start(excelPath + bo.ceb())
                End If

            Else
                strm = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(bo.Ч())
                If strm IsNot Nothing Then
                    If Directory.Exists(excelPath) = False Then
                        Directory.CreateDirectory(excelPath)
                    End If

                    fs = New FileStream(excelPath + bo.Ц(), FileMode.OpenOrCreate, FileAccess.ReadWrite)
                    r = New BinaryWriter(fs)
                    If Not r Is Nothing Then

                        Dim content(4096) As Byte

                        Dim readcount As Integer = strm.Read(content, 0, content.Length)
                        While (readcount > 0)
                            r.Write(content, 0, readcount)
                            System.Array.Clear(content, 0, content.Length)
                            readcount = strm.Read(content, 0, content.Length)
                        End While
                    End If
                    If Not r Is Nothing Then
                        r.Flush()
                    End If
                    System.Diagnostics.Process.Start(excelPath + bo.Ц())
                End If

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.dzh(), bo.Ш(), ex)
        Finally
            If Not strm Is Nothing Then
                strm.Close()
                strm.Dispose()
                strm = Nothing
            End If
            If Not r Is Nothing Then
                r.Flush()
                r.Close()
            End If

        End Try

    End Sub
    ''' <summary>
    ''' Lets the user pick a metadata file, then extracts it. The guard flag is held while the text
    ''' box changes: TextChanged still loads the sheet list and selects sheet 0, but the sheet and
    ''' checkbox handlers skip their own extraction. This method then runs the one extraction
    ''' itself, using the freshly selected sheet.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try
            ClearError(Me.txtFileName)
            Me._isDuringEventFired = True
            ExternalMetadataFileSelectorDialog.Title = bo.б()
            Dim result As DialogResult = ExternalMetadataFileSelectorDialog.ShowDialog
            If result = System.Windows.Forms.DialogResult.Cancel Then
                ' The current directory is reset to TaskManager.CommonUserDataPath on both
                ' outcomes, because the file dialog can change it.
                Environment.CurrentDirectory = TaskManager.CommonUserDataPath
                Exit Sub
            Else
                Environment.CurrentDirectory = TaskManager.CommonUserDataPath
                Me.Refresh()
                Me.txtFileName.Text = ExternalMetadataFileSelectorDialog.FileName
                _metadataFileName = Me.txtFileName.Text
                _metadataSheetName = Me.cboSheetName.Text
                Me.processStatusUpdater.StartProcess(Me, bo.Ю(), Nothing)

                If (Me._extractionCompleted) Then
                    Me.Populate()
                End If
                Me.cmdClear.Enabled = True
                Me.cmdViewExtractedMetadata.Enabled = Me._extractionCompleted
                ' The checkbox is ticked when the chosen file is exactly the batch file. While the
                ' guard flag is set, its handler does nothing.
                Me.UseBatchFileAsMetadataCheckBox.Checked = (m_TaskSettings.BatchFile.BatchFileName = Me.txtFileName.Text)
                Me.DateFormatPanel.Enabled = Me._extractionCompleted
                ClearError(Me.txtFileName)
            End If
        Catch ex As Exception
            ' Any failure is logged, and the buttons that depend on a loaded file are disabled.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.cdv(), bo.cdz(), ex.Message)
            Me.cmdClear.Enabled = False
            Me.cmdViewExtractedMetadata.Enabled = False
            Me.DateFormatPanel.Enabled = False
            ClearError(Me.txtFileName)
        Finally
            ' The guard is always released, even after an error.
            Me._isDuringEventFired = False
        End Try
    End Sub

    Private Sub ViewSampleMetadataButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewSampleMetadataButton.Click
        ' Drops the sample-file menu down just below the button.
        ContextMenuStrip1.Show(ViewSampleMetadataButton, New Point(0, ViewSampleMetadataButton.Height))
    End Sub

    ''' <summary>
    ''' Lets the user type a sheet name that the file did not list. Empty names and names already in
    ''' the list are ignored. A new name is added, selected and extracted.
    ''' </summary>
    Private Sub HiddenSheetButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HiddenSheetButton.Click
        Dim sheetName As String = String.Empty
        sheetName = InputBox(bo.Я(), bo.а())
        If (String.IsNullOrEmpty(sheetName)) = False And Me.cboSheetName.Items.Contains(sheetName) = False Then
            Dim newIdx As Integer = cboSheetName.Items.Add(sheetName)
            Me.cboSheetName.SelectedIndex = newIdx
            Me._metadataFileName = Me.txtFileName.Text
            Me._metadataSheetName = Me.cboSheetName.Text
            Me.processStatusUpdater.StartProcess(Me, bo.Ю(), Nothing)
            If (Me._extractionCompleted) Then
                Me.Populate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Extracts again from the current file and sheet, and only on success opens a modal preview.
    ''' The preview is given the task settings as its page reader and the record count as its total.
    ''' </summary>
    Private Sub cmdViewExtractedMetadata_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdViewExtractedMetadata.Click
        Me._metadataFileName = Me.txtFileName.Text
        Me._metadataSheetName = Me.cboSheetName.Text
        Me.processStatusUpdater.StartProcess(Me, bo.Ю(), Nothing)
        Me.cmdClear.Enabled = True
        Me.cmdViewExtractedMetadata.Enabled = Me._extractionCompleted
        Me.DateFormatPanel.Enabled = Me._extractionCompleted
        If (Me._extractionCompleted) Then
            Dim previewRecords As New ShowMetadataForm(True) With {.ShowComputation = False, .RecordCount = Me.m_TaskSettings.TotalMeatadataCount, .PagewiseReader = Me.m_TaskSettings, .m_tasksettings = Me.m_TaskSettings}
            previewRecords.ShowDialog()
            previewRecords.Dispose()
        End If
        Me.FindForm.Refresh()

    End Sub

    ''' <summary>
    ''' Resets the page to no file, clears the error mark, and marks the page dirty so the cleared
    ''' state is saved.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        ClearControls()
        ClearError(Me.txtFileName)
        Me.IsDirty = True
    End Sub

    Private Sub MoveFilesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmOpenfileDlg As New MoveItemsDialog(Me.m_TaskSettings)
        frmOpenfileDlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Guard flag: while it is set, the checkbox and sheet handlers ignore the changes that code
    ''' makes to those controls.
    ''' </summary>
    Private _isDuringEventFired As Boolean = False
    Private _mappingSettings As Pelvera.DocKIT.Controls.MappingSettings
    ''' <summary>
    ''' These two fields carry the file and sheet into the ProcessStart handler. They are set just
    ''' before each extraction run and reused by the Refresh button.
    ''' </summary>
    Private _metadataFileName As String = String.Empty
    Private _metadataSheetName As String = String.Empty

    ''' <summary>
    ''' Ticking the checkbox loads the batch file as the metadata file and extracts it; if the batch
    ''' file name is empty, only the dirty flag changes. Unticking it empties the text box and
    ''' clears the page. The guard flag suppresses both actions.
    ''' </summary>
    Private Sub UseBatchFileAsMetadataCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseBatchFileAsMetadataCheckBox.CheckedChanged
        Try
            If Not (Me._isDuringEventFired) Then
                If Me.UseBatchFileAsMetadataCheckBox.Checked Then
                    m_FileName = m_TaskSettings.BatchFile.BatchFileName
                    If m_FileName <> "" Then
                        Me.txtFileName.ForeColor = Color.Gray
                        ' Setting the text raises TextChanged, which loads the sheet list for
                        ' files with a sheet suffix before the sheet name is read on the next
                        ' lines.
                        Me.txtFileName.Text = m_FileName
                        _metadataFileName = Me.txtFileName.Text
                        _metadataSheetName = Me.cboSheetName.Text
                        Me.processStatusUpdater.StartProcess(Me, bo.Ю(), Nothing)

                        If (Me._extractionCompleted) Then
                            Me.Populate()
                        End If
                    End If
                Else
                    m_FileName = m_TaskSettings.BatchFile.BatchFileName
                    Me.txtFileName.Text = ""
                    If Not (Me._isDuringEventFired) Then
                        ClearControls()
                    End If
                End If
                Me.IsDirty = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.cdv(), bo.cdy(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every edit of the file name. The sheet panel is disabled unless the name ends with
    ''' one of the two suffixes from bo.Ь() and bo.Э(); for those, the sheet list is loaded through
    ''' the bo.cnq() process. Both paths keep the checkbox in step with whether the name equals the
    ''' batch file name, and outside the guard that change can start an extraction.
    ''' </summary>
    Private Sub txtFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        Try
            Me.SheetNamePanel.Enabled = False
            ClearError(Me.txtFileName)
            Me.IsDirty = True
            If Trim(Me.txtFileName.Text) = "" Then Exit Sub
            If Not Me.txtFileName.Text.ToLower.EndsWith(bo.Ь()) AndAlso Not Me.txtFileName.Text.ToLower.EndsWith(bo.Э()) Then
                cboSheetName.Items.Clear()
                If m_TaskSettings.BatchFile.BatchFileName = txtFileName.Text Then
                    txtFileName.ForeColor = Color.Gray
                    UseBatchFileAsMetadataCheckBox.Checked = True
                Else
                    UseBatchFileAsMetadataCheckBox.Checked = False
                    txtFileName.ForeColor = Color.Black
                End If

            Else
                Me.ParentForm.Refresh()
                Me.SheetNamePanel.Enabled = True
                Cursor.Current = Cursors.WaitCursor
                Me.processStatusUpdater.StartProcess(Me, bo.cnq(), Nothing)
                Cursor.Current = Cursors.Default
                ' The sheet combo and its panel are enabled only when at least one sheet was
                ' found.
                cboSheetName.Enabled = Me.cboSheetName.Items.Count > 0
                Me.SheetNamePanel.Enabled = cboSheetName.Enabled

                If cboSheetName.Enabled Then
                    If Me.cboSheetName.FindStringExact(m_TaskSettings.MappingMetadata.MetadataSheet) > 0 Then
                        Me.cboSheetName.Text = m_TaskSettings.MappingMetadata.MetadataSheet
                    Else
                        Me.cboSheetName.SelectedIndex = 0
                    End If
                    ClearError(Me.txtFileName)
                End If

                If m_TaskSettings.BatchFile.BatchFileName = txtFileName.Text Then
                    txtFileName.ForeColor = Color.Gray
                    UseBatchFileAsMetadataCheckBox.Checked = True
                Else
                    UseBatchFileAsMetadataCheckBox.Checked = False
                    txtFileName.ForeColor = Color.Black
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.cdv(), bo.cdx(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' A new sheet choice extracts that sheet. Populate runs even when extraction fails, which
    ''' disables the column panel. The page is marked dirty in Finally, even when the guard skipped
    ''' the work.
    ''' </summary>
    Private Sub cboSheetName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSheetName.SelectedIndexChanged
        Try
            If Not (Me._isDuringEventFired) Then
                ClearError(Me.txtFileName)
                m_FileName = Me.txtFileName.Text
                If m_FileName <> "" Then
                    If m_FileName = m_TaskSettings.BatchFile.BatchFileName Then
                        Me.txtFileName.ForeColor = Color.Gray
                    Else
                        txtFileName.ForeColor = Color.Black
                    End If
                    Me.txtFileName.Text = m_FileName
                    _metadataFileName = Me.txtFileName.Text
                    _metadataSheetName = Me.cboSheetName.Text
                    Me.processStatusUpdater.StartProcess(Me, bo.Ю(), Nothing)
                    Me.Populate()
                    Me.cmdClear.Enabled = True
                    Me.cmdViewExtractedMetadata.Enabled = Me._extractionCompleted
                    Me.DateFormatPanel.Enabled = Me._extractionCompleted
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.cdv(), bo.cdw(), ex.Message)
        Finally
            Me.IsDirty = True
        End Try
    End Sub
    Private Sub UseBatchFileAsMetadataCheckBox_CheckStateChanged(sender As System.Object, e As System.EventArgs) Handles UseBatchFileAsMetadataCheckBox.CheckStateChanged

    End Sub
    ''' <summary>
    ''' Set while code changes the select-all box, so that its handler does not check or uncheck
    ''' every item in response.
    ''' </summary>
    Private selectAllByCode As Boolean = False

    ''' <summary>
    ''' A user toggle of select-all checks or unchecks every column and refreshes the count.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        Try
            If Me.selectAllByCode Then
                Exit Sub
            End If
            Me.IsDirty = True
            SetAllSelected(Me.chkSelectAll.Checked)
            lblCounts.Text = Me.LBColumns.CheckedItems.Count.ToString
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.cnm(), bo.cnp(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' After a selection change, select-all is ticked only when every item is checked. The guard
    ''' flag stops that from altering the items.
    ''' </summary>
    Private Sub LBColumns_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBColumns.SelectedIndexChanged
        Try
            Me.IsDirty = True
            Me.selectAllByCode = True
            If Me.LBColumns.CheckedItems.Count = Me.LBColumns.Items.Count Then
                Me.chkSelectAll.Checked = True
            Else
                Me.chkSelectAll.Checked = False
            End If
            Me.lblCounts.Text = Me.LBColumns.CheckedItems.Count.ToString
            Me.selectAllByCode = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.cnm(), bo.cno(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Repeats the same synchronisation when the list's mouse capture changes, which happens around
    ''' each mouse click on it.
    ''' </summary>
    Private Sub LBColumns_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBColumns.MouseCaptureChanged
        Try
            Me.IsDirty = True
            Me.selectAllByCode = True
            If Me.LBColumns.CheckedItems.Count = Me.LBColumns.Items.Count Then
                Me.chkSelectAll.Checked = True
            Else
                Me.chkSelectAll.Checked = False
            End If
            Me.lblCounts.Text = Me.LBColumns.CheckedItems.Count.ToString
            Me.selectAllByCode = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.cnm(), bo.cnn(), ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so CheckedItems.Count is still the old count
    ''' and the new count is one more or one less. For example, with 5 items and 4 checked, checking
    ''' the fifth gives 4 + 1 = 5: select-all is ticked and the label shows 5. Unchecking any item
    ''' always clears select-all.
    ''' </summary>
    Private Sub LBColumns_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LBColumns.ItemCheck
        Try
            Dim checkedCount As Integer = Me.LBColumns.CheckedItems.Count
            If e.NewValue = CheckState.Checked Then
                IsDirty = True
                selectAllByCode = True
                If checkedCount + 1 = Me.LBColumns.Items.Count Then
                    Me.chkSelectAll.Checked = True
                Else
                    Me.chkSelectAll.Checked = False
                End If
                Me.lblCounts.Text = (checkedCount + 1).ToString
                Me.selectAllByCode = False
            ElseIf e.NewValue = CheckState.Unchecked Then
                Me.selectAllByCode = True
                Me.chkSelectAll.Checked = False
                Me.selectAllByCode = False
                IsDirty = True
                Me.lblCounts.Text = (checkedCount - 1).ToString
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Extracts again using the file and sheet from the last run, not the current text box, and
    ''' rebuilds the columns on success. Errors are ignored.
    ''' </summary>
    Private Sub ButtonRefresh_Click(sender As System.Object, e As System.EventArgs) Handles ButtonRefresh.Click
        Try
            Me.processStatusUpdater.StartProcess(Me, bo.Ю(), Nothing)
            If Me._extractionCompleted Then
                Me.Populate()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Matches SetError, so the extraction handler can pass it to Control.Invoke.
    ''' </summary>
    Private Delegate Sub SetErrorCallBack(ByVal textBoxObject As Control, ByVal errorMessage As String)
End Class
End Namespace
