' Lets the user choose a spreadsheet file and sheet holding lookup metadata, confirms that the
' sheet exists, and stores the file, sheet and date/time formats in the task's settings. Load
' takes the settings from the navigator's task host, fills the path box through LoadMetadataFile,
' restores the saved sheet and formats, and re-runs the sheet check; Save writes the controls
' back. Changing the path loads sheet names only for the two accepted spreadsheet extensions.
' CheckMetadataSheet starts a ProgressReporter whose ProcessStarted handler stores the existence
' result and row count in fields, which CheckMetadataSheet reads right after calling Start. The
' isBrowsing flag stops change handlers from checking or clearing while code is filling the path
' box.
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica
Imports System.IO
Imports Pelvera.SharePoint.Remoting.RequestManagement
Namespace ExportWizard
Public Class MetadataLookupPage : Inherits WizardViews.WizardPageBase
    Implements WizardViews.IWizardPage

    ''' <summary>
    ''' Starts as the constructor argument and is replaced in Load by the task host's TaskSettings;
    ''' Load, Save and the lookup viewer all work on this object.
    ''' </summary>
    Private settings As TaskSettings

#Region "Methods"

    Public Sub New(ByVal viewName As String, ByVal taskSettings As TaskSettings)
        MyBase.New(viewName)
        Me.settings = taskSettings
        InitializeComponent()
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
        Get
            ' Finish is offered only when the navigator has no next view, and SupportsNext is its
            ' exact inverse, so exactly one of the two is True.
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

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPage.ValidateOnBack
        Get
            ' Going back skips Validate, so the user can leave backwards even when the chosen
            ' sheet failed its check.
            Return False
        End Get
    End Property

    Private statusTextValue As String
    Public Property StatusText() As String Implements WizardViews.IWizardPage.StatusText
        Get
            Return Me.statusTextValue
        End Get
        Set(ByVal value As String)
            Me.statusTextValue = value
        End Set
    End Property

#End Region

