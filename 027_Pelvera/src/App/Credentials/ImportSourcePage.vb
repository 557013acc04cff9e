' Lets the user pick a spreadsheet or crawler data file for an import wizard, choose a sheet,
' columns and formats, and stores those choices in the wizard's import manager. UpdateView pulls
' Manager from the wizard and fills the controls from its settings, DoesPageContainValidData
' checks them, and Update writes them back. Reading the file goes from LoadData or the event
' handlers through LoadTask.Start to LoadTask_DoWork, which calls Manager.ReadExcel and leaves
' dataLoaded and rowCount for the caller to read. Many handlers set control values that raise
' other handlers, so isBrowsing and suppressItemCheck keep those nested events from undoing the
' work in progress. Manager is Nothing until UpdateView runs, so UpdateView must come before any
' handler that touches it.
Imports System.IO
Imports App.Wizard

Namespace App.Credentials
Friend Class ImportSourcePage

    ''' <summary>
    ''' Caller-set mode string. DoesPageContainValidData compares it with ExistingItemsOption, and
    ''' the sample menu handlers compare it with ReplaceOption and ReplaceVersionOption to pick the
    ''' embedded resource.
    ''' </summary>
    Public Property SourceKind As String
        Get
            Return sourceKindValue
        End Get
        Set(ByVal value As String)
            sourceKindValue = value
        End Set
    End Property

    ''' <summary>
    ''' Every edit disables the sheet panel and marks the page changed before any test, so a path
    ''' that is cleared or has the wrong extension leaves no sheet choice enabled.
    ''' </summary>
    Private Sub PathTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PathTextBox.TextChanged
        SheetPanel.Enabled = False
        ClearError(PathTextBox)
        SetChanged(True)

        If (Trim(PathTextBox.Text) = "") Then Exit Sub

        ' The path is lowercased before the extension check; any other ending empties the sheet
        ' list and stops, so no sheet names are read.
        If Not PathTextBox.Text.ToLower.EndsWith(Strings2.XlsExtension()) AndAlso Not PathTextBox.Text.ToLower.EndsWith(Strings2.XlsxExtension()) Then
            SheetComboBox.Items.Clear()
            Exit Sub
        End If

        ' Repaints the form before the blocking sheet-name read, so the wait cursor shows over a
        ' current view.
        Me.ParentForm.Refresh()
        SheetPanel.Enabled = True
        Cursor.Current = Cursors.WaitCursor
        LoadSheetNames()
        Cursor.Current = Cursors.Default
        ' LoadSheetNames leaves the list empty when it fails, so the combo box stays disabled
        ' after a failed read.
        SheetComboBox.Enabled = SheetComboBox.Items.Count > 0
        If SheetComboBox.Enabled Then
            ' Setting SelectedIndex in code does not raise SelectionChangeCommitted, so picking
            ' the first sheet here does not read the data.
            SheetComboBox.SelectedIndex = 0
            ClearError(PathTextBox)
        End If
    End Sub
    ''' <summary>
    ''' Raised only by a user pick. Reads the data for the newly chosen sheet, unless a browse is in
    ''' progress, which loads the data itself.
    ''' </summary>
    Private Sub SheetComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles SheetComboBox.SelectionChangeCommitted

        SetChanged(True)
        ClearError(PathTextBox)
        If Not isBrowsing Then
            Try
                ClearButton.Enabled = True
                StatusLabel.Text = ""
                ColumnCheckList.Items.Clear()
                OptionsPanel.Enabled = False
                ' The crawler branch runs the load task directly and sets the buttons from
                ' dataLoaded as it stands once Start returns. Other sources go through LoadData,
                ' which also rebuilds the column list.
                If selectedSource = Strings2.CrawlerDataSource() Then
                    LoadTask.Start(Me, "", Nothing)
                    DetailsButton.Enabled = dataLoaded
                    ClearButton.Enabled = True
                    PreviewButton.Enabled = dataLoaded
                Else
                    LoadData()
                End If
            Catch ex As Exception
                ' Failures are only logged, so the page stays as the partial reset above left it.
                LoggerProvider.LogManager.GetInstance().WriteToLog(Strings2.LogModuleName(), Strings2.LogSheetSelection(), ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' isBrowsing stays True for the whole handler, including cancel and errors, because Finally
    ''' clears it. It keeps the sheet and remember-path handlers from reloading or resetting while
    ''' the browse sets controls.
    ''' </summary>
    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseButton.Click
        Try
            isBrowsing = True
            If selectedSource = Strings2.CrawlerDataSource() Then
                FileOpenDialog.Title = Strings2.CrawlerFileDialogTitle()
            Else
                FileOpenDialog.Title = Strings2.ExcelFileDialogTitle()
            End If

            ' The file dialog can change the process working directory, so both outcomes set it
            ' back to the startup folder.
            If FileOpenDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Environment.CurrentDirectory = ApplicationHost.AppDirectories.StartupFolder()
                Exit Sub
            Else
                SetChanged(True)
                Environment.CurrentDirectory = ApplicationHost.AppDirectories.StartupFolder()
                ClearError(PathTextBox)
                Me.Refresh()
                ' Setting Text raises TextChanged, which fills the sheet list and selects the
                ' first sheet. LoadData below then reads that sheet.
                PathTextBox.Text = FileOpenDialog.FileName
                If selectedSource <> Strings2.CrawlerDataSource() Then
                    ClearButton.Enabled = True
                    Manager.SourceType = Strings2.ExcelSource()
                    StatusLabel.Text = ""
                    ColumnCheckList.Items.Clear()
                    OptionsPanel.Enabled = False
                    ' The data is read only if the sheet-name read put no error on the path box.
                    If GetError(PathTextBox) = "" Then LoadData()
                    If (Manager.LoadOption = Strings2.ExistingItemsOption()) Or (Manager.IsLoadUpdate) Then
                        ' Unchecking raises RememberPathCheckBox_CheckedChanged, which empties
                        ' PathTextBox (ResetControls is skipped because isBrowsing is set). The
                        ' next lines put the chosen file name back in black text.
                        RememberPathCheckBox.Checked = False
                        PathTextBox.ForeColor = Color.Black
                        PathTextBox.Text = FileOpenDialog.FileName
                    End If
                Else
                    Manager.SourceType = Strings2.CrawlerDataSource()
                    ' The crawler source skips LoadData and the column list and runs the load task
                    ' directly, then enables the buttons from dataLoaded.
                    LoadTask.Start(Me, "", Nothing)
                    SetChanged(True)
                    DetailsButton.Enabled = dataLoaded
                    ClearButton.Enabled = True
                    PreviewButton.Enabled = dataLoaded
                End If
            End If
        Catch ex As Exception
            ' On any failure the file-dependent buttons are disabled, so DoesPageContainValidData
            ' rejects the page until a load succeeds.
            LoggerProvider.LogManager.GetInstance().WriteToLog(Strings2.LogModuleName(), Strings2.LogBrowseFile(), ex.Message)
            DetailsButton.Enabled = False
            ClearButton.Enabled = False
            PreviewButton.Enabled = False
            Me.Invoke(New ShowMessageDelegate(AddressOf Me.ShowError), PathTextBox, ex.Message)
        Finally
            isBrowsing = False
        End Try
    End Sub
    ''' <summary>
    ''' For the crawler source, the file is read again first, so the preview gets current data and
    ''' rowCount. Path and sheet name are set on Manager before the dialog reads them.
    ''' </summary>
    Private Sub PreviewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviewButton.Click
        If PathTextBox.Text <> "" AndAlso selectedSource = Strings2.CrawlerDataSource() Then Manager.ReadExcel(PathTextBox.Text.ToLower(), SheetComboBox.Text.ToString(), rowCount)
        Dim previewDialog As New Dialogs.ImportPreviewDialog(True)

        Manager.SetFilePath(PathTextBox.Text.ToLower())
        Manager.SetSheetName(SheetComboBox.Text.ToString())
        previewDialog.RowCount = rowCount
        previewDialog.ImportManager = Manager
        previewDialog.ShowDialog()
        ' The dialog is modal, so it is disposed as soon as ShowDialog returns.
        previewDialog.Dispose()
        previewDialog = Nothing
        Me.FindForm().Refresh()
    End Sub

    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        ResetControls()
        SetChanged(True)
    End Sub

    ''' <summary>
    ''' Returns the page to its no-file state. Clearing PathTextBox raises TextChanged, which
    ''' disables the sheet panel and returns early because the text is empty.
    ''' </summary>
    Private Sub ResetControls()
        PathTextBox.Text = ""
        ' If the box was checked, its handler runs and, when not browsing, calls ResetControls
        ' once more. That nested pass sets Checked to the value it already has, so no further
        ' event is raised.
        RememberPathCheckBox.Checked = False
        PreviewButton.Enabled = False
        DetailsButton.Enabled = False
        ClearButton.Enabled = False
        SheetComboBox.Items.Clear()
        ColumnCheckList.Items.Clear()
        ' This raises ColumnModeRadio_CheckedChanged, which disables the header options again.
        DefaultModeRadio.Checked = True
        SelectAllCheckBox.Checked = False
        OptionsPanel.Enabled = False
        StatusLabel.Text = ""
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the item's state changes, so e.NewValue is the state being applied.
    ''' CheckAllColumns sets suppressItemCheck so bulk changes skip this handler.
    ''' </summary>
    Private Sub ColumnCheckList_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ColumnCheckList.ItemCheck
        If suppressItemCheck Then Exit Sub

        SetChanged(True)
        ' Checking an item needs no mode change. Unchecking one means a partial choice, so the
        ' mode switches to ColumnsSelectedRadio unless ColumnsAllRadio is chosen.
        If e.NewValue = CheckState.Checked Then Exit Sub
        If Not ColumnsAllRadio.Checked Then
            ColumnsSelectedRadio.Checked = True
        End If
        ClearError(ColumnCheckList)
    End Sub

    ''' <summary>
    ''' Checks or unchecks every column in one pass. When it unchecks them and ColumnsAllRadio is
    ''' not chosen, the mode moves to ColumnsSelectedRadio, the same rule as a single uncheck.
    ''' </summary>
    Private Sub SelectAllCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SelectAllCheckBox.CheckedChanged
        SetChanged(True)
        CheckAllColumns(SelectAllCheckBox.Checked)
        If Not SelectAllCheckBox.Checked AndAlso Not ColumnsAllRadio.Checked Then
            ColumnsSelectedRadio.Checked = True
        End If

        ClearError(ColumnCheckList)
    End Sub

    ''' <summary>
    ''' Only the radio being selected checks every column. Deselecting it leaves the item checks as
    ''' they are.
    ''' </summary>
    Private Sub ColumnsCheckAllRadio_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ColumnsCheckAllRadio.CheckedChanged
        SetChanged(True)
        If ColumnsCheckAllRadio.Checked Then
            CheckAllColumns(True)
        End If

        ClearError(ColumnCheckList)
    End Sub

    ''' <summary>
    ''' Shared by three radios and raised for both the one turning off and the one turning on. The
    ''' result depends only on DefaultModeRadio, so running it twice per switch gives the same
    ''' state.
    ''' </summary>
    Private Sub ColumnModeRadio_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ColumnsSelectedRadio.CheckedChanged, ColumnsAllRadio.CheckedChanged, DefaultModeRadio.CheckedChanged
        SetChanged(True)
        ClearError(ColumnCheckList)
        HeaderOptionsPanel.Enabled = Not DefaultModeRadio.Checked
        HeaderHintLabel.Enabled = Not DefaultModeRadio.Checked
    End Sub

    ''' <summary>
    ''' Fills the controls from Manager's saved settings each time the wizard calls this override.
    ''' The CType throws if the wizard is not a SourceModels.ImportWizard.
    ''' </summary>
    Public Overrides Sub UpdateView()
        MyBase.UpdateView()

        ApplicationHost.GridPaintSuspender.SetTarget(Me.Handle)

        Manager = CType(GetWizard(), SourceModels.ImportWizard).GetImportManager()
        If selectedSource <> Strings2.CrawlerDataSource() Then
            ' For ExistingItemsOption, the branches are tried in order on ExcelPath, IsLoadUpdate,
            ' IsContinueImport and FilePathField. VB's And evaluates every operand. For example,
            ' an empty ExcelPath with IsLoadUpdate True and an empty FilePathField takes the
            ' second branch and shows the remembered default in gray.
            If Manager.LoadOption = Strings2.ExistingItemsOption() Then
                If String.IsNullOrEmpty(Manager.LoadSettings.ExcelPath) And Not (Manager.FilePathField = "") Then
                    ReplacePanel.Visible = True
                    ' Checked is set before Text in each branch because the checkbox handler can
                    ' rewrite PathTextBox. Setting Text afterwards keeps the value chosen here.
                    RememberPathCheckBox.Checked = False
                    PathTextBox.Text = Manager.LoadSettings.ExcelPath
                ElseIf String.IsNullOrEmpty(Manager.LoadSettings.ExcelPath) And Manager.IsLoadUpdate And String.IsNullOrEmpty(Manager.FilePathField) Then
                    ReplacePanel.Visible = True
                    PathTextBox.ForeColor = Color.Gray
                    BrowseButton.Focus()
                    RememberPathCheckBox.Checked = True
                    PathTextBox.Text = Manager.DefaultUpdateSettings.DefaultValue
                ElseIf Not (Manager.LoadSettings.ExcelPath = "") And Manager.IsLoadUpdate And Not (Manager.FilePathField = "") Then
                    ReplacePanel.Visible = True
                    ' The remember box is checked only when the saved path equals the stored
                    ' default. Any other path is a one-off choice.
                    If Manager.DefaultUpdateSettings.DefaultValue = Manager.LoadSettings.ExcelPath Then
                        RememberPathCheckBox.Checked = True
                    Else
                        RememberPathCheckBox.Checked = False
                    End If
                    PathTextBox.ForeColor = Color.Gray
                    PathTextBox.Text = Manager.LoadSettings.ExcelPath
                ElseIf Not (Manager.LoadSettings.ExcelPath = "") And Manager.IsContinueImport And Not (Manager.FilePathField = "") Then
                    If Manager.DefaultUpdateSettings.DefaultValue = Manager.LoadSettings.ExcelPath Then
                        RememberPathCheckBox.Checked = True
                        PathTextBox.ForeColor = Color.Gray
                    Else
                        RememberPathCheckBox.Checked = False
                        PathTextBox.ForeColor = Color.Black
                    End If
                    PathTextBox.Text = Manager.LoadSettings.ExcelPath
                Else
                    ReplacePanel.Visible = True
                    If Manager.DefaultUpdateSettings.DefaultValue = Manager.LoadSettings.ExcelPath Then
                        PathTextBox.ForeColor = Color.Gray
                        RememberPathCheckBox.Checked = True
                        PathTextBox.Text = Manager.DefaultUpdateSettings.DefaultValue
                    ElseIf String.IsNullOrEmpty(Manager.LoadSettings.ExcelPath) Then
                        PathTextBox.ForeColor = Color.Gray
                        RememberPathCheckBox.Checked = True
                        PathTextBox.Text = Manager.DefaultUpdateSettings.DefaultValue
                    Else
                        RememberPathCheckBox.Checked = False
                        PathTextBox.ForeColor = Color.Black
                        PathTextBox.Text = Manager.LoadSettings.ExcelPath
                    End If
                End If
            Else
                ReplacePanel.Visible = False
                PathTextBox.Text = Manager.LoadSettings.ExcelPath
            End If
            Manager.SourceType = Strings2.ExcelSource()
            ' Setting PathTextBox.Text above fills the sheet list through TextChanged when the
            ' extension matches. A saved sheet name is restored only if that list has items.
            If Manager.LoadSettings.SheetName <> "" Then
                If (Me.SheetComboBox.Items.Count > 0) Then
                    ' FindStringExact is a case-insensitive whole-name match. No match (-1)
                    ' leaves the first sheet selected.
                    If SheetComboBox.FindStringExact(Manager.LoadSettings.SheetName) >= 0 Then
                        SheetComboBox.Text = Manager.LoadSettings.SheetName
                    Else
                        SheetComboBox.SelectedIndex = 0
                    End If
                End If
            End If

            ' Index 0 stands for an empty setting. Update stores "" for index 0, so the two
            ' methods round-trip.
            If Manager.LoadSettings.ViewName = "" Then
                NumberFormatComboBox.SelectedIndex = 0
            Else
                NumberFormatComboBox.Text = Manager.LoadSettings.ViewName
            End If
            If Manager.LoadSettings.WSSName = "" Then
                DateFormatComboBox.SelectedIndex = 0
            Else
                DateFormatComboBox.Text = Manager.LoadSettings.WSSName
            End If

            ' The default column mode is not offered for ReplaceOption. With an empty path, that
            ' option forces ColumnsCheckAllRadio instead.
            DefaultModeRadio.Visible = Not (Manager.LoadOption = Strings2.ReplaceOption())

            DetailsButton.Visible = (Manager.LoadOption = Strings2.ExistingItemsOption()) And (Not (Manager.IsContinueImport)) And (selectedSource = Strings2.CrawlerDataSource())
            ' A non-empty path is read at once, so the column list and row count match the
            ' restored settings.
            If PathTextBox.Text = "" Then
                If Manager.LoadOption = Strings2.ReplaceOption() Then
                    ColumnsCheckAllRadio.Checked = True
                End If
            Else
                LoadData()
            End If
        Else
            ' The crawler source takes its path and sheet from DefaultUpdateSettings rather than
            ' LoadSettings, the same fields Update writes for that source.
            PathTextBox.Text = Manager.DefaultUpdateSettings.DefaultValue
            Manager.SourceType = Strings2.CrawlerDataSource()
            If Manager.DefaultUpdateSettings.SheetName <> "" Then
                If (Me.SheetComboBox.Items.Count > 0) Then
                    If SheetComboBox.FindStringExact(Manager.DefaultUpdateSettings.SheetName) >= 0 Then
                        SheetComboBox.Text = Manager.DefaultUpdateSettings.SheetName
                    Else
                        SheetComboBox.SelectedIndex = 0
                    End If
                End If
            End If
            ApplicationHost.GridPaintSuspender.SetTarget(IntPtr.Zero)

            If PathTextBox.Text <> "" Then
                ' The file is read only when a default path exists, and the buttons then follow
                ' dataLoaded.
                LoadTask.Start(Me, "", Nothing)
                DetailsButton.Enabled = dataLoaded
                ClearButton.Enabled = True
                PreviewButton.Enabled = dataLoaded
            End If

        End If
        ' Both branches end with the target cleared, matching the SetTarget(Me.Handle) at the
        ' start.
        ApplicationHost.GridPaintSuspender.SetTarget(IntPtr.Zero)

    End Sub

    ''' <summary>
    ''' Fills the credential controls from Manager.Propertydisp. For a site already stored in
    ''' ProfileStore, the password box shows SavedPasswordMask with SavedPasswordTag instead of a
    ''' real password. An unknown site puts its URL in the box and focuses the password.
    ''' </summary>
    Private Sub LoadCredentialSettings()
        If Manager.Propertydisp.UseCurrentUserCredential Then
            CurrentUserRadio.Checked = True
            CustomCredentialsRadio.Checked = False
        Else
            CustomCredentialsRadio.Checked = True
            CurrentUserRadio.Checked = False
            If ApplicationHost.ProfileStore.Contains(Manager.Propertydisp.SPUrlSelected) Then
                SelectComboItem(ServerComboBox, Manager.Propertydisp.SPUrlSelected)
                PasswordTextBox.Text = Strings2.SavedPasswordMask()
                PasswordTextBox.Tag = Strings2.SavedPasswordTag()
            Else
                ServerComboBox.Text = Manager.Propertydisp.SPUrlSelected
                PasswordTextBox.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The base check runs first. An empty path passes only for NoFileOption, or for
    ''' ExistingItemsOption when the source is not the crawler. Otherwise the error message depends
    ''' on the source.
    ''' </summary>
    Public Overrides Function DoesPageContainValidData() As Boolean

        If Not MyBase.DoesPageContainValidData Then Return False

        If (Trim(PathTextBox.Text) = "") Then
            If (Manager.LoadOption = Strings2.NoFileOption()) Or (SourceKind = Strings2.ExistingItemsOption() And Not (selectedSource = Strings2.CrawlerDataSource())) Then
                Return True
            ElseIf selectedSource <> Strings2.CrawlerDataSource() Then
                ShowError(PathTextBox, Strings2.SelectExcelFileMessage())
                Return False
            Else
                ShowError(PathTextBox, Strings2.SelectCrawlerFileMessage())
                Return False
            End If
        Else
            ' ClearButton and PreviewButton act as state flags. PreviewButton is enabled only
            ' after a load has set dataLoaded, so typed text with no successful read fails here.
            If Not ClearButton.Enabled Then
                If selectedSource <> Strings2.CrawlerDataSource() Then
                    ShowError(PathTextBox, Strings2.SelectExcelFileMessage())
                    Return False
                Else
                    ShowError(PathTextBox, Strings2.SelectCrawlerFileMessage())
                    Return False
                End If
            End If
            If Not PreviewButton.Enabled Then
                If selectedSource <> Strings2.CrawlerDataSource() Then
                    ShowError(PathTextBox, Strings2.SelectExcelFileMessage())
                    Return False
                Else
                    ShowError(PathTextBox, Strings2.SelectCrawlerFileMessage())
                    Return False
                End If
            End If
        End If
        If selectedSource <> Strings2.CrawlerDataSource() Then
            ' With ColumnsSelectedRadio at least one column must be checked. With ColumnsAllRadio,
            ' having every column checked is rejected: 5 of 5 fails and 4 of 5 passes. An empty
            ' list counts as 0 of 0 and also fails.
            If ColumnsSelectedRadio.Checked And ColumnCheckList.CheckedItems.Count = 0 Then
                ShowError(ColumnCheckList, Strings2.NoColumnsSelectedMessage())
                Return False
            End If

            If ColumnsAllRadio.Checked And (ColumnCheckList.CheckedItems.Count = ColumnCheckList.Items.Count) Then
                ShowError(ColumnCheckList, Strings2.AllColumnsSelectedMessage())
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the control values back to Manager. The non-crawler source uses LoadSettings, and the
    ''' crawler source uses DefaultUpdateSettings. SetDirty then flags the page to the wizard on
    ''' both paths.
    ''' </summary>
    Public Overrides Sub Update()
        MyBase.Update()
        If selectedSource <> Strings2.CrawlerDataSource() Then
            Manager.LoadSettings.ExcelPath = PathTextBox.Text
            ' SheetPanel is enabled only after a path with a matching extension, so other paths
            ' store an empty sheet name.
            If (SheetPanel.Enabled) Then
                Manager.LoadSettings.SheetName = SheetComboBox.Text
            Else
                Manager.LoadSettings.SheetName = ""
            End If

            If NumberFormatComboBox.SelectedIndex = 0 Then
                Manager.LoadSettings.ViewName = ""
            Else
                Manager.LoadSettings.ViewName = NumberFormatComboBox.Text
            End If
            If DateFormatComboBox.SelectedIndex = 0 Then
                Manager.LoadSettings.WSSName = ""
            Else
                Manager.LoadSettings.WSSName = DateFormatComboBox.Text
            End If
        Else
            If selectedSource = Strings2.CrawlerDataSource() Then
                Manager.DefaultUpdateSettings.DefaultValue = PathTextBox.Text
                If (SheetPanel.Enabled) Then
                    Manager.DefaultUpdateSettings.SheetName = SheetComboBox.Text
                Else
                    Manager.DefaultUpdateSettings.SheetName = ""
                End If
            End If
        End If
        GetWizard().SetDirty(Me)

    End Sub

    ''' <summary>
    ''' Saves the credential choice to Manager.Propertydisp. With the current user chosen, the URL
    ''' is cleared. With custom credentials, the trimmed URL is stored and its password is added to
    ''' or updated in ProfileStore.
    ''' </summary>
    Private Sub SaveCredentialSettings()

        Dim siteUrl As String
        Dim password As String

        siteUrl = Trim(ServerComboBox.Text)
        password = Trim(PasswordTextBox.Text)

        If CurrentUserRadio.Checked Then
            Manager.Propertydisp.UseCurrentUserCredential = True
            Manager.Propertydisp.SPUrlSelected = String.Empty
            Manager.Propertydisp.MultiSiteSelected = False
        Else
            Manager.Propertydisp.UseCurrentUserCredential = False
            Manager.Propertydisp.SPUrlSelected = siteUrl
            Manager.Propertydisp.MultiSiteSelected = True
            If ApplicationHost.ProfileStore.Contains(siteUrl) Then
                ' If the box still holds the mask, in any letter case, the user did not type a new
                ' password, so the stored one is kept instead of being overwritten by the mask
                ' text.
                If Not password.Equals(Strings2.SavedPasswordMask(), StringComparison.InvariantCultureIgnoreCase) Then
                    ApplicationHost.ProfileStore.UpdatePassword(siteUrl, password)
                End If
            Else
                ApplicationHost.ProfileStore.Add(siteUrl, password)
            End If
            ' The server list is reloaded so a newly added site appears in the combo box.
            LoadServerList()
        End If

    End Sub

    ''' <summary>
    ''' The list is emptied before the read, so a throw leaves no stale names. TextChanged relies on
    ''' that empty list to disable the combo box.
    ''' </summary>
    Private Sub LoadSheetNames()
        SheetComboBox.Items.Clear()
        Try
            SheetComboBox.Items.AddRange(ApplicationHost.SheetNameLoader.GetSheetNames(PathTextBox.Text).ToArray())
        Catch ex As Exception
            ShowError(PathTextBox, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' suppressItemCheck is set for the loop so ColumnCheckList_ItemCheck does not mark the page
    ''' changed or switch radios once per item.
    ''' </summary>
    Private Sub CheckAllColumns(ByVal value As Boolean)
        suppressItemCheck = True
        Dim index As Integer
        For index = 0 To ColumnCheckList.Items.Count - 1
            ColumnCheckList.SetItemChecked(index, value)
        Next
        suppressItemCheck = False
    End Sub

    ''' <summary>
    ''' Reads the current path and sheet through the load task, then rebuilds the column list from
    ''' Manager.Table. The buttons and options panel follow the result, and ClearButton is enabled
    ''' even after a failed read.
    ''' </summary>
    Private Sub LoadData()
        Dim loaded As Boolean = False
        Me.Cursor = Cursors.WaitCursor
        ApplicationHost.GridPaintSuspender.SetTarget(IntPtr.Zero)
        Me.Refresh()
        LoadTask.Start(Me, "", Nothing)
        ' dataLoaded is copied once after Start returns, so every control below reflects the same
        ' result.
        loaded = dataLoaded
        Me.Refresh()
        ApplicationHost.GridPaintSuspender.SetTarget(Me.Handle)
        PreviewButton.Enabled = loaded
        DetailsButton.Enabled = loaded
        ClearButton.Enabled = True
        ColumnCheckList.Items.Clear()
        OptionsPanel.Enabled = loaded

        If loaded Then
            ' The status combines the count with a suffix; for example, a rowCount of 42 shows
            ' "42" followed by RowsFoundSuffix.
            StatusLabel.Text = CStr(rowCount) & Strings2.RowsFoundSuffix()
            ColumnCheckList.Items.Clear()
            For Each column As DataColumn In Manager.Table.Columns
                ' Each column is added already checked, so a fresh load starts with every column
                ' selected.
                ColumnCheckList.Items.Add(column.ColumnName, True)
            Next
            ' In default mode the all-columns radio is chosen so the mode matches the fully
            ' checked list.
            If DefaultModeRadio.Checked Then
                ColumnsCheckAllRadio.Checked = True
            End If
        Else
            StatusLabel.Text = ""
        End If
        Me.Cursor = Cursors.Default
        ApplicationHost.GridPaintSuspender.SetTarget(IntPtr.Zero)
        Me.Refresh()
    End Sub

    Private Sub ColumnCheckList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ColumnCheckList.SelectedIndexChanged
        ClearError(ColumnCheckList)
    End Sub

    ''' <summary>
    ''' dataLoaded is reset before the read, so any path that fails leaves it False. rowCount is
    ''' handed to ReadExcel and later shown by LoadData and the preview as the row count.
    ''' </summary>
    Private Sub LoadTask_DoWork(ByVal sender As System.Object, ByVal e As WizardViews.ProgressEventArgs) Handles LoadTask.DoWork
        dataLoaded = False
        Try
            LoadTask.SetMessage(Strings2.ReadingFileMessage())
            LoadTask.SetBusy(True)
            dataLoaded = Manager.ReadExcel(PathTextBox.Text.ToLower(), SheetComboBox.Text.ToString(), rowCount)
        Catch ex As Exception
            dataLoaded = False
            ' Invoke runs ShowError on the thread that owns the page, whichever thread DoWork runs
            ' on.
            Me.Invoke(New ShowMessageDelegate(AddressOf Me.ShowError), PathTextBox, ex.Message)
        Finally
            ' Busy is cleared in Finally, so a failed read does not leave the task marked busy.
            LoadTask.SetBusy(False)
        End Try
    End Sub

    Private Sub FormatComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumberFormatComboBox.SelectionChangeCommitted, DateFormatComboBox.SelectionChangeCommitted
        SetChanged(True)

    End Sub

    Private Sub DetailsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailsButton.Click
        Dim detailsDialog As New Dialogs.DetailsDialog(Manager)
        detailsDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' InitializeComponent must run before any control is touched. showOptions shows the options
    ''' and replace panels and hides the details button. selectedSource starts as the crawler
    ''' source.
    ''' </summary>
    Public Sub New(ByVal showOptions As Boolean, ByVal filterName As String)

        ' This call is required by the designer.
        InitializeComponent()
        SetPageDescription(Strings2.ImportSourceDescription())
        Me.Name = Strings2.ImportSourcePageName()
        SetPageTitle(Strings2.ImportSourceTitle())
        ' Add any initialization after the InitializeComponent() call.
        OptionsPanel.Visible = showOptions
        PreviewUrlPanel.Visible = False
        ReplacePanel.Visible = showOptions
        DetailsButton.Visible = Not showOptions
        selectedSource = Strings2.CrawlerDataSource()
    End Sub

    ''' <summary>
    ''' Checking restores the path stashed by the last uncheck and reads it, but only if one was
    ''' stashed. Unchecking stashes Manager's stored default before clearing the path, so checking
    ''' again brings that default back.
    ''' </summary>
    Private Sub RememberPathCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RememberPathCheckBox.CheckedChanged
        If RememberPathCheckBox.Checked Then
            If savedDefaultPath <> "" Then
                PathTextBox.ForeColor = Color.Gray
                PathTextBox.Text = savedDefaultPath
                LoadData()
            End If
        Else
            savedDefaultPath = Manager.DefaultUpdateSettings.DefaultValue
            PathTextBox.Text = ""
            ' During a browse the reset is skipped, so BrowseButton_Click keeps the state it is
            ' building.
            If Not (isBrowsing) Then ResetControls()
        End If
        SetChanged(True)
    End Sub
    Private Sub MenuButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuButton.Click
        ' The menu opens directly below the button because the point is relative to the button and
        ' sits at its height.
        ActionContextMenu.Show(MenuButton, New Point(0, MenuButton.Height))

    End Sub

    ''' <summary>
    ''' Copies an embedded sample text file into a new folder under the temp folder, named by the
    ''' current time in SampleFolderDateFormat, and opens it with its associated program.
    ''' GetManifestResourceStream returns Nothing for an unknown name, and then nothing is written.
    ''' </summary>
    Private Sub SampleTextMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SampleTextMenuItem.Click

        Dim resourceStream As Stream = Nothing
        Dim fileStream As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Dim content As String = Nothing
        Dim folderPath As String = Nothing
        Dim dateFormat As String = Strings2.SampleFolderDateFormat()
        Dim writer As StreamWriter = Nothing
        Try

            folderPath = Path.Combine(ApplicationHost.AppDirectories.TempFolder(), Date.Now.ToString(dateFormat))
            If selectedSource = Strings2.CrawlerDataSource() Then
                resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Strings2.CrawlerSampleTextResource())
            ElseIf selectedSource = Strings2.ExcelSource() And SourceKind <> Strings2.ReplaceOption() And SourceKind <> Strings2.ReplaceVersionOption() Then
                resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Strings2.ExcelSampleTextResource())
            ElseIf SourceKind = Strings2.ReplaceOption() Or SourceKind = Strings2.ReplaceVersionOption() Then
                resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Strings2.ReplaceSampleTextResource())
            End If
            If Not resourceStream Is Nothing Then
                If Not Directory.Exists(folderPath) Then
                    Directory.CreateDirectory(folderPath)
                End If
                If selectedSource = Strings2.CrawlerDataSource() Then
                    ' Paths are joined with &, so the file name strings must begin with a
                    ' directory separator. Create truncates an existing file, so it holds
                    ' only the new content.
                    fileStream = New FileStream(folderPath & Strings2.CrawlerSampleTextFile(), FileMode.Create, FileAccess.ReadWrite)
                    reader = New StreamReader(resourceStream)
                    content = reader.ReadToEnd()
                    writer = New StreamWriter(fileStream)
                    writer.Write(content)
                    ' The flush pushes the text to disk before Process.Start opens the file.
                    If Not writer Is Nothing Then writer.Flush()
                    System.Diagnostics.Process.Start(folderPath & Strings2.CrawlerSampleTextFile())
                ElseIf selectedSource = Strings2.ExcelSource() Then
                    fileStream = New FileStream(folderPath & Strings2.ExcelSampleTextFile(), FileMode.Create, FileAccess.ReadWrite)
                    reader = New StreamReader(resourceStream)
                    content = reader.ReadToEnd()
                    writer = New StreamWriter(fileStream)
                    writer.Write(content)
                    If Not writer Is Nothing Then writer.Flush()
                    System.Diagnostics.Process.Start(folderPath & Strings2.ExcelSampleTextFile())
                End If
            End If
        Catch ex As Exception
            ' Any error is only logged, so the menu item fails silently for the user.
            LoggerProvider.LogManager.GetInstance().WriteToLog(Strings2.LogSampleModule(), Strings2.LogOpenSample(), ex)
        Finally
            If Not resourceStream Is Nothing Then
                resourceStream.Close()
                resourceStream.Dispose()
                resourceStream = Nothing
            End If
            ' Closing the writer also closes the FileStream under it.
            If Not writer Is Nothing Then writer.Flush() : writer.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as the text sample, but copies a workbook resource byte for byte, since binary
    ''' content cannot go through a text reader.
    ''' </summary>
    Private Sub SampleBinaryMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SampleBinaryMenuItem.Click
        Dim resourceStream As Stream = Nothing
        Dim fileStream As FileStream = Nothing
        Dim reader As BinaryReader = Nothing
        Dim content As String = Nothing
        Dim folderPath As String = Nothing
        Dim dateFormat As String = Strings2.SampleFolderDateFormat()
        Dim writer As BinaryWriter = Nothing
        Try

            folderPath = Path.Combine(ApplicationHost.AppDirectories.TempFolder(), Date.Now.ToString(dateFormat))
            If selectedSource = Strings2.CrawlerDataSource() Then
                resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Strings2.CrawlerSampleWorkbookResource())
            ElseIf selectedSource = Strings2.ExcelSource() And SourceKind <> Strings2.ReplaceOption() And SourceKind <> Strings2.ReplaceVersionOption() Then
                resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Strings2.ExcelSampleWorkbookResource())
            ElseIf SourceKind = Strings2.ReplaceOption() Or SourceKind = Strings2.ReplaceVersionOption() Then
                resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Strings2.ReplaceSampleWorkbookResource())
            End If
            If Not resourceStream Is Nothing Then
                If Not Directory.Exists(folderPath) Then
                    Directory.CreateDirectory(folderPath)
                End If
                If selectedSource = Strings2.CrawlerDataSource() Then
                    fileStream = New FileStream(folderPath & Strings2.CrawlerSampleWorkbookFile(), FileMode.Create, FileAccess.ReadWrite)
                    writer = New BinaryWriter(fileStream)
                    If writer IsNot Nothing Then
                        ' VB gives the upper bound, so this buffer holds 4097 bytes. The loop
                        ' copies until Read returns 0 at the end of the resource.
                        Dim buffer As Byte() = New Byte(4096) {}
                        Dim bytesRead As Integer = resourceStream.Read(buffer, 0, buffer.Length)
                        While bytesRead > 0
                            writer.Write(buffer, 0, bytesRead)
                            Array.Clear(buffer, 0, buffer.Length)
                            bytesRead = resourceStream.Read(buffer, 0, buffer.Length)
                        End While

                    End If
                    If Not writer Is Nothing Then writer.Flush()
                    System.Diagnostics.Process.Start(folderPath & Strings2.CrawlerSampleWorkbookFile())
                ElseIf selectedSource = Strings2.ExcelSource() Then
                    fileStream = New FileStream(folderPath & Strings2.ExcelSampleWorkbookFile(), FileMode.Create, FileAccess.ReadWrite)
                    writer = New BinaryWriter(fileStream)
                    If writer IsNot Nothing Then
                        Dim buffer As Byte() = New Byte(4096) {}
                        Dim bytesRead As Integer = resourceStream.Read(buffer, 0, buffer.Length)
                        While bytesRead > 0
                            writer.Write(buffer, 0, bytesRead)
                            Array.Clear(buffer, 0, buffer.Length)
                            bytesRead = resourceStream.Read(buffer, 0, buffer.Length)
                        End While

                    End If
                    If Not writer Is Nothing Then writer.Flush()
                    System.Diagnostics.Process.Start(folderPath & Strings2.ExcelSampleWorkbookFile())
                End If
            End If
        Catch ex As Exception
            ' Errors are logged with the exception object, as in the text sample.
            LoggerProvider.LogManager.GetInstance().WriteToLog(Strings2.LogSampleModule(), Strings2.LogOpenSample(), ex)
        Finally
            If Not resourceStream Is Nothing Then
                resourceStream.Close()
                resourceStream.Dispose()
                resourceStream = Nothing
            End If
            If Not writer Is Nothing Then writer.Flush() : writer.Close()

        End Try

    End Sub
    ''' <summary>
    ''' InputBox returns an empty string on cancel, so cancel and names already in the list are both
    ''' ignored. Setting SelectedIndex in code raises no SelectionChangeCommitted, so LoadData is
    ''' called explicitly.
    ''' </summary>
    Private Sub AddSheetButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddSheetButton.Click
        Dim sheetName As String = String.Empty
        sheetName = InputBox(Strings2.AddSheetPrompt(), Strings2.AddSheetTitle())
        If Not String.IsNullOrEmpty(sheetName) And Not SheetComboBox.Items.Contains(sheetName) Then
            Dim index As Integer = SheetComboBox.Items.Add(sheetName)
            SheetComboBox.SelectedIndex = index
            LoadData()
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the server list from ProfileStore, so sites added or removed elsewhere show up.
    ''' </summary>
    Private Sub LoadServerList()

        ServerComboBox.Items.Clear()
        ServerComboBox.Items.AddRange(ApplicationHost.ProfileStore.GetSiteUrls())
    End Sub

    ''' <summary>
    ''' FindStringExact returns -1 when nothing matches, so with items present an unknown site
    ''' clears the selection instead of keeping the old one.
    ''' </summary>
    Private Sub SelectComboItem(ByVal comboBox As System.Windows.Forms.ComboBox, ByVal SPSite As String)
        Try
            Dim index As Integer = comboBox.FindStringExact(SPSite)
            If comboBox.Items.Count > 0 Then
                comboBox.SelectedIndex = index
            End If
        Catch ex As Exception
            LoggerProvider.LogManager.GetInstance().WriteToLog(Strings2.LogModuleName(), Strings2.LogSelectSite(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Raised for both radios on each switch. Only custom credentials enable the site panel and
    ''' show the help icon with its tooltip.
    ''' </summary>
    Private Sub CredentialRadio_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CurrentUserRadio.CheckedChanged, CustomCredentialsRadio.CheckedChanged
        SetChanged(True)
        Dim useCustom As Boolean = (CustomCredentialsRadio.Checked = True)
        If useCustom Then
            SiteCredentialsPanel.Enabled = True
            HelpLinkPictureBox.Visible = True
            HelpToolTip.SetToolTip(HelpLinkPictureBox, Strings2.ViewSampleToolTip())
        Else
            SiteCredentialsPanel.Enabled = False
            HelpLinkPictureBox.Visible = False
        End If
    End Sub

    Private Sub ManageProfilesButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ManageProfilesButton.Click
        Dim profilesDialog As New Dialogs.ManageProfilesDialog()
        profilesDialog.ShowDialog(Me)
        profilesDialog.Dispose()
        LoadServerList()
        SetChanged(True)
    End Sub

    Private Sub HelpLinkPictureBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLinkPictureBox.Click
        ' The help file path is joined between HelpViewerArguments and HelpTopicAnchor to form a
        ' single argument string.
        Process.Start(Strings2.HelpViewerProgram(), Strings2.HelpViewerArguments() & ApplicationHost.AppDirectories.HelpFilePath() & Strings2.HelpTopicAnchor())
    End Sub

    ''' <summary>
    ''' Typing in the server box drops any password or mask, so a stored password is never shown
    ''' next to a different site.
    ''' </summary>
    Private Sub ServerComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ServerComboBox.KeyPress
        PasswordTextBox.Text = ""
    End Sub

    ''' <summary>
    ''' A pick from the list is taken to be a stored site, so the mask and tag stand in for its
    ''' saved password. SaveCredentialSettings then keeps that password.
    ''' </summary>
    Private Sub ServerComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerComboBox.SelectedIndexChanged
        SetChanged(True)
        ClearError(ServerComboBox)
        SelectComboItem(ServerComboBox, ServerComboBox.Text)
        PasswordTextBox.Text = Strings2.SavedPasswordMask()
        PasswordTextBox.Tag = Strings2.SavedPasswordTag()
    End Sub

    ''' <summary>
    ''' Clears the password after a user commit, so the site just chosen does not keep a password
    ''' typed for another site.
    ''' </summary>
    Private Sub ServerComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerComboBox.SelectionChangeCommitted
        PasswordTextBox.Text = ""
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        SetChanged(True)
    End Sub

    Private Sub HeaderRadio_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles NoHeaderRadio.CheckedChanged, CustomHeaderRadio.CheckedChanged, FirstRowHeaderRadio.CheckedChanged
        SetChanged(True)
    End Sub

    Private Sub SpareButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpareButton.Click
    End Sub


    ''' <summary>
    ''' Matches ShowError's parameters so Me.Invoke can call it.
    ''' </summary>
    Private Delegate Sub ShowMessageDelegate(ByVal target As Control, ByVal message As String)

    ''' <summary>
    ''' True only while CheckAllColumns runs, and makes ColumnCheckList_ItemCheck return at once.
    ''' </summary>
    Private suppressItemCheck As Boolean = False
    Private sheetNames As New List(Of String)
    ''' <summary>
    ''' True for the length of BrowseButton_Click.
    ''' </summary>
    Private isBrowsing As Boolean = False
    ''' <summary>
    ''' WithEvents lets LoadTask_DoWork attach with Handles.
    ''' </summary>
    Private WithEvents LoadTask As New WizardViews.BackgroundTask(False, Pelvera.Windows.Application.UI.ProcessStartThreadUsage.WithWaitDialog)
    ''' <summary>
    ''' Written by LoadTask_DoWork and read by callers after LoadTask.Start returns.
    ''' </summary>
    Private dataLoaded As Boolean = False
    ''' <summary>
    ''' Row count of the last read, given to ReadExcel and shown in the status and preview.
    ''' </summary>
    Private rowCount As Long = 0

    ''' <summary>
    ''' Set by the constructor and compared with CrawlerDataSource and ExcelSource throughout.
    ''' </summary>
    Private selectedSource As String
    ''' <summary>
    ''' Nothing until UpdateView takes it from the wizard.
    ''' </summary>
    Private Manager As SourceModels.ImportManager
    ''' <summary>
    ''' Holds Manager's stored default from the last uncheck of RememberPathCheckBox, so checking
    ''' the box again can restore it.
    ''' </summary>
    Private savedDefaultPath As String
    Private sourceKindValue As String
End Class
End Namespace
