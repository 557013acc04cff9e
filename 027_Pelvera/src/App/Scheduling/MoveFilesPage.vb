' Shows a task's items in a grid where the user picks which to include, and sets whether, where
' and how files are moved. UpdateView copies the move settings into the controls, fixes the two
' reimport file names and starts the load process. The processStatusUpdater's ProcessStart handler
' then picks by process name whether to fill the grid, save changed include flags or clear the
' grid. Grid rows and columns are changed through Invoke because the updater runs work on a worker
' thread. mInclude and SelectAllInitialCheck are shared by the checkbox handlers and the save
' step, and Update writes the move controls back into the document library settings.
Imports System.Xml
Imports System.Drawing.Drawing2D
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports TaskWizard
Imports ActivityDialogs
Imports __n4370ac6811d367845a9fd8b9
Imports __nd696e69bc17857f94b8e2375

Namespace App.Scheduling
Friend Class MoveFilesPage
    Inherits SharedControls.WizardPageBase

#Region " Move Section - Move Properties and Methods "

    ''' <summary>
    ''' Folder under which UpdateView builds the Modify_Items.xml and Modify_Activity.xml file names
    ''' for the task settings.
    ''' </summary>
    Dim ReimportPath As String = String.Empty
    ''' <summary>
    ''' Read from the task settings once in the constructor and passed unchanged to every item
    ''' details dialog.
    ''' </summary>
    Dim ContentsNote As String = String.Empty
    ''' <summary>
    ''' Mirrors the MoveYes radio button; true for any move option other than DontMove.
    ''' </summary>
    Dim HasMove As Boolean = False
    Dim HasWaitForAllDependent As Boolean = False
    Dim TargetLocation As String = String.Empty
    ''' <summary>
    ''' Built once by CombineIcons and placed in the view column of each row whose Completed or
    ''' Errors value is not the resource zero value.
    ''' </summary>
    Dim regIcon As Icon = Nothing
    ''' <summary>
    ''' Keyed by the grid's Index cell. Holds the include value a row had before its first change,
    ''' and is only added to, never overwritten, so SaveSelectedItems can compare that first value
    ''' with the row's current one.
    ''' </summary>
    Dim mInclude As New Dictionary(Of Integer, Boolean)
    ''' <summary>
    ''' Used until UpdateView reads the stored option. Maps to the combo box as index = option - 1.
    ''' </summary>
    Dim MoveOption As MoveSettings.MoveOptions = MoveSettings.MoveOptions.Create_New_Folder
    Dim mTaskSettings As TaskSettings2
    ''' <summary>
    ''' Set up in the constructor to skip comments, processing instructions and whitespace, and
    ''' released in Update.
    ''' </summary>
    Dim MYXRSettings As XmlReaderSettings

#End Region

#Region " Initialization & Validation "
    ''' <summary>
    ''' Initializes a new instance of the <see cref="MoveFilesPage"/> class.
    ''' </summary>
    ''' <param name="ClientDeploymentTaskSettings"></param>
    Friend Sub New(ByVal ClientDeploymentTaskSettings As TaskSettings2)
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        mTaskSettings = ClientDeploymentTaskSettings

        ' Kept only to hand on to ItemDetailsDialog when a row's view icon is clicked.
        ContentsNote = CType(mTaskSettings, ITaskSettings).GetAppUserName()
        ' The icon is built once here rather than per row, so every row with details shares the
        ' same Icon instance.
        regIcon = CombineIcons()

        MYXRSettings = New XmlReaderSettings
        MYXRSettings.IgnoreComments = True
        MYXRSettings.IgnoreProcessingInstructions = True
        MYXRSettings.IgnoreWhitespace = True

    End Sub

    ''' <summary>
    ''' Refreshes the page each time it is shown. It re-reads the task settings, sets the reimport
    ''' file names and column layout, starts the asynchronous item load, and copies the stored move
    ''' settings into the controls.
    ''' </summary>
    Public Overrides Sub UpdateView()
        MyBase.UpdateView()
        Try
            ' Passing IntPtr.Zero matches the unlock call in LoadListItemsInGridView's Finally, so
            ' the grid is not left locked from an earlier load.
            GridHelper.LockWindowUpdate(IntPtr.Zero)
            Me.Refresh()
            ' Replaces the settings object given to the constructor with the one held by the UI
            ' builder, so all later reads and writes on this page go to that object.
            mTaskSettings = CType(GetUIBuilder(), ClientDeploymentTaskSettings).Tasksettings
            ' A reimport always uses the fixed Defaults\ReImport folder under the application
            ' path. Otherwise the task file's own folder is used. Both file names below share
            ' whichever folder is chosen.
            If mTaskSettings.IsReImport() Then
                ReimportPath = String.Concat(GetUIBuilder().GetApplicationEnvironment().ApplicationPath, "\Defaults\ReImport")
            Else
                ReimportPath = CType(mTaskSettings, ITaskSettings).GetTaskFilePath()
            End If

            mTaskSettings.ReimportItemsFileName = String.Concat(ReimportPath, "\Modify_Items.xml")
            mTaskSettings.ReimportActivityFileName = String.Concat(ReimportPath, "\Modify_Activity.xml")

            ItemsDataGridView.Columns.Item("SNo").Width = 45
            ItemsDataGridView.Columns.Item("DoesInclude").Width = 40
            ItemsDataGridView.Columns.Item("ViewIcon").Width = 70
            ItemsDataGridView.Columns.Item("Source").Width = 160

            ItemsDataGridView.Columns.Item("DoesInclude").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ItemsDataGridView.Columns.Item("ViewIcon").DefaultCellStyle.NullValue = Nothing
            ItemsDataGridView.Columns.Item("ViewIcon").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            ItemsDataGridView.Columns.Item("Total").Width = 70
            ItemsDataGridView.Columns.Item("Completed").Width = 65
            ItemsDataGridView.Columns.Item("Errors").Width = 65
            ItemsDataGridView.Columns.Item("Unprocessed").Width = 65
            ItemsDataGridView.Columns.Item("TotalSize").Width = 70

            ' Column 2 is DoesInclude in the cell order used by LoadListItemsInGridView, and row
            ' -1 asks for its header cell. The SelectAll checkbox is placed 5 pixels right and 8
            ' pixels down inside that header.
            Dim DoesIncludeRect As Rectangle = ItemsDataGridView.GetCellDisplayRectangle(2, -1, False)

            SelectAll.Location = New System.Drawing.Point(DoesIncludeRect.Location.X + 5, DoesIncludeRect.Location.Y + 8)
            ' Adding the checkbox as a child of the grid makes it draw over the header and move
            ' with the grid.
            ItemsDataGridView.Controls.Add(SelectAll)

            ' Raises ProcessStart with the load process name, which routes to
            ' LoadListItemsInGridView.
            processStatusUpdater.StartProcess(Me, ResourceStrings.LoadFilesProcess(), Nothing)

            ' SelectAllInitialCheck is set to True when a loaded row is excluded, so SelectAll
            ' starts unchecked in that case. Setting Checked here fires SelectAll_CheckedChanged.
            SelectAll.Checked = Not SelectAllInitialCheck


            HasMove = mTaskSettings.DocumentLibrarySettings().GetMoveOptions() <> MoveSettings.MoveOptions.DontMove
            HasWaitForAllDependent = mTaskSettings.DocumentLibrarySettings().GetWaitForAllDependent()
            TargetLocation = mTaskSettings.DocumentLibrarySettings().GetTargetLocation()
            MoveOption = mTaskSettings.DocumentLibrarySettings().GetMoveOptions()
            If HasMove Then
                MoveYes.Checked = True
                ' Option values start one above the combo indexes, so option value 1 selects index
                ' 0. Update reverses this with + 1.
                cboFileOption.SelectedIndex = MoveOption - 1
            Else
                MoveNo.Checked = True
                ' With no move, the combo falls back to its first entry, because the DontMove
                ' option has no entry of its own.
                cboFileOption.SelectedIndex = 0
            End If
            txtTargetLocation.Text = TargetLocation
            DeleteTheFileAlreadyExistsCheckbox.Checked = HasWaitForAllDependent
            AllowToSort(True)

        Catch Ex As Exception
            ' Any failure is logged and the page stays shown with whatever was set before the
            ' error.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MoveFilesPage", ResourceStrings.ViewLoadError(), Ex.Message)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Writes the move controls back into the document library settings when the page is left.
    ''' </summary>
    Public Overrides Sub Update()
        MyBase.Update()
        HasMove = MoveYes.Checked
        If HasMove Then
            ' Reverses the mapping in UpdateView. For example, combo index 2 is stored as option
            ' value 3.
            MoveOption = cboFileOption.SelectedIndex + 1
            TargetLocation = txtTargetLocation.Text
            HasWaitForAllDependent = DeleteTheFileAlreadyExistsCheckbox.Checked
        Else
            ' When moving is off, the combo, text box and checkbox are ignored. The target becomes
            ' the default move folder and the wait flag is forced to True.
            MoveOption = MoveSettings.MoveOptions.DontMove
            TargetLocation = AppPaths.GetDefaultMoveFolder()
            HasWaitForAllDependent = True
        End If

        ' Always stores all three values, including in the no-move case, so the settings never
        ' keep an old target or flag.
        mTaskSettings.DocumentLibrarySettings().SetMoveOptions(MoveOption)
        mTaskSettings.DocumentLibrarySettings().SetTargetLocation(TargetLocation)
        mTaskSettings.DocumentLibrarySettings().SetWaitForAllDependent(HasWaitForAllDependent)
        If MYXRSettings IsNot Nothing Then
            MYXRSettings = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fails with a message when the items table is empty or when no grid row is included.
    ''' Otherwise it starts the validate process, which saves changed include flags through
    ''' SaveSelectedItems, and returns True.
    ''' </summary>
    Public Overrides Function DoesPageContainValidData() As Boolean
        If mTaskSettings.ProduceListItems().ItemsTable().Rows.Count = 0 Then
            MessageBox.Show(ResourceStrings.NoItemsToProcess(), ResourceStrings.MessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        Else
            If (DoesAnySourceSelected() = True) Then
                processStatusUpdater.StartProcess(Me, ResourceStrings.ValidateDataProcess(), Nothing)
            Else
                MessageBox.Show(ResourceStrings.SelectAtLeastOneItem(), ResourceStrings.MessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Handles the CheckedChanged event of the MoveYes control. 
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    ''' <remarks>
    ''' Enables the move criteria panel.
    ''' </remarks>
    Private Sub MoveYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveYes.CheckedChanged
        ' Enabling the panel makes the move option, target folder and checkbox editable again.
        MovePanel.Enabled = True

        AllowToSort(True)

    End Sub

    ''' <summary>
    ''' Handles the CheckedChanged event of the MoveNo control. 
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    ''' <remarks>
    ''' Disables the move criteria panel.
    ''' </remarks>
    Private Sub MoveNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveNo.CheckedChanged
        ' Disabling the panel leaves the values in its controls, but Update ignores them while
        ' MoveNo is checked.
        MovePanel.Enabled = False
        AllowToSort(True)
    End Sub

    ''' <summary>
    ''' Handles the Click event of the FolderBrowserButton control. 
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    ''' <remarks>
    ''' Shows the Folder browser to select the location.
    ''' </remarks>
    Private Sub FolderBrowserButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderBrowserButton.Click
        ' The browser opens at the current target text. Cancelling it leaves the text as it was.
        MoveFolderBrowserDialog.SelectedPath = txtTargetLocation.Text
        If MoveFolderBrowserDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            txtTargetLocation.Text = MoveFolderBrowserDialog.SelectedPath
        End If
        AllowToSort(True)
    End Sub

    ''' <summary>
    ''' Handles the CellMouseMove event of the ItemsDataGridView control. 
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="DataGridViewCellMouseEventArgs" /> instance containing the event data.</param>
    ''' <remarks>
    ''' Changes the cursor to a hand symbol if the cursor is on an image cell
    ''' that holds a value.
    ''' </remarks>
    Private Sub ItemsDataGridView_CellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ItemsDataGridView.CellMouseMove
        Try
            ' RowIndex -1 is the column header row, which has no cell to inspect.
            If e.RowIndex <> -1 Then
                Dim pColumn As DataGridViewColumn = ItemsDataGridView.Columns.Item(e.ColumnIndex)
                Dim CurrentCell As DataGridViewCell = ItemsDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
                ' Only image cells with a value get the hand cursor and tooltip. Rows whose
                ' completed and error counts are both zero hold no icon, so they show the default
                ' cursor.
                If pColumn.CellType Is GetType(DataGridViewImageCell) AndAlso CurrentCell.Value IsNot Nothing Then
                    If Not e.Location.IsEmpty Then
                        ItemsDataGridView.Cursor = Cursors.Hand
                        CurrentCell.ToolTipText = ResourceStrings.ViewItem()
                        Exit Sub
                    End If
                End If
                ' Reached for every other cell, including empty image cells, so a tooltip set
                ' earlier is cleared when the pointer moves on.
                ItemsDataGridView.Cursor = Cursors.Default
                CurrentCell.ToolTipText = String.Empty
            Else
                ItemsDataGridView.Cursor = Cursors.Default
            End If

        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.GridLogSource(), ResourceStrings.MouseMoveIgnored(), Ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Handles the CellContentClick event of the ItemsDataGridView control. 
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="DataGridViewCellEventArgs" /> instance containing the event data.</param>
    ''' <remarks>
    ''' Toggles the check box of the clicked row and updates the check box state
    ''' of select all button; clicking the view icon shows the item details.
    ''' </remarks>
    Private Sub ItemsDataGridView_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ItemsDataGridView.CellContentClick
        Try
            ' Routes the click by the column's cell type: a checkbox click toggles the include
            ' value and an image click opens the details dialog.
            Dim pColumn As DataGridViewColumn = ItemsDataGridView.Columns.Item(e.ColumnIndex)
            Dim CurrentRow As DataGridViewRow = ItemsDataGridView.Rows(e.RowIndex)
            If pColumn.CellType Is GetType(DataGridViewCheckBoxCell) Then
                Dim currentCheckboxcell As DataGridViewCheckBoxCell = CType(CurrentRow.Cells("DoesInclude"), DataGridViewCheckBoxCell)
                ' Records the value from before the first toggle only, so toggling a row twice
                ' leaves the recorded original in place.
                If Not mInclude.ContainsKey(CType(CurrentRow.Cells("Index").Value, Int32)) Then
                    mInclude.Add(CType(CurrentRow.Cells("Index").Value, Int32), CType(CurrentRow.Cells("DoesInclude").Value, Boolean))
                End If
                ' The cell holds the resource's checked or unchecked value, compared without
                ' regard to case. Anything that is not the checked value is treated as unchecked
                ' and becomes checked.
                If String.Equals(CStr(currentCheckboxcell.Value), ResourceStrings.ItemCheckedValue(), StringComparison.InvariantCultureIgnoreCase) Then
                    currentCheckboxcell.Value = ResourceStrings.ItemUncheckedValue()
                Else
                    currentCheckboxcell.Value = ResourceStrings.ItemCheckedValue()
                End If
                ' SelectAll is checked only when no row is unchecked. When one is,
                ' CheckIsAllUnchecked also sets SelectAllInitialCheck, so the unchecked branch of
                ' SelectAll_CheckedChanged is skipped and the other rows keep their values.
                SelectAll.Checked = Not CheckIsAllUnchecked()
            ElseIf pColumn.CellType Is GetType(DataGridViewImageCell) Then
                ' Reads the clicked row's cells as text and passes them to the details dialog.
                Dim itemIndex As String = CurrentRow.Cells("Index").Value.ToString
                Dim sourceText As String = CurrentRow.Cells("Source").Value.ToString
                Dim destinationText As String = CurrentRow.Cells("Destination").Value.ToString
                Dim errorsText As String = CurrentRow.Cells("Errors").Value.ToString
                Dim completedText As String = CurrentRow.Cells("Completed").Value.ToString
                Dim sourceFilePath As String = CurrentRow.Cells("Unprocessed").Value.ToString
                ViewToolStripMenuItem_Click(itemIndex, sourceText, destinationText, completedText, errorsText, sourceFilePath)
            End If
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.GridLogSource(), ResourceStrings.GeneralOperationError(), Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the CheckedChanged event of the SelectAll control. 
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    ''' <remarks>
    ''' Sets all the row check box values as check if select all check box is check
    ''' and unchecks the values if it is unchecked.
    ''' <para>Records the original check values in <code>mInclude</code>.</para>
    ''' </remarks>
    Private Sub SelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAll.CheckedChanged
        ' Only rows whose value actually changes are recorded in mInclude and rewritten.
        Me.Cursor = Cursors.WaitCursor
        If SelectAll.Checked = True Then
            For Each CurrentRow As DataGridViewRow In ItemsDataGridView.Rows
                If Not String.Equals(CStr(CurrentRow.Cells("DoesInclude").Value), ResourceStrings.ItemCheckedValue(), StringComparison.InvariantCultureIgnoreCase) Then
                    If Not mInclude.ContainsKey(CType(CurrentRow.Cells("Index").Value, Int32)) Then
                        mInclude.Add(CType(CurrentRow.Cells("Index").Value, Int32), CType(CurrentRow.Cells("DoesInclude").Value, Boolean))
                    End If
                    CurrentRow.Cells("DoesInclude").Value = ResourceStrings.ItemCheckedValue()
                End If
            Next
            ' Clearing the flag means that a later uncheck of SelectAll by the user clears every
            ' row.
            SelectAllInitialCheck = False
        ElseIf Not SelectAllInitialCheck Then
            For Each CurrentRow As DataGridViewRow In ItemsDataGridView.Rows
                If Not String.Equals(CStr(CurrentRow.Cells("DoesInclude").Value), ResourceStrings.ItemUncheckedValue(), StringComparison.InvariantCultureIgnoreCase) Then
                    If Not mInclude.ContainsKey(CType(CurrentRow.Cells("Index").Value, Int32)) Then
                        mInclude.Add(CType(CurrentRow.Cells("Index").Value, Int32), CType(CurrentRow.Cells("DoesInclude").Value, Boolean))
                    End If
                    CurrentRow.Cells("DoesInclude").Value = ResourceStrings.ItemUncheckedValue()
                End If
            Next
        End If
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region " Process Status Code "

    ''' <summary>
    ''' Specifies the process status object
    ''' </summary>
    Dim WithEvents processStatusUpdater As New ProcessStatusUpdater(False, ProcessStartThreadUsage.WorkerThread)
    ''' <summary>
    ''' Set by the cancel handler and checked after each row in LoadListItemsInGridView. Reset
    ''' whenever a process starts.
    ''' </summary>
    Dim IsCancelButtonClicked As Boolean = False
    ''' <summary>
    ''' True once any row is found excluded, either during the load or by CheckIsAllUnchecked. It
    ''' decides whether unchecking SelectAll clears all rows.
    ''' </summary>
    Dim SelectAllInitialCheck As Object = False

    ''' <summary>
    ''' Handles the ProcessStart event of the processStatusUpdater control. 
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="ProcessStartEventArgs" /> instance containing the event data.</param>
    ''' <remarks>
    ''' Loads the list items, saves the selected items or clears the grid
    ''' depending on the process name.
    ''' </remarks>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' Clears a cancel left over from an earlier process so the new one is not stopped at once.
        IsCancelButtonClicked = False
        ' A process name matching none of the three cases does nothing.
        Select Case e.ProcessName
            Case ResourceStrings.LoadFilesProcess()
                LoadListItemsInGridView()
            Case ResourceStrings.ValidateDataProcess()
                SaveSelectedItems()
            Case ResourceStrings.CheckButtonClickedProcess()
                Try
                    processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ReadingSelectedItemsInfo())
                    processStatusUpdater.MarqueeStyle = True
                    ' Clears the rows through Invoke, because this handler runs off the UI thread.
                    ClearDataGridView(ItemsDataGridView)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.GeneralLogSource(), ResourceStrings.ReadingSelectedItemsInfoError(), _
                    ResourceStrings.CheckButtonClickedProcess(), ex.Message)
                Finally
                    processStatusUpdater.MarqueeStyle = False
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Handles the ProcessCancel event of the processStatusUpdater control.  
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="ProcessCancelEventArgs" /> instance containing the event data.</param>
    ''' <remarks>
    ''' Marks the running process as cancelled by setting the <code>IsCancelButtonClicked</code> to true.
    ''' </remarks>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        IsCancelButtonClicked = True
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Loads the List items in grid view.
    ''' </summary>
    Private Sub LoadListItemsInGridView()
        ' Fills the grid from the task's items table while reporting progress. Rows are added one
        ' at a time through Invoke, and the load can be cancelled between rows.
        Dim _dtTable As DataTable

        Try
            processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadingListItems())
            processStatusUpdater.MarqueeStyle = True
            ' The table is read in its own Try so that a read failure is logged separately from
            ' failures while filling the grid.
            _dtTable = mTaskSettings.ProduceListItems().ItemsTable()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ItemsLogSource(), ResourceStrings.ReadingFilesError(), ResourceStrings.ReadingItemsTable(), ex.Message)
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try

        Try
            ' Stops the grid from repainting while rows are added. The Finally releases the lock,
            ' including after an error.
            GridHelper.LockWindowUpdate(ItemsDataGridView.Handle)
            ClearDataGridView(ItemsDataGridView)

            ' Cancel is offered only once the row loop is about to run.
            processStatusUpdater.CanCancel = True
            Dim rowIndex As Integer = 0
            Dim selectedRows As DataRowCollection = _dtTable.Rows

            Dim rowcount As Integer = selectedRows.Count
            Dim fileRowView As DataRow

            If rowcount > 0 Then

                For Each fileRowView In selectedRows
                    Dim _check As Boolean = False
                    Try
                        ' The first excluded row sets SelectAllInitialCheck, which UpdateView uses
                        ' to leave SelectAll unchecked.
                        _check = Convert.ToBoolean(fileRowView("DoesInclude"))
                        If Not _check AndAlso Not SelectAllInitialCheck Then
                            SelectAllInitialCheck = True
                        End If
                        ' Values must follow the grid's column order. Position 3 gets no icon when
                        ' both Completed and Errors equal the resource zero value. For example,
                        ' Completed equal to that value and Errors "2" still gets regIcon.
                        AddRowInDataGridView(ItemsDataGridView, New Object() {fileRowView("SNo"), fileRowView("Index"), _
                            fileRowView("DoesInclude"), IIf(String.Equals(fileRowView("Completed").ToString, ResourceStrings.ZeroValue()) AndAlso _
                                            String.Equals(fileRowView(ResourceStrings.ErrorsField()).ToString, ResourceStrings.ZeroValue()), Nothing, regIcon), fileRowView(ResourceStrings.SourceField()), _
                                            fileRowView(ResourceStrings.DestinationField()), fileRowView("Total"), fileRowView("Completed"), fileRowView(ResourceStrings.ErrorsField()), _
                                            fileRowView(ResourceStrings.SourceFilePathField()), fileRowView("Total Size")})
                        rowIndex += 1
                        ' VB's / divides as floating point before scaling. For example, row 3 of
                        ' 12 gives CInt(0.25 * 100) = 25 percent.
                        processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.MappingListItems(), CInt((rowIndex / rowcount) * 100))
                        ' After a cancel, rows already added stay in the grid.
                        If IsCancelButtonClicked = True Then Exit For
                    Catch ex As Exception
                        ' A row that fails is logged and skipped, and the loop carries on with the
                        ' next row.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ItemsLogSource(), ResourceStrings.ReadingFilesError(), ResourceStrings.ReadingItemRow(), ex.Message)
                    End Try
                Next
            Else
                ' An empty table shows a single message row instead of items.
                AddTextRowInDataGridView(ItemsDataGridView, New Object() {ResourceStrings.NoItemsFound()})
            End If

            ' Reports 100 percent once the loop ends, whether it finished or was cancelled.
            processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.MappingListItems(), 100)


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ItemsLogSource(), ResourceStrings.ReadingFilesError(), ex.Message)
        Finally

            GridHelper.LockWindowUpdate(IntPtr.Zero)
            If Not _dtTable Is Nothing Then
                _dtTable.Dispose()
                _dtTable = Nothing
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Saves the selected items.
    ''' </summary>
    Private Sub SaveSelectedItems()
        ' Writes back only the include flags that differ from the values recorded in mInclude,
        ' then commits the items table.
        Dim currentRow As DataGridViewRow

        Try
            processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.SavingSelectedItems())
            processStatusUpdater.MarqueeStyle = True

            For Each currentRow In ItemsDataGridView.Rows
                ' Rows never toggled have no mInclude entry and are skipped, as are rows whose
                ' current value matches the recorded one.
                If mInclude.ContainsKey(CType(currentRow.Cells("Index").Value, Int32)) AndAlso Not _
                        mInclude(CType(currentRow.Cells("Index").Value, Int32)) = currentRow.Cells("DoesInclude").Value Then

                    ' Boolean.Parse expects the cell text to read True or False. A parse failure
                    ' ends the loop through the outer Catch, so later rows are not saved.
                    mTaskSettings.ProduceListItems().ChangeCheckValue(Boolean.Parse(currentRow.Cells("DoesInclude").Value.ToString), _
                    currentRow.Cells("Index").Value.ToString, currentRow.Cells("Destination").Value.ToString, currentRow.Cells("Source").Value.ToString)
                End If
            Next
            ' AcceptChanges marks the table's current values as its unchanged state.
            mTaskSettings.ProduceListItems().ItemsTable().AcceptChanges()
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ItemsLogSource(), ResourceStrings.SavingItemsError(), Ex.Message)
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

