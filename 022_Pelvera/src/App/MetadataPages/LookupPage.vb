' Lets the user pick a lookup file and sheet, reads it through a background task, and maps its
' columns to reference, attachment and action drop-downs whose choices are kept in the wizard's
' TaskSettings. Load takes the current settings from the Navigator, restores the file, sheet and
' column choices, and shows panels by the task's action type. Picking a file lists its sheets, and
' browsing, adding a sheet or a reference change calls LoadLookupData. LoadLookupData runs
' ReadList on taskRunner, rebuilds the column lists and resets them to the placeholder at index 0.
' Validate checks the required choices, and Save writes them back, with index 0 meaning none
' chosen.
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.AllList
Imports Pelvera.SharePoint.Remoting
Imports System.IO
Namespace App.MetadataPages
Partial Public Class LookupPage
    Implements WizardViews.IWizardPageView

#Region "Declarations"
    ''' <summary>
    ''' Both hold the task's Lookup and Metadata objects as read by PrepareLookupData, which
    ''' refreshes them after every LoadLookupData.
    ''' </summary>
    Private lookup As LookUpInfo
    Private metadata As MetadataInfo
    ''' <summary>
    ''' Starts as the settings given to the constructor, but Load replaces it with the Navigator's
    ''' CurrentSettings, and every other method reads and writes through it.
    ''' </summary>
    Private taskSettings As TaskSettings
    Private columnNames As New List(Of String)
    Private warnings As New List(Of String)
    Private isInitialized As Boolean = False
    Dim lstGetDeletesAndUpdates As New List(Of String)
    ''' <summary>
    ''' Held true while a browse dialog fills FilePathBox so OnReferenceChanged does not start its
    ''' own LoadLookupData; the browse handler loads the data itself and clears the flag in Finally.
    ''' </summary>
    Private suppressEvents As Boolean = False
    ''' <summary>
    ''' Together with lookupSucceeded, this holds the result of the last ReadList run:
    ''' TaskRunner_DoWork writes both and LoadLookupData reads them directly after RunProcess
    ''' returns. Both are reset at the start of each run, so an earlier failure does not carry over.
    ''' </summary>
    Private lastError As String = String.Empty
    Private WithEvents taskRunner As New WizardViews.BackgroundTaskRunner(False)
    Private lookupSucceeded As Boolean = False
    ''' <summary>
    ''' Passed to ReadList on each read, then shown in the status label and handed to the preview
    ''' dialog.
    ''' </summary>
    Private rowCount As Long = 0
    Private _displayName As String
#End Region

#Region "Constructor"
    ''' <summary>
    ''' tag goes to the base page; dox serves only until Load swaps in the Navigator's current
    ''' settings.
    ''' </summary>
    Public Sub New(ByVal tag As String, ByVal dox As TaskSettings)
        MyBase.New(tag)
        taskSettings = dox
        InitializeComponent()
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property SupportsCancel() As Boolean
        Get
            Return True
        End Get
    End Property

    '    Returns the value indicating whether to show the finish button.
    Public ReadOnly Property SupportsFinish() As Boolean
        Get
            ' Finish is offered only when the Navigator has no next view name, that is on the last
            ' page.
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean
        Get
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean
        Get
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Property DisplayName() As String
        Get
            Return _displayName
        End Get
        Set(ByVal value As String)
            _displayName = value
        End Set
    End Property
#End Region

#Region "PrivateMethods"
    ''' <summary>
    ''' Same steps as FilePathBox_TextChanged: a blank path stops after disabling the sheet panel, a
    ''' path not ending in either MessageText suffix empties the sheet list, and only a matching
    ''' path lists its sheets.
    ''' </summary>
    Private Sub OnFilePathChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SheetSelectPanel.Enabled = False
        ClearError()
        IsDirty = True
        If Trim(FilePathBox.Text) = "" Then
            Exit Sub
        End If
        ' The path is lower-cased before the suffix test, so the suffixes are compared against
        ' lower-case text.
        If FilePathBox.Text.ToLower.EndsWith(MessageText.bku()) = False AndAlso FilePathBox.Text.ToLower.EndsWith(MessageText.bkv()) = False Then
            SheetBox.Items.Clear()
            Exit Sub
        End If
        SheetSelectPanel.Enabled = True
        Cursor.Current = Cursors.WaitCursor
        LoadSheetNames()
        Cursor.Current = Cursors.Default
        ' LoadSheetNames logs read errors instead of throwing, so an empty list is the only sign
        ' that no sheets could be read, and it leaves SheetBox disabled.
        SheetBox.Enabled = (SheetBox.Items.Count > 0)
        IsDirty = True
        If SheetBox.Enabled Then
            AddSheetButton.Enabled = True
            SheetBox.SelectedIndex = 0
            ClearError()
        End If
    End Sub
    ''' <summary>
    ''' Reloads the lookup data when a reference input changes, unless a browse is filling the path;
    ''' a failure is only logged, not shown.
    ''' </summary>
    Private Sub OnReferenceChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        IsDirty = True
        ClearError()
        If suppressEvents = False Then
            Try
                ClearButton.Enabled = True
                StatusLabel.Text = ""
                LoadLookupData()
            Catch ex As Exception
                Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.bkw(), MessageText.bmk(), ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same steps as BrowseButton_Click.
    ''' </summary>
    Private Sub OnBrowseFile(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            suppressEvents = True
            ' The current directory is reset on Cancel as well, so the file dialog never leaves it
            ' changed.
            If FileDialog.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                ' Reset the directory. - To avoid ExcelReader Error.
                Environment.CurrentDirectory = AppHost.CredentialNameHelper.StartupFolder()
                Return
            End If
            ' Reset the directory. - To avoid ExcelReader Error.
            Environment.CurrentDirectory = AppHost.CredentialNameHelper.StartupFolder()
            IsDirty = True
            ClearError()
            Me.Refresh()
            FilePathBox.Text = FileDialog.FileName
            ClearButton.Enabled = True
            StatusLabel.Text = ""
            ' Data is loaded only if FilePathBox shows no field error after its text was set.
            If GetFieldError(FilePathBox) = "" Then
                LoadLookupData()
            End If

        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.bkw(), MessageText.bkx(), ex.Message)
            ShowFieldError(FilePathBox, ex.Message, MessageText.bky(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' On failure the page drops back to the empty state, with Preview disabled, so
            ' Validate rejects it until a file is read.
            ClearData()
        Finally
            suppressEvents = False
        End Try
    End Sub
    Private Sub PreviewButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreviewButton.Click
        Dim previewDialog As New PageDialogs.LookupDialog
        ' The preview gets the same lower-cased path and sheet text that TaskRunner_DoWork passes
        ' to ReadList.
        taskSettings.Lookup.FileName = FilePathBox.Text.ToLower
        taskSettings.Lookup.SheetName = SheetBox.Text.ToString
        previewDialog.RowCount = rowCount
        previewDialog.FilePageReader = taskSettings.Lookup
        previewDialog.ShowDialog()
        previewDialog = Nothing
        FindForm.Refresh()
    End Sub
    Private Sub ClearButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        ClearData()
    End Sub

    Private Sub txtGeneratedFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Painting is locked for the whole load and released in Finally, so the many control changes
    ''' below are not drawn one by one; base Load runs even if loading failed.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            AppHost.WindowRedrawLock.LockWindowPainting(Me.Handle)
            ClearLists()
            ' Navigator must be an ExportTaskViews.TaskWizardState; otherwise DirectCast throws
            ' and only the Finally runs.
            taskSettings = DirectCast(CObj(Navigator), ExportTaskViews.TaskWizardState).CurrentSettings
            ' Setting the path fires FilePathBox_TextChanged, which fills SheetBox before the
            ' saved sheet is restored below.
            FilePathBox.Text = taskSettings.Lookup.MetadataFile
            If (Not taskSettings.Lookup.MetadataSheet = "") AndAlso SheetBox.Items.Count > 0 Then
                ' No whole-name match (-1) goes to the Else branch, which selects the first item.
                If SheetBox.FindStringExact(taskSettings.Lookup.MetadataSheet) >= 0 Then
                    SheetBox.Text = (taskSettings.Lookup.MetadataSheet)
                Else
                    SheetBox.SelectedIndex = 0
                End If
                AddSheetButton.Enabled = True
            End If
            If Not FilePathBox.Text.Trim = String.Empty Then
                ' LoadLookupData rebuilds the column lists and resets them to index 0, so it must
                ' run before the SetComboItem calls below restore the saved columns.
                LoadLookupData()
            End If
            ' Update shows the content, date/time, attachment and reference panels without the
            ' action column; Delete shows only the action column; Mixed shows all five and
            ' restores the saved action column.
            If DirectCast(taskSettings, TaskBase).GetActionType() = BaseActionType.Update Then
                ContentPanel.Visible = True
                DateTimePanel.Visible = True
                AttachmentPanel.Visible = True
                ReferencePanel.Visible = True
                ActionColumnPanel.Visible = False
            ElseIf DirectCast(taskSettings, TaskBase).GetActionType() = BaseActionType.Delete Then
                ContentPanel.Visible = False
                DateTimePanel.Visible = False
                AttachmentPanel.Visible = False
                ReferencePanel.Visible = False
                ActionColumnPanel.Visible = True
            ElseIf DirectCast(taskSettings, TaskBase).GetActionType() = BaseActionType.Mixed Then
                ContentPanel.Visible = True
                DateTimePanel.Visible = True
                AttachmentPanel.Visible = True
                ReferencePanel.Visible = True
                ActionColumnPanel.Visible = True
                SetComboItem(ActionColumnBox, taskSettings.Metadata.ActionColumn)
            End If
            If DateTimePanel.Visible = True Then
                taskRunner.RunProcess(Me, MessageText.bib(), Nothing)
            End If
            If taskSettings.Metadata.AttachmentOption Then
                SetComboItem(AttachmentColumnBox, taskSettings.Metadata.AttachmentColumn)
            End If
            If taskSettings.Metadata.ReferenceOption Then
                SetComboItem(ReferenceColumnBox, taskSettings.Metadata.ReferenceColumn)
            End If
            ' An empty stored format maps to index 0, the same entry that Save turns back into an
            ' empty string; the time format below follows the same rule.
            If taskSettings.Lookup.DateFormat = "" Then
                DateFormatBox.SelectedIndex = 0
            Else
                DateFormatBox.Text = taskSettings.Lookup.DateFormat
            End If
            If taskSettings.Lookup.TimeFormat = "" Then
                TimeFormatBox.SelectedIndex = 0
            Else
                TimeFormatBox.Text = taskSettings.Lookup.TimeFormat
            End If
            If ContentPanel.Visible = True Then
                ' Overwrite checks None, PreserveExistingValue checks Append, and any other value
                ' checks Replace; Save maps them back, turning Replace into CreateMultipleVersion.
                If taskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.Overwrite Then
                    FillInNoneRadio.Checked = True
                ElseIf taskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.PreserveExistingValue Then
                    FillInAppendRadio.Checked = True
                Else
                    FillInReplaceRadio.Checked = True
                End If
            End If
        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.bii(), MessageText.bbl(), ex.Message)
        Finally
            AppHost.WindowRedrawLock.LockWindowPainting(System.IntPtr.Zero)
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Called at the end of each LoadLookupData, after a failed read as well as a successful one.
    ''' </summary>
    Public Sub PrepareLookupData()
        Try
            lookup = taskSettings.Lookup
            metadata = taskSettings.Metadata
            Try
                Dim lookupTable As DataTable = taskSettings.Lookup.ContentTable
                RefreshView()
                ' The batch and per-content-type metadata options skip LoadMetadata, and every
                ' other option calls it.
                Select Case taskSettings.Lookup.MetadataOption
                    Case MetadataOptions.BATCHMETADATA, MetadataOptions.EACHITEMCONTENTTYPESMETADATA
                    Case Else
                        LoadMetadata(False)
                        For Each column As String In taskSettings.Lookup.Columns

                        Next
                End Select
            Catch ex As Exception
                Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.blq(), MessageText.bbl(), ex.Message)
            End Try

        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.blq(), MessageText.bbl(), ex.Message)
        Finally
            ' Base Load runs again and the page is marked dirty whatever happened above.
            MyBase.Load()
            IsDirty = True
        End Try
    End Sub

    Private Sub RefreshView()
        Try
            Me.Refresh()
        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.blq(), MessageText.bmj(), ex.Message)
        End Try
    End Sub

    Private Sub LoadMetadata(ByVal isFromFile As Boolean)
        Try
        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.blq(), MessageText.bmi(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' FindStringExact matches the whole text without regard to case; no match falls back to index
    ''' 0, the placeholder from ClearLists, and an empty box is left untouched. E.g. a saved column
    ''' that is no longer in the file selects the placeholder, and Save then stores that option as
    ''' off.
    ''' </summary>
    Private Sub SetComboItem(ByVal cb As ComboBox, ByVal columnName As String)
        Try
            Dim _position As Integer
            _position = cb.FindStringExact(columnName)
            If _position < 0 Then
                _position = 0
            End If
            If cb.Items.Count > 0 Then
                cb.SelectedIndex = _position
            End If
        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.bmg(), MessageText.bmh(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each column box gets the placeholder at index 0; Validate and Save treat index 0 as no
    ''' column chosen, so it must stay first.
    ''' </summary>
    Private Sub ClearLists()
        AttachmentColumnBox.Items.Clear()
        AttachmentColumnBox.Items.Add(MessageText.bmf())
        ActionColumnBox.Items.Clear()
        ActionColumnBox.Items.Add(MessageText.bmf())
        ReferenceColumnBox.Items.Clear()
        ReferenceColumnBox.Items.Add(MessageText.bmf())
    End Sub

    Private Sub AddColumnNames(ByVal columnName As String)
        ' A column whose lower-cased name equals the bdd text is offered only as a reference
        ' column, not as an attachment or action column.
        If Not columnName.ToLower() = MessageText.bdd() Then
            AttachmentColumnBox.Items.Add(columnName)
            ActionColumnBox.Items.Add(columnName)
        End If
        ReferenceColumnBox.Items.Add(columnName)
    End Sub
    ''' <summary>
    ''' Needs ClearLists to have run so index 0 exists; all three boxes end on the placeholder.
    ''' </summary>
    Private Sub ClearDropDowns()
        AttachmentColumnBox.SelectedIndex = 0
        ActionColumnBox.SelectedIndex = 0
        ReferenceColumnBox.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure: a blank path, no successful read (Preview
    ''' stays disabled until ReadList succeeds), no reference column unless the task is Update, and
    ''' no action column for Mixed. E.g. a Delete task whose file was read but whose reference box
    ''' is on index 0 fails at the third check.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If Trim(FilePathBox.Text) = "" Then
            ShowFieldError(FilePathBox, MessageText.bmb(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf PreviewButton.Enabled = False Then
            ShowFieldError(FilePathBox, MessageText.bmc(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf Not (DirectCast(taskSettings, TaskBase).GetActionType() = BaseActionType.Update) And ReferenceColumnBox.SelectedIndex = 0 Then
            ShowFieldError(ReferenceColumnBox, MessageText.bmd(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf DirectCast(taskSettings, TaskBase).GetActionType() = BaseActionType.Mixed And ActionColumnBox.SelectedIndex = 0 Then
            ShowFieldError(ActionColumnBox, MessageText.bme(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function

    Public Overrides Sub Save()
        Try
            lstGetDeletesAndUpdates.Clear()
            lstGetDeletesAndUpdates.AddRange(New String() {MessageText.bls(), MessageText.blt(), MessageText.blu(), MessageText.blv(), MessageText.blw(), MessageText.blx(), MessageText.bly(),
           MessageText.blz()})

            ' File and sheet go to both Lookup and BatchOptions so the two always name the same
            ' source.
            taskSettings.Lookup.MetadataFile = FilePathBox.Text
            taskSettings.BatchOptions.BatchFileName = FilePathBox.Text
            ' A disabled sheet panel means the path ended in neither suffix, so the sheet is
            ' stored empty.
            If SheetSelectPanel.Enabled Then
                taskSettings.Lookup.MetadataSheet = SheetBox.Text
                taskSettings.BatchOptions.BatchSheetName = SheetBox.Text
            Else
                taskSettings.Lookup.MetadataSheet = ""
                taskSettings.BatchOptions.BatchSheetName = ""
            End If
            ' Index 0 is the placeholder, so the option is switched off and the column cleared;
            ' the attachment box below follows the same rule.
            If ReferenceColumnBox.SelectedIndex = 0 Then
                taskSettings.Metadata.ReferenceOption = False
                taskSettings.Metadata.ReferenceColumn = ""
            Else
                taskSettings.Metadata.ReferenceOption = True
                taskSettings.Metadata.ReferenceColumn = ReferenceColumnBox.Text
            End If
            If AttachmentColumnBox.SelectedIndex = 0 Then
                taskSettings.Metadata.AttachmentOption = False
                taskSettings.Metadata.AttachmentColumn = ""
            Else
                taskSettings.Metadata.AttachmentOption = True
                taskSettings.Metadata.AttachmentColumn = AttachmentColumnBox.Text
            End If
            If DateFormatBox.SelectedIndex = 0 Then
                taskSettings.Lookup.DateFormat = ""
            Else
                taskSettings.Lookup.DateFormat = DateFormatBox.Text
            End If
            If TimeFormatBox.SelectedIndex = 0 Then
                taskSettings.Lookup.TimeFormat = ""
            Else
                taskSettings.Lookup.TimeFormat = TimeFormatBox.Text
            End If
            CommitSettings()
            Dim IsDirtyForView As Boolean = IsDirty
            ' The panel visibility set in Load picks the action mode: a visible action column
            ' gives the mixed mode that takes each item's action from that column, a visible
            ' content panel gives the standard mode, a hidden attachment panel gives a standard
            ' delete, and anything else is only logged.
            If ActionColumnPanel.Visible Then
                taskSettings.Metadata.StandardActionOption = False
                taskSettings.Metadata.MixedActionOption = True
                taskSettings.Metadata.ItemAction = ItemActionOptions.GET_COLUMN_NAME
                taskSettings.Metadata.ActionColumn = ActionColumnBox.Text
            ElseIf ContentPanel.Visible Then
                taskSettings.Metadata.StandardActionOption = True
                taskSettings.Metadata.MixedActionOption = False
                taskSettings.Metadata.ActionColumn = ""
            ElseIf Not AttachmentPanel.Visible Then
                taskSettings.Metadata.StandardActionOption = True
                taskSettings.Metadata.MixedActionOption = False
                taskSettings.Metadata.ItemAction = ItemActionOptions.DeleteItem
                taskSettings.Metadata.ActionColumn = ""
            Else
                Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.bii(), MessageText.bij(), MessageText.bma())
            End If
            ' Reverse of the mapping in Load, with Replace stored as CreateMultipleVersion.
            If FillInNoneRadio.Checked Then
                taskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.Overwrite
            ElseIf FillInAppendRadio.Checked Then
                taskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.PreserveExistingValue
            Else
                taskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.CreateMultipleVersion
            End If
        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.bii(), MessageText.bij(), ex.Message)
        Finally
            ' The Navigator is marked dirty and base Save runs even when saving failed part way.
            Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub
    ''' <summary>
    ''' Marks the Navigator dirty in its Finally; Save calls it before the action options are set.
    ''' </summary>
    Public Sub CommitSettings()
        Try
        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.blq(), MessageText.blr(), ex.Message)
        Finally
            Navigator.IsDirty = True
        End Try
    End Sub

    ''' <summary>
    ''' The list is cleared first, so a read error leaves it empty, which the callers take as no
    ''' sheets.
    ''' </summary>
    Private Sub LoadSheetNames()
        SheetBox.Items.Clear()
        Try
            SheetBox.Items.AddRange(AppHost.SheetReader.GetSheetNames(FilePathBox.Text).ToArray())
        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.blo(), MessageText.blp(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the chosen file and sheet through taskRunner, then enables Preview, the source content
    ''' panel and the fill-in group only on success. On success the column lists are rebuilt from
    ''' ContentTable and reset to the placeholder; on failure they keep their old items.
    ''' PrepareLookupData runs either way.
    ''' </summary>
    Private Sub LoadLookupData()
        Dim contentTable As DataTable
        Dim succeeded As Boolean
        Try
            succeeded = False
            Me.Cursor = Cursors.WaitCursor
            ' Painting is unlocked while ReadList runs so the runner's status can draw, locked
            ' again while the controls are updated, and unlocked at the end.
            AppHost.WindowRedrawLock.LockWindowPainting(IntPtr.Zero)
            Me.Refresh()
            taskRunner.RunProcess(Me, MessageText.blh(), Nothing)
            ' lastError is set only when ReadList throws; a False return without an exception
            ' shows no message.
            If Not String.IsNullOrEmpty(lastError) Then
                ShowFieldError(FilePathBox, lastError, Title(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
            succeeded = lookupSucceeded
            Me.Refresh()
            AppHost.WindowRedrawLock.LockWindowPainting(Me.Handle)
            PreviewButton.Enabled = succeeded
            ClearButton.Enabled = True
            SourceContentPanel.Enabled = succeeded
            FillInGroup.Enabled = succeeded
            If succeeded Then
                ' E.g. 250 rows give the text 250 followed by the MessageText.bll text.
                StatusLabel.Text = CStr(rowCount) & MessageText.bll()
            Else
                StatusLabel.Text = ""
            End If
            contentTable = Nothing
            If succeeded Then
                contentTable = taskSettings.Lookup.ContentTable
                If contentTable IsNot Nothing Then
                    ClearLists()
                    For Each column As DataColumn In contentTable.Columns
                        Try
                            ' A column that fails is logged and skipped, so the other columns are
                            ' still listed.
                            AddColumnNames(column.ColumnName)
                        Catch ex As Exception
                            Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.bii(), MessageText.blm(), New Object() {MessageText.bln(), ex.Message})
                        End Try
                    Next
                    ClearDropDowns()
                End If
            End If
            PrepareLookupData()
            Me.Cursor = Cursors.Default
            AppHost.WindowRedrawLock.LockWindowPainting(IntPtr.Zero)
            Me.Refresh()
            IsDirty = True
        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.bii(), MessageText.blm(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' For a task with no name yet and the blj task type, the batch file name is used when no
    ''' lookup file is stored; otherwise the stored lookup file is used. suppressEvents is held true
    ''' while the path is set and reset in Finally.
    ''' </summary>
    Private Sub RestoreFilePath()
        Try
            suppressEvents = True
            If String.IsNullOrEmpty(DirectCast(taskSettings, TaskBase).GetTaskName()) AndAlso DirectCast(taskSettings, TaskBase).GetTaskType() = MessageText.blj() Then
                If String.IsNullOrEmpty(taskSettings.Lookup.MetadataFile) Then
                    FilePathBox.Text = taskSettings.BatchOptions.BatchFileName
                Else
                    FilePathBox.Text = taskSettings.Lookup.MetadataFile
                End If
            Else
                FilePathBox.Text = taskSettings.Lookup.MetadataFile
            End If
        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.bii(), MessageText.blk(), ex.Message)
        Finally
            suppressEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' The column lists and their selections are left as they are; disabling Preview is enough for
    ''' Validate to reject the page until a new file is read.
    ''' </summary>
    Private Sub ClearData()
        FilePathBox.Text = ""
        PreviewButton.Enabled = False
        ClearButton.Enabled = False
        SheetBox.Items.Clear()
        SourceContentPanel.Enabled = False
        StatusLabel.Text = ""
        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' Acts only for the blh process started by LoadLookupData. It resets the result fields first,
    ''' then calls ReadList with the lower-cased path, the sheet text and rowCount, and switches the
    ''' marquee off in Finally even when ReadList throws.
    ''' </summary>
    Private Sub TaskRunner_DoWork(ByVal sender As Object, ByVal e As WizardViews.TaskEventArgs) Handles taskRunner.DoWork
        Dim taskName As String = e.ProcessName
        If taskName = MessageText.blh() Then
            lookupSucceeded = False
            lastError = String.Empty
            Try
                taskRunner.ShowStatusText(MessageText.bli())
                taskRunner.SetMarqueeStyle(True)
                lookupSucceeded = taskSettings.Lookup.ReadList(FilePathBox.Text.ToLower(), SheetBox.Text.ToString(), rowCount)
            Catch ex As Exception
                lookupSucceeded = False
                lastError = ex.Message
            Finally
                taskRunner.SetMarqueeStyle(False)
            End Try
        End If
    End Sub

    Private Sub MenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuButton.Click
        ' Opens the menu directly below the button, at its left edge.
        ActionMenu.Show(MenuButton, New Point(0, MenuButton.Height))
    End Sub

    ''' <summary>
    ''' Copies an embedded text resource into the sample folder, creating the folder if needed and
    ''' overwriting any file of that name, then opens the file through Process.Start. A missing
    ''' resource does nothing.
    ''' </summary>
    Private Sub OpenSampleMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenSampleMenuItem.Click
        Dim content As String
        Dim targetStream As FileStream
        Dim reader As StreamReader
        Dim resourceStream As Stream = Nothing
        targetStream = Nothing
        reader = Nothing
        content = Nothing
        Dim writer As StreamWriter = Nothing
        Try
            resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(MessageText.blf())
            If resourceStream IsNot Nothing Then
                If Not Directory.Exists(AppHost.CredentialNameHelper.SampleFolder()) Then
                    Directory.CreateDirectory(AppHost.CredentialNameHelper.SampleFolder())
                End If
                targetStream = New FileStream(AppHost.CredentialNameHelper.SampleFolder() & MessageText.blg(), FileMode.Create, FileAccess.ReadWrite)
                reader = New StreamReader(resourceStream)
                content = reader.ReadToEnd()
                writer = New StreamWriter(targetStream)
                writer.Write(content)
                ' The writer is flushed before Process.Start so the opened file holds all the
                ' content.
                If writer IsNot Nothing Then
                    writer.Flush()
                End If
                Process.Start(AppHost.CredentialNameHelper.SampleFolder() & MessageText.blg())
            End If
        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.ble(), ex)
        Finally
            If resourceStream IsNot Nothing Then
                resourceStream.Close()
                resourceStream.Dispose()
                resourceStream = Nothing
            End If
            If writer IsNot Nothing Then
                writer.Flush()
                writer.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same as the text sample above, but copies the resource byte for byte through a BinaryWriter,
    ''' so the content is not decoded as text.
    ''' </summary>
    Private Sub SaveSampleMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveSampleMenuItem.Click
        Dim targetStream As FileStream
        Dim resourceStream As Stream = Nothing
        targetStream = Nothing
        Dim writer As BinaryWriter = Nothing
        Try
            resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(MessageText.blb())
            If resourceStream IsNot Nothing Then
                If Not Directory.Exists(AppHost.CredentialNameHelper.SampleFolder()) Then
                    Directory.CreateDirectory(AppHost.CredentialNameHelper.SampleFolder())
                End If
                targetStream = New FileStream(AppHost.CredentialNameHelper.SampleFolder() & MessageText.blc(), FileMode.Create, FileAccess.ReadWrite)
                writer = New BinaryWriter(targetStream)
                If writer IsNot Nothing Then
                    ' buffer(4096) gives 4097 bytes, and only count bytes are written per pass.
                    ' E.g. a 10,000-byte resource read in full buffers takes passes of 4097, 4097
                    ' and 1806 bytes before a read of 0 ends the loop.
                    Dim buffer(4096) As Byte
                    Dim count As Integer = resourceStream.Read(buffer, 0, buffer.Length)
                    While count > 0
                        writer.Write(buffer, 0, count)
                        Array.Clear(buffer, 0, buffer.Length)
                        count = resourceStream.Read(buffer, 0, buffer.Length)
                    End While
                End If
                If writer IsNot Nothing Then
                    writer.Flush()
                End If
                Process.Start(AppHost.CredentialNameHelper.SampleFolder() & MessageText.blc())
            End If
        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.bld(), MessageText.ble(), ex)
        Finally
            If resourceStream IsNot Nothing Then
                resourceStream.Close()
                resourceStream.Dispose()
                resourceStream = Nothing
            End If
            If writer IsNot Nothing Then
                writer.Flush()
                writer.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' InputBox returns an empty string on cancel, so cancel and names already listed add nothing;
    ''' Contains compares exactly, so a name differing only in case is added. A new name is added
    ''' even if the file has no such sheet, and LoadLookupData then shows ReadList's result.
    ''' </summary>
    Private Sub AddSheetButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddSheetButton.Click
        Dim sheetName As String = String.Empty
        sheetName = InputBox(MessageText.bkz(), MessageText.bla(), "", -1, -1)
        If Not String.IsNullOrEmpty(sheetName) And Not SheetBox.Items.Contains(sheetName) Then
            Dim index As Integer = SheetBox.Items.Add(sheetName)
            SheetBox.SelectedIndex = index
            LoadLookupData()
        End If
    End Sub

    Private Sub OnColumnTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        IsDirty = True
        ClearError()
    End Sub

    Private Sub ActionColumnBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActionColumnBox.SelectedIndexChanged
        IsDirty = True
        ClearError()
    End Sub

    Private Sub ReferenceColumnBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReferenceColumnBox.SelectedIndexChanged
        IsDirty = True
        ClearError()
    End Sub

    Private Sub OnFillInSettings(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The dialog starts from the current fill-in setting; only OK writes drn back, and Using
        ' disposes the dialog either way.
        Using settingsDialog As New PageDialogs.FillInSettingsDialog(taskSettings.Metadata.AllowFillInSettings)
            If settingsDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                taskSettings.Metadata.AllowFillInSettings = settingsDialog.drn
                IsDirty = True
                ClearError()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' suppressEvents stays true until Finally so the reference handler does not reload while the
    ''' path is filled; LoadLookupData runs once here instead.
    ''' </summary>
    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Try
            suppressEvents = True
            If FileDialog.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                ' Reset the directory. - To avoid ExcelReader Error.
                Environment.CurrentDirectory = AppHost.CredentialNameHelper.StartupFolder()
                Return
            End If
            ' Reset the directory. - To avoid ExcelReader Error.
            Environment.CurrentDirectory = AppHost.CredentialNameHelper.StartupFolder()
            IsDirty = True
            ClearError()
            Me.Refresh()
            FilePathBox.Text = FileDialog.FileName
            ClearButton.Enabled = True
            StatusLabel.Text = ""
            If GetFieldError(FilePathBox) = "" Then
                LoadLookupData()
            End If

        Catch ex As Exception
            Logging.LogHost.GetErrorLogWriter().WriteToLog(MessageText.bkw(), MessageText.bkx(), ex.Message)
            ShowFieldError(FilePathBox, ex.Message, MessageText.bky(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ClearData()
        Finally
            suppressEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every text change, including those from Load, browsing and ClearData; only a path
    ''' ending in either MessageText suffix enables the sheet panel and lists its sheets.
    ''' </summary>
    Private Sub FilePathBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilePathBox.TextChanged
        SheetSelectPanel.Enabled = False
        ClearError()
        IsDirty = True
        If Trim(FilePathBox.Text) = "" Then
            Exit Sub
        End If
        If FilePathBox.Text.ToLower.EndsWith(MessageText.bku()) = False AndAlso FilePathBox.Text.ToLower.EndsWith(MessageText.bkv()) = False Then
            SheetBox.Items.Clear()
            Exit Sub
        End If
        SheetSelectPanel.Enabled = True
        Cursor.Current = Cursors.WaitCursor
        LoadSheetNames()
        Cursor.Current = Cursors.Default
        SheetBox.Enabled = (SheetBox.Items.Count > 0)
        IsDirty = True
        If SheetBox.Enabled Then
            AddSheetButton.Enabled = True
            SheetBox.SelectedIndex = 0
            ClearError()
        End If
    End Sub

#Region "Radio Button enable"
    ''' <summary>
    ''' Any of the three fill-in radio buttons marks the page dirty; Save reads which one is
    ''' checked.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FillInNoneRadio.CheckedChanged, FillInAppendRadio.CheckedChanged, FillInReplaceRadio.CheckedChanged
        IsDirty = True
    End Sub
#End Region

#End Region

End Class
End Namespace