#Region "Event handlers"

    ''' <summary>
    ''' Only read by OnSheetItemCheck; while True, that handler leaves the dirty flag and navigation
    ''' alone.
    ''' </summary>
    Private isDrop As Boolean = False
    ''' <summary>
    ''' True while code fills the path box (BrowseButton_Click, LoadMetadataFile); handlers that
    ''' would run CheckMetadataSheet or ClearSelection skip that work, so the caller runs the check
    ''' once itself.
    ''' </summary>
    Dim isBrowsing As Boolean = False
    Private Sub FilePathBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilePathBox.TextChanged

        ' The sheet panel is disabled on every edit and enabled again only below, once the path
        ' ends in a spreadsheet extension; Save uses this state to decide whether to keep the
        ' sheet name.
        Me.SheetPanel.Enabled = False
        Me.UpdateNavigation()
        Me.IsDirty = True


        If (Trim(Me.FilePathBox.Text) = "") Then

            Return
        End If


        ' A lowercased copy of the whole path, used only for the extension test; the box text
        ' keeps its case.
        Dim extension As String = Me.FilePathBox.Text.ToLower()

        ' Any other ending empties the sheet list and leaves the panel disabled, so Save stores an
        ' empty sheet name.
        If Not (extension.EndsWith(Strings2.GetSpreadsheetExtension()) OrElse extension.EndsWith(Strings2.GetAltSpreadsheetExtension())) Then
            Me.SheetCombo.Items.Clear()
            Return
        End If
        Me.SheetPanel.Enabled = True

        Cursor.Current = Cursors.WaitCursor


        ' If reading the file fails, LoadSheetNames shows the message and leaves the list empty,
        ' which disables the combo on the next line.
        LoadSheetNames()
        Cursor.Current = Cursors.Default

        Me.SheetCombo.Enabled = (Me.SheetCombo.Items.Count > 0)
        Me.IsDirty = True


        ' Setting SelectedIndex from code does not raise SelectionChangeCommitted, which WinForms
        ' raises only for user picks, so no sheet check runs here; Browse and Load run
        ' CheckMetadataSheet themselves afterwards.
        If (Me.SheetCombo.Enabled = True) Then
            Me.SheetCombo.SelectedIndex = 0
            Me.UpdateNavigation()
        End If
    End Sub

    Private Sub SheetCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles SheetCombo.SelectionChangeCommitted
        Me.IsDirty = True
        Me.UpdateNavigation()

        ' During a browse the check is skipped because BrowseButton_Click runs it after setting
        ' the path.
        If (Not Me.isBrowsing) Then

            Try

                Me.ClearButton.Enabled = True
                Me.StatusLabel.Text = String.Empty
                Me.CheckMetadataSheet()
            Catch ex As Exception
                ' Failures are only logged; the user sees no message.
                Logging.LogManager.GetLogger().WriteToLog(Strings2.GetHandlerLogSource, Strings2.GetSheetChangeErrorText, ex.Message)
            End Try
        End If
    End Sub


    Private Sub FormatCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateFormatCombo.SelectionChangeCommitted, TimeFormatCombo.SelectionChangeCommitted
        Me.IsDirty = True

    End Sub

    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseButton.Click

        Try

            Me.isBrowsing = True

            ' The file dialog may change the process current directory, so it is reset to the
            ' account base folder whether or not the user cancelled.
            If (Me.FileDialog.ShowDialog() = DialogResult.Cancel) Then

                Environment.CurrentDirectory = AppHost.AccountSettingsStore.GetBaseFolder()
                Return
            End If
            Environment.CurrentDirectory = AppHost.AccountSettingsStore.GetBaseFolder()
            Me.IsDirty = True
            Me.UpdateNavigation()
            Me.Refresh()
            ' Setting the text raises FilePathBox_TextChanged at once, which loads the sheet names
            ' and selects the first one; the check below then runs against that sheet.
            Me.FilePathBox.Text = Me.FileDialog.FileName
            Me.ClearButton.Enabled = True
            Me.StatusLabel.Text = String.Empty
            If (Me.GetControlText(Me.FilePathBox) <> String.Empty) Then
                Me.CheckMetadataSheet()
            End If
            ' Ticks the batch-file box when the chosen path equals the batch file name; its
            ' CheckedChanged handler sees isBrowsing True and neither re-checks nor clears.
            Me.SyncUseBatchFileCheck()
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetHandlerLogSource, Strings2.GetBrowseErrorText, ex.Message)
            Me.ShowMessage(Me.FilePathBox, ex.Message, Strings2.GetBrowseErrorCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Any failure resets the whole page to its empty state.
            Me.ClearSelection()
        Finally
            ' Reset in Finally so that an exception does not leave later user events suppressed.
            Me.isBrowsing = False
        End Try
    End Sub


    Private Sub LookupButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookupButton.Click

        Dim formMetadataDateFormatSelector As New MetadataViewer.MetadataBrowserForm

        ' The file is lowercased here just as in OnProcessStarted, and rowCount comes from the
        ' last CheckMetadataSheet run, so the viewer sees the same file, sheet and count that were
        ' checked.
        Me.settings.Lookup.FileName = Me.FilePathBox.Text.ToLower()
        Me.settings.Lookup.SheetName = Me.SheetCombo.Text.ToString()
        formMetadataDateFormatSelector.TotalRowCount = Me.rowCount
        formMetadataDateFormatSelector.Source = Me.settings.Lookup
        formMetadataDateFormatSelector.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, hence the explicit Dispose.
        formMetadataDateFormatSelector.Dispose()
        formMetadataDateFormatSelector = Nothing
        Me.FindForm.Refresh()
    End Sub


    Private Sub ClearButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        Me.ClearSelection()
    End Sub

    Private Sub OnSheetItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs)
        ' While isDrop is True, check changes neither mark the page dirty nor update navigation.
        If (Not Me.isDrop) Then
            Me.IsDirty = True

            Me.UpdateNavigation()
            If (e.NewValue = CheckState.Checked) Then


                Return
            End If
        End If
    End Sub

    Dim isSelecting As Boolean = False
    Private Sub OnSheetSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.IsDirty = True
        Me.UpdateNavigation()

        Me.isSelecting = True
        Me.isSelecting = False
    End Sub

    Private Sub OnSheetLeave(ByVal sender As Object, ByVal e As System.EventArgs)

        If (Me.isSelecting) Then
            Return
        End If
        Me.IsDirty = True

        Me.UpdateNavigation()
    End Sub

#End Region

    Private Sub UseBatchFileCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseBatchFileCheck.CheckedChanged

        ' Only the batch task reacts; for any other task name, ticking the box changes nothing on
        ' the page.
        If (Me.settings.TaskName = Strings2.GetBatchTaskName) Then
            If (Me.UseBatchFileCheck.Checked = True) Then
                ' Fills the path with the batch file, which raises FilePathBox_TextChanged; the
                ' sheet check follows only when isBrowsing is False and IsCurrentView is True, so
                ' it is skipped while Load or Browse set the box.
                Me.FilePathBox.Text = Me.settings.BatchOptions.BatchFileName
                If ((Not Me.isBrowsing) And (IsCurrentView())) Then

                    Try

                        Me.ClearButton.Enabled = True
                        Me.StatusLabel.Text = String.Empty
                        Me.CheckMetadataSheet()
                    Catch ex As Exception
                        Logging.LogManager.GetLogger().WriteToLog(Strings2.GetHandlerLogSource, Strings2.GetBatchFileErrorText, ex.Message)
                    Finally
                        Me.IsDirty = True
                    End Try
                End If
            Else
                ' Unticking clears the whole selection, except when the untick comes from
                ' SyncUseBatchFileCheck during a browse or a load.
                If (Not Me.isBrowsing) Then
                    Me.ClearSelection()
                End If
            End If
            Me.IsDirty = True
            Me.UpdateBatchFileDisplay()
        End If

    End Sub

    Private Sub OnSettingChanged(sender As System.Object, e As System.EventArgs)
        Me.IsDirty = True
        Me.UpdateNavigation()
    End Sub


    Private Sub OnFormatChanged(sender As System.Object, e As System.EventArgs)
        Me.IsDirty = True
        Me.UpdateNavigation()
    End Sub

#Region "Methods"

    Public Overrides Sub Load()

        Try

            Me.FormatPanel.Visible = True

            AppHost.GridHelper.SetOwnerWindow(Me.Handle)
            ' Requires the navigator to implement IExportTaskHost; otherwise the cast throws, the
            ' rest of the Try is skipped and only logged, and the Finally still runs the base
            ' Load.
            Me.settings = CType(Me.Navigator, ActivityLogExport.IExportTaskHost).TaskSettings
            LoadMetadataFile()
            ' Restores a saved sheet only when one was saved and the file gave sheet names.
            If (Me.settings.Lookup.MetadataSheet <> "" AndAlso Me.SheetCombo.Items.Count > 0) Then

                ' FindStringExact is a case-insensitive whole-name match. No match (-1) falls to
                ' the Else branch, which selects the first item.
                If (Me.SheetCombo.FindStringExact(Me.settings.Lookup.MetadataSheet) >= 0) Then
                    Me.SheetCombo.Text = Me.settings.Lookup.MetadataSheet
                Else
                    Me.SheetCombo.SelectedIndex = 0
                End If
            End If

            ' An empty saved format selects the first entry, and Save turns index 0 back into an
            ' empty string, so the two round-trip.
            If (Me.settings.Lookup.DateFormat = "") Then
                Me.DateFormatCombo.SelectedIndex = 0
            Else
                Me.DateFormatCombo.Text = Me.settings.Lookup.DateFormat
            End If

            If (Me.settings.Lookup.TimeFormat = "") Then
                Me.TimeFormatCombo.SelectedIndex = 0
            Else
                Me.TimeFormatCombo.Text = Me.settings.Lookup.TimeFormat
            End If

            ' Re-checks the restored file so that the lookup button, the format controls and the
            ' status text match it.
            If (Me.FilePathBox.Text.Trim() <> String.Empty) Then
                Me.CheckMetadataSheet()
            End If


            Select Case Me.settings.Lookup.MetadataOption

                Case MetadataOptions.Document


                Case Else

                    Me.UpdateMenuButton(False)
            End Select

            If (Me.settings.Lookup.MetadataFile = String.Empty) Then

            Else
                Me.FormatPanel.Visible = True
            End If

            If (Me.settings.Metadata.OverrideSharePointColumns) Then


            Else

            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetPageLogSource, Strings2.GetLogSource, ex.Message)
        Finally
            ' Clearing the owner window, the base Load and the dirty marking all run even when the
            ' body above fails.
            AppHost.GridHelper.SetOwnerWindow(IntPtr.Zero)
            MyBase.Load()
            ' A batch task without a taxonomy is always left dirty after loading, even with no
            ' user edits.
            MarkDirtyForBatchTask()
        End Try

    End Sub

    Public Overrides Function Validate() As Boolean

        ' Blocks leaving only when a path is set, ClearButton is enabled and LookupButton is
        ' disabled, the state CheckMetadataSheet leaves after a failed check. Example: a browsed
        ' file whose sheet is missing gives a message and False; an empty path passes.
        If (Not String.IsNullOrEmpty(Me.FilePathBox.Text.Trim()) AndAlso (Me.ClearButton.Enabled) AndAlso (Not LookupButton.Enabled)) Then

            Me.ShowMessage(Me.FilePathBox, Strings2.GetLookupRequiredText, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If


        Return True
    End Function

    Public Overrides Sub Save()
        Try

            Me.settings.Lookup.MetadataFile = Me.FilePathBox.Text
            ' A disabled sheet panel (empty path or non-spreadsheet file) stores an empty sheet
            ' name.
            If (Me.SheetPanel.Enabled) Then
                Me.settings.Lookup.MetadataSheet = Me.SheetCombo.Text
            Else
                Me.settings.Lookup.MetadataSheet = String.Empty
            End If

            If (Me.DateFormatCombo.SelectedIndex = 0) Then
                Me.settings.Lookup.DateFormat = String.Empty
            Else
                Me.settings.Lookup.DateFormat = Me.DateFormatCombo.Text
            End If

            If (Me.TimeFormatCombo.SelectedIndex = 0) Then
                Me.settings.Lookup.TimeFormat = String.Empty
            Else
                Me.settings.Lookup.TimeFormat = Me.TimeFormatCombo.Text
            End If
            ' These three values are written on every save, whatever the controls show.
            Me.settings.Lookup.MetadataUserIDQueryType = UserIDQueryType.LoginName : Me.settings.Lookup.MetadataOption = MetadataOptions.Document
            Me.settings.Metadata.OverrideSharePointColumns = True
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetPageLogSource, Strings2.GetSaveErrorText, ex.Message)
        Finally
            ' Set in Finally, so the navigator is marked dirty even when saving the fields throws.
            Me.Navigator.IsDirty = True


            MyBase.Save()

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Clearing first means a failed read leaves an empty list rather than the previous file's
    ''' sheets.
    ''' </summary>
    Private Sub LoadSheetNames()
        Me.SheetCombo.Items.Clear()
        Try
            Me.SheetCombo.Items.AddRange(AppHost.ConnectionBuilder.GetSheetNames(Me.FilePathBox.Text).ToArray())
        Catch ex As Exception
            Me.ShowMessage(Me.FilePathBox, ex.Message, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub UpdateMenuButton(ByVal required As Boolean)
    End Sub

    ''' <summary>
    ''' Starts processStatusUpdater, whose ProcessStarted handler sets metadataSheetExists and
    ''' rowCount, then lets that result enable the lookup button, format controls and format panel.
    ''' Example: a found sheet with 250 rows shows "250" followed by the row-count suffix; a missing
    ''' sheet shows empty status text.
    ''' </summary>
    Private Sub CheckMetadataSheet()
        Dim sheetExists As Boolean = False
        Me.Cursor = Cursors.WaitCursor
        AppHost.GridHelper.SetOwnerWindow(IntPtr.Zero)
        Me.Refresh()

        Me.processStatusUpdater.Start(Me, "", Nothing)
        sheetExists = Me.metadataSheetExists
        Me.Refresh()
        AppHost.GridHelper.SetOwnerWindow(Me.Handle)
        Me.LookupButton.Enabled = sheetExists
        Me.ClearButton.Enabled = True
        Me.FormatLabel.Enabled = sheetExists
        Me.DateFormatCombo.Enabled = sheetExists
        Me.TimeFormatCombo.Enabled = sheetExists

        If (sheetExists) Then

            Me.StatusLabel.Text = CStr(Me.rowCount) & Strings2.GetRowCountSuffix
            Me.FormatPanel.Enabled = True
            Me.FormatPanel.Visible = True
        Else
            Me.StatusLabel.Text = String.Empty
            Me.FormatPanel.Enabled = False
        End If
        Me.Cursor = Cursors.Default
        AppHost.GridHelper.SetOwnerWindow(IntPtr.Zero)
        Me.Refresh()

    End Sub

    Private Sub UpdateBatchFileDisplay()

        ' The batch options panel is shown only for the batch task.
        Me.OptionsPanel.Visible = Me.settings.TaskName = Strings2.GetBatchTaskName

        ' The path is greyed while it is the batch file.
        Me.FilePathBox.ForeColor = IIf(Me.UseBatchFileCheck.Checked, Color.FromKnownColor(KnownColor.GrayText), Color.FromKnownColor(KnownColor.WindowText))

    End Sub

    Private Sub LoadMetadataFile()
        Try
            ' Makes the CheckedChanged raised by SyncUseBatchFileCheck skip its check and clear,
            ' because Load runs CheckMetadataSheet itself.
            Me.isBrowsing = True


            ' For a batch task without a taxonomy, an empty saved file falls back to the batch
            ' file name; in every other case the saved file is shown as it is, possibly empty.
            If (String.IsNullOrEmpty(Me.settings.Taxonomy) AndAlso Me.settings.TaskName = Strings2.GetBatchTaskName) Then

                If (String.IsNullOrEmpty(Me.settings.Lookup.MetadataFile)) Then

                    Me.FilePathBox.Text = Me.settings.BatchOptions.BatchFileName
                Else
                    Me.FilePathBox.Text = Me.settings.Lookup.MetadataFile
                End If
            Else

                Me.FilePathBox.Text = Me.settings.Lookup.MetadataFile
            End If
            Me.SyncUseBatchFileCheck()
            Me.UpdateBatchFileDisplay()
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetPageName, Strings2.GetLoadFileErrorText, ex.Message)
        Finally
            Me.isBrowsing = False
        End Try
    End Sub

    Private Sub MarkDirtyForBatchTask()
        If (String.IsNullOrEmpty(Me.settings.Taxonomy) AndAlso Me.settings.TaskName = Strings2.GetBatchTaskName) Then
            Me.IsDirty = True

        End If
    End Sub

    Private Sub SyncUseBatchFileCheck()

        ' The comparison ignores case and uses the invariant culture, so a path that differs from
        ' the batch file name only in letter case still ticks the box.
        Me.UseBatchFileCheck.Checked = String.Equals(Me.settings.BatchOptions.BatchFileName, Me.FilePathBox.Text, StringComparison.InvariantCultureIgnoreCase)
    End Sub

    Private Sub ClearSelection()

        ' Raises FilePathBox_TextChanged, which disables the sheet panel and returns early on the
        ' empty text.
        Me.FilePathBox.Text = String.Empty
        Me.LookupButton.Enabled = False
        Me.ClearButton.Enabled = False
        Me.SheetCombo.Items.Clear()
        Me.FormatLabel.Enabled = False
        Me.DateFormatCombo.Enabled = False
        Me.TimeFormatCombo.Enabled = False
        Me.StatusLabel.Text = String.Empty
        ' In a batch task this raises CheckedChanged, which calls ClearSelection again; the nested
        ' call finds the box already unchecked, so it stops after one extra pass.
        Me.UseBatchFileCheck.Checked = False

        Me.IsDirty = True

        Me.UpdateNavigation()

        Me.FormatPanel.Enabled = False
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Declared WithEvents so that OnProcessStarted can handle its ProcessStarted event.
    ''' </summary>
    Private WithEvents processStatusUpdater As WizardViews.ProgressReporter = New WizardViews.ProgressReporter(False)

    ''' <summary>
    ''' Result of the last sheet check, written by OnProcessStarted and read by CheckMetadataSheet.
    ''' </summary>
    Private metadataSheetExists As Boolean = False
    ''' <summary>
    ''' Passed to MetadataSheetExists during the check; shown in the status text and handed to the
    ''' lookup viewer.
    ''' </summary>
    Private rowCount As Long = 0

#End Region

#Region "Methods"

    Private Sub OnProcessStarted(ByVal sender As Object, ByVal e As WizardViews.StatusEventArgs) Handles processStatusUpdater.ProcessStarted

        ' Reset before the check, so a check that throws leaves it False.
        Me.metadataSheetExists = False

        Try
            Me.processStatusUpdater.SetStatus(Strings2.GetCheckingSheetStatus)
            Me.processStatusUpdater.SetMarquee(True)
            Me.metadataSheetExists = Me.settings.Lookup.MetadataSheetExists(Me.FilePathBox.Text.ToLower(), Me.SheetCombo.Text.ToString(), Me.rowCount)
        Catch ex As Exception
            Me.metadataSheetExists = False
            ' Shown over the reporter's owner window rather than the page.
            MessageBox.Show(Me.processStatusUpdater.Owner, ex.Message, Me.GetViewTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.processStatusUpdater.SetMarquee(False)
        End Try
    End Sub


    Private Sub MenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuButton.Click

        ' The point (0, Height) is the button's bottom-left corner, so the menu opens directly
        ' under it; a 23-pixel-high button puts it 23 pixels below the button's top.
        Me.SampleMenu.Show(Me.MenuButton, New System.Drawing.Point(0, Me.MenuButton.Height))
    End Sub

    Private Sub AddSheetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSheetButton.Click
        Dim newSheetName As String = String.Empty


        newSheetName = InputBox(Strings2.GetNewSheetPrompt, Strings2.GetNewSheetTitle, String.Empty)

        ' InputBox returns an empty string when cancelled, so cancel and an empty name both do
        ' nothing.
        If ((String.IsNullOrEmpty(newSheetName)) = False) Then
            Try

                ' A name already in the list is ignored; otherwise it is added, selected and
                ' checked against the file at once.
                If (Not SheetCombo.Items.Contains(newSheetName)) Then
                    Dim index As Integer = SheetCombo.Items.Add(newSheetName)
                    SheetCombo.SelectedIndex = index
                    Me.CheckMetadataSheet()
                End If
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.GetPageName, Strings2.GetAddSheetErrorText, ex.Message)
            End Try
        End If

    End Sub

    Private Sub SaveSampleXlsxItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveSampleXlsxItem.Click
        Dim stream As Stream = Nothing


        Try
            ' The sample workbook is read from a resource in this assembly and passed on to be
            ' saved under the sample file name and opened.
            stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Strings2.GetSampleXlsxResourceName)
            TaskWizards.FileExportTask.SaveStreamAndOpen(Strings2.GetSampleXlsxFileName, stream)
        Catch exc As Exception
            MessageBox.Show(exc.Message, Me.GetViewTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally

            ' The resource stream is closed here whether or not saving succeeded.
            If ((stream Is Nothing) = False) Then

                stream.Close()
                stream.Dispose()
                stream = Nothing
            End If
        End Try
    End Sub

    Private Sub SaveSampleCsvItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveSampleCsvItem.Click
        Dim stream As Stream = Nothing


        Try
            ' Same steps as the workbook sample, using the CSV resource and file name.
            stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Strings2.GetSampleCsvResourceName)
            TaskWizards.FileExportTask.SaveStreamAndOpen(Strings2.GetSampleCsvFileName, stream)
        Catch exc As Exception
            MessageBox.Show(exc.Message, Me.GetViewTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally

            If ((stream Is Nothing) = False) Then

                stream.Close()
                stream.Dispose()
                stream = Nothing
            End If
        End Try
    End Sub

    Private Sub OnLayoutChanged(sender As System.Object, e As System.EventArgs)

    End Sub
#End Region

End Class
End Namespace