#End Region

#Region " Show item in a window "

    ''' <summary>
    ''' Shows the details of the clicked item.
    ''' </summary>
    ''' <param name="itemIndex">The item index.</param>
    ''' <param name="sourceText">The source.</param>
    ''' <param name="destinationText">The destination.</param>
    ''' <param name="completedText">The completed.</param>
    ''' <param name="errorsText">The errors.</param>
    ''' <param name="SourceFilePath">The source file path.</param>
    Private Sub ViewToolStripMenuItem_Click(ByVal itemIndex As String, ByVal sourceText As String, ByVal destinationText As String, ByVal completedText As String, ByVal errorsText As String, ByVal SourceFilePath As String)
        ' Opens the dialog modally, so the page waits until it is closed.
        Dim objReport As ItemDetailsDialog = New ItemDetailsDialog(ContentsNote, mTaskSettings, itemIndex, sourceText, destinationText, completedText, errorsText, SourceFilePath)
        objReport.ShowDialog()
    End Sub

#End Region

#Region "  Validation "

    ''' <summary>
    ''' Checks whether at least one item is selected.
    ''' </summary>
    Private Function DoesAnySourceSelected() As Boolean
        ' Stops at the first included row, so the count is 0 or 1. A cell that Boolean.Parse
        ' cannot read is logged, and the function then returns False.
        Dim isAnySourceSelected As Boolean = False
        Dim selectedcount As Integer = 0
        Try
            Dim row As DataGridViewRow
            For Each row In ItemsDataGridView.Rows
                If Boolean.Parse(row.Cells("DoesInclude").Value.ToString) Then
                    selectedcount += 1
                    Exit For
                End If
            Next
            isAnySourceSelected = If(selectedcount > 0, True, False)
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ItemsLogSource(), ResourceStrings.SelectionCheckError(), Ex.Message)
        End Try
        Return isAnySourceSelected
    End Function

    ''' <summary>
    ''' Checks whether any row is unchecked.
    ''' </summary>
    Private Function CheckIsAllUnchecked() As Boolean
        ' Returns True as soon as one row is found unchecked, not only when every row is. It marks
        ' SelectAllInitialCheck at the same time.
        Dim isAnyDocumentUnchecked As Boolean = False
        Dim unCheckedRowCount As Integer = 0
        Try

            For Each row As DataGridViewRow In ItemsDataGridView.Rows
                If Not Boolean.Parse(row.Cells("DoesInclude").Value.ToString) Then
                    unCheckedRowCount += 1
                    ' Makes the SelectAll uncheck that follows leave the other rows unchanged.
                    SelectAllInitialCheck = True
                    Exit For
                End If
            Next
            isAnyDocumentUnchecked = If(unCheckedRowCount > 0, True, False)
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ItemsLogSource(), ResourceStrings.SelectionCheckError(), Ex.Message)
        End Try
        Return isAnyDocumentUnchecked
    End Function


#End Region

#Region "  Icon Building "
    ''' <summary>
    ''' Builds the view icon from the resource image.
    ''' </summary>
    Private Function CombineIcons() As Icon
        ' Scales the resource image onto a bitmap of the system small-icon size and turns it into
        ' a native icon handle. It then returns a managed clone, and the Finally destroys the
        ' native handle afterwards, because Icon.FromHandle leaves that handle's ownership with
        ' the caller.
        Dim overlaySize As Size = SystemInformation.SmallIconSize
        Using overlayHicon As New Bitmap(overlaySize.Width, overlaySize.Height)
            Using overlayGraphics As Graphics = Graphics.FromImage(overlayHicon)
                Using overlayImage As Bitmap = My.Resources.ITAGNDA
                    ' Bicubic interpolation keeps the image smooth when it is scaled down to
                    ' small-icon size.
                    overlayGraphics.InterpolationMode = InterpolationMode.HighQualityBicubic
                    overlayGraphics.DrawImage(overlayImage, New Rectangle(Point.Empty, overlaySize))
                End Using
            End Using
            Dim hIcon As IntPtr = overlayHicon.GetHicon()
            Try
                Using tempIcon As Icon = Icon.FromHandle(hIcon)
                    Return CType(tempIcon.Clone(), Icon)
                End Using
            Finally
                Try
                    DestroyIcon(hIcon)
                Catch ex As DllNotFoundException
                    ' Without user32 (Mono) the handle is not a user32 icon and is left as it is.
                Catch ex As EntryPointNotFoundException
                End Try
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Frees the handle created by Bitmap.GetHicon in CombineIcons.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean
#End Region

#Region "  DataGridView Cell Addtion in Thread Safe Area "
    ''' <summary>
    ''' The delegate signatures match Rows.Add(row), Rows.Clear and Columns.Add(column), so those
    ''' methods can be run on the grid's UI thread through Invoke.
    ''' </summary>
    Private Delegate Function AddRowDelegate(ByVal dataGridViewRow As DataGridViewRow) As Integer
    Private Delegate Sub ClearRowsDelegate()
    Private Delegate Function AddColumnDelegate(ByVal dataGridViewColumn As DataGridViewColumn) As Integer

    ''' <summary>
    ''' Builds the row on the calling thread and only hands the finished row to Invoke. An exception
    ''' here leaves the row out and is not logged.
    ''' </summary>
    Private Sub AddRowInDataGridView(ByVal dGridView As DataGridView, ByVal cells() As Object)
        Try
            Dim row As New DataGridViewRow
            row.CreateCells(dGridView, cells)
            ' Position 3 is the view icon cell. A null value shows as empty rather than as a
            ' placeholder image.
            row.Cells(3).Style.NullValue = Nothing
            row.Cells(3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dGridView.Invoke(New AddRowDelegate(AddressOf dGridView.Rows.Add), New Object() {row})
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Used for single-cell message rows, which need no icon styling.
    ''' </summary>
    Private Sub AddTextRowInDataGridView(ByVal dGridView As DataGridView, ByVal cells() As Object)
        Try
            Dim row As New DataGridViewRow
            row.CreateCells(dGridView, cells)
            dGridView.Invoke(New AddRowDelegate(AddressOf dGridView.Rows.Add), New Object() {row})
        Catch ex As Exception
        End Try

    End Sub

    Private Sub ClearDataGridView(ByVal dGridView As DataGridView)
        ' Unlike the add helpers, this lets exceptions pass to the caller, and both callers catch
        ' and log them.
        dGridView.Invoke(New ClearRowsDelegate(AddressOf dGridView.Rows.Clear))
    End Sub

    ''' <summary>
    ''' Enumeration type of the column created in the Gridview
    ''' </summary>
    Private Enum ColumnType
        Text
        Image
        Checked
    End Enum

    ''' <summary>
    ''' Creates the specified Image/Checkbox column.
    ''' </summary>
    ''' <param name="dGridView">The dgrid view.</param>
    ''' <param name="ColumnName">Name of the column.</param>
    ''' <param name="HeaderText">The header text.</param>
    ''' <param name="ColumnKind">Type of the column.</param>
    ''' <param name="Visible">if set to <c>true</c> [visible].</param>
    Private Sub AddDataGridColumn(ByVal dGridView As DataGridView, ByVal ColumnName As String, ByVal HeaderText As String, ByVal ColumnKind As ColumnType, Optional ByVal Visible As Boolean = True)

        ' Creates a checkbox, image or text column by kind and adds it through Invoke. Checkbox
        ' and image columns are centred and fixed in size, and checkbox columns are 30 pixels
        ' wide.
        Dim dgc As DataGridViewColumn = New DataGridViewColumn()
        If ColumnKind = ColumnType.Checked Then
            dgc.CellTemplate = New DataGridViewCheckBoxCell()
            dgc.DefaultCellStyle.NullValue = Nothing
            dgc.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgc.Resizable = DataGridViewTriState.False
            dgc.Width = 30
        ElseIf ColumnKind = ColumnType.Image Then
            Dim ImageCell As DataGridViewImageCell = New DataGridViewImageCell()
            ' ValueIsIcon lets the cells show Icon values such as regIcon, not only images.
            ImageCell.ValueIsIcon = True
            dgc.CellTemplate = ImageCell
            dgc.DefaultCellStyle.NullValue = Nothing
            dgc.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgc.Resizable = DataGridViewTriState.False
        Else
            dgc.CellTemplate = New DataGridViewTextBoxCell()
        End If
        ' AutoSizeMode None keeps the column widths set in code, like those assigned in
        ' UpdateView.
        dgc.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgc.Name = ColumnName
        dgc.HeaderText = HeaderText
        dgc.Visible = Visible
        ' Invoke returns Object, so the new column's index is converted with CInt.
        Dim result As Integer = CInt(dGridView.Invoke(New AddColumnDelegate(AddressOf dGridView.Columns.Add), New Object() {dgc}))
    End Sub

#End Region
End Class
End Namespace
