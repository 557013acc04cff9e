' Shows the items recorded for reimport in a grid, lets the user tick which ones to reimport, and
' collects what should happen to the source files afterwards. UpdateView reloads the task settings
' from the navigator, lays out the grid, and starts the load process on the status updater. Its
' ProcessStart handler dispatches on the process name to the loader, and the loader fills the grid
' through Invoke calls. Check-box edits record each row's pre-edit state in _changedRows. When
' validation passes, the populate process writes back only the rows whose state really changed.
' Update copies the move choice into the settings' SourceMoveItem.
Imports Pelvera.DMS
Imports Pelvera.DMS.GridView
Imports Pelvera.Dockit.Importing.Model
Imports System.Xml
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Dockit.UIManagement.Dialogs


Namespace Pelvera.Dockit.UIManagement.Wizard.Pages

    Friend Class ReimportFilterPage

#Region " Constructor "

        ''' <summary>
        ''' Folder prefix for the reimport items and activity file names built in UpdateView; it is
        ''' rooted either at the application path or at the task settings folder.
        ''' </summary>
        Private _activityErrorsFilePath As String = String.Empty
        Private _taskSettings As TaskSettings
        Private _taskType As String = String.Empty
        ''' <summary>
        ''' Configured to skip comments, processing instructions and whitespace; dropped again in
        ''' Update.
        ''' </summary>
        Private _readerSettings As XmlReaderSettings

        ''' <summary>
        ''' These four fields mirror SourceMoveItem: UpdateView copies them from the settings into
        ''' the controls, and Update copies them from the controls back.
        ''' </summary>
        Private _isEnabled As Boolean = False
        Private _isTimeStampFolderCreation As Boolean = False
        Private _targetLocation As String = String.Empty
        Private _icon As System.Drawing.Icon = Nothing

        Friend Sub New(ByVal settings As TaskSettings)

            ' This call is required by the designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            _taskSettings = settings
            _taskType = _taskSettings.TaskType
            ' Built once, then shared by every grid row that gets an image in its fourth cell.
            _icon = ResizeIcon()

            _readerSettings = New XmlReaderSettings()
            _readerSettings.IgnoreComments = True
            _readerSettings.IgnoreProcessingInstructions = True
            _readerSettings.IgnoreWhitespace = True

        End Sub

#End Region

#Region " Members "

        ''' <summary>
        ''' Maps a row's identifier cell value to the check state the row had before its first edit.
        ''' Entries are only added, never overwritten, so the original state survives repeated
        ''' toggles.
        ''' </summary>
        Private _changedRows As New Dictionary(Of Integer, Boolean)
        Private _moveOption As SourceMoveItem.MoveOptions = SourceMoveItem.MoveOptions.Move

#End Region

#Region " UpdateView "

        Public Overrides Sub UpdateView()

            MyBase.UpdateView()

            Try
                LockWindowUpdate(IntPtr.Zero)
                Me.Refresh()

                ' Replaces the settings passed to the constructor with the navigator's current
                ' ones, so that values set on earlier pages are used.
                _taskSettings = CType(Navigator, IFilesystemImporttoLibrary).Tasksettings

                If _taskSettings.IsReimportTaskCreation Then
                    _activityErrorsFilePath = Navigator.Wizard.ApplicationPath & bo.π()
                Else
                    _activityErrorsFilePath = _taskSettings.TaskSettingsFolderPath
                End If

                _taskSettings.ReimportItemsFileName = _activityErrorsFilePath & bo.ρ()
                _taskSettings.ReimportActivityFileName = _activityErrorsFilePath & bo.ά()

                ' Column widths are reapplied on every view; the check column and the image column
                ' are centred, and a NullValue of Nothing makes empty image cells draw blank.
                Me.ItemsDataGridView.Columns(bo.ζ()).Width = 45
                Me.ItemsDataGridView.Columns(bo.Ζ()).Width = 40
                Me.ItemsDataGridView.Columns(bo.ς()).Width = 70
                Me.ItemsDataGridView.Columns(bo.Κ()).Width = 160
                Me.ItemsDataGridView.Columns(bo.Ζ()).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Me.ItemsDataGridView.Columns(bo.ς()).DefaultCellStyle.NullValue = Nothing
                Me.ItemsDataGridView.Columns(bo.ς()).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Me.ItemsDataGridView.Columns(bo.λ()).Width = 70
                Me.ItemsDataGridView.Columns(bo.Ξ()).Width = 65
                Me.ItemsDataGridView.Columns(bo.Μ()).Width = 65
                Me.ItemsDataGridView.Columns(bo.σ()).Width = 65
                Me.ItemsDataGridView.Columns(bo.τ()).Width = 70

                ' Row -1 gives the header cell of column 2; the SelectAll box is set 5 px right
                ' and 8 px down inside it, e.g. header at (120,0) puts the box at (125,8), and it
                ' becomes a child of the grid.
                Dim headerCellRectangle = ItemsDataGridView.GetCellDisplayRectangle(2, -1, False)
                Me.SelectAll.Location = New Point(headerCellRectangle.Location.X + 5, headerCellRectangle.Location.Y + 8)
                Me.ItemsDataGridView.Controls.Add(SelectAll)

                ' The ProcessStart handler maps this process name to
                ' LoadItemsToReimportIntoDataGridView, which sets _hasAnyOneUnChecked when it
                ' meets an unchecked row.
                processStatusUpdater.StartProcess(Me, bo.ΐ(), Nothing)

                ' Setting Checked raises SelectAll_CheckedChanged; when it becomes False here,
                ' _hasAnyOneUnChecked is already True, so the handler leaves the rows as loaded.
                Me.SelectAll.Checked = Not (_hasAnyOneUnChecked)

                ' Only the Delete option means "don't move"; any other option selects the Yes
                ' button.
                _isEnabled = _taskSettings.SourceMoveItem.MoveOption <> SourceMoveItem.MoveOptions.Delete

                _isTimeStampFolderCreation = _taskSettings.SourceMoveItem.CreateTimeStampFolder
                _targetLocation = _taskSettings.SourceMoveItem.TargetLocation
                _moveOption = _taskSettings.SourceMoveItem.MoveOption

                If _isEnabled Then
                    MoveYes.Checked = True
                    ' Combo items map to enum values starting at 1, so a stored value of 2 selects
                    ' index 1; Update reverses this with +1.
                    cboFileOption.SelectedIndex = CType(_moveOption, Integer) - 1
                Else
                    MoveNo.Checked = True
                    cboFileOption.SelectedIndex = 0
                End If

                txtTargetLocation.Text = _targetLocation
                DeleteTheFileAlreadyExistsCheckbox.Checked = _isTimeStampFolderCreation

                Me.IsDirty = True

            Catch ex As Exception
                ' Errors are logged and not rethrown; Finally always restores the default cursor.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.ªы(), bo.Ώ(), ex.Message)
            Finally
                Cursor.Current = Cursors.Default
            End Try

        End Sub

        ''' <summary>
        ''' Writes the move choice back into the settings. Choosing No stores the Delete option, the
        ''' backup folder, and timestamp-folder creation turned on, whatever the hidden controls
        ''' hold.
        ''' </summary>
        Public Overrides Sub Update()

            MyBase.Update()

            _isEnabled = MoveYes.Checked

            If _isEnabled Then
                _moveOption = CType(cboFileOption.SelectedIndex + 1, SourceMoveItem.MoveOptions)
                _targetLocation = txtTargetLocation.Text
                _isTimeStampFolderCreation = DeleteTheFileAlreadyExistsCheckbox.Checked
            Else
                _moveOption = SourceMoveItem.MoveOptions.Delete
                _targetLocation = TaskManager.BackupFolderPath
                _isTimeStampFolderCreation = True
            End If

            _taskSettings.SourceMoveItem.MoveOption = _moveOption
            _taskSettings.SourceMoveItem.TargetLocation = _targetLocation
            _taskSettings.SourceMoveItem.CreateTimeStampFolder = _isTimeStampFolderCreation

            If Not _readerSettings Is Nothing Then
                _readerSettings = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Fails with a message when the reimport table has no rows or when no grid row is ticked.
        ''' Otherwise it starts the populate process and returns True.
        ''' </summary>
        Public Overrides Function DoesPageContainValidData() As Boolean

            ' Counts the table rather than the grid, so the placeholder row added for an empty
            ' table never counts as data.
            If _taskSettings.ReimportItems.ReimportTable.Rows.Count = 0 Then
                MessageBox.Show(bo.Υ(), bo.ªъ(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            If HasAnyOneActivityChecked() Then
                processStatusUpdater.StartProcess(Me, bo.Α(), Nothing)
            Else
                MessageBox.Show(bo.apj(), bo.ªъ(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            Return True

        End Function

#End Region

#Region " Events "

        Private Sub MoveYes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveYes.CheckedChanged

            ' Enables the target folder and option controls only while moving is chosen.
            Me.MovePanel.Enabled = True
            Me.IsDirty = True

        End Sub

        Private Sub MoveNo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveNo.CheckedChanged

            Me.MovePanel.Enabled = False
            Me.IsDirty = True

        End Sub

        Private Sub FolderBrowserButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderBrowserButton.Click

            ' The browser opens at the current text, and the page is marked dirty even when the
            ' dialog is cancelled.
            Me.MoveFolderBrowserDialog.SelectedPath = Me.txtTargetLocation.Text
            If Me.MoveFolderBrowserDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Me.txtTargetLocation.Text = Me.MoveFolderBrowserDialog.SelectedPath
            End If
            Me.IsDirty = True

        End Sub

        ''' <summary>
        ''' Shows a hand cursor and a tooltip over image cells that hold a value; everywhere else
        ''' the cursor is reset. Exit Try skips the reset lines.
        ''' </summary>
        Private Sub ItemsDataGridView_CellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ItemsDataGridView.CellMouseMove

            Try
                ' Row -1 is the header row, which has no cells to read, so only the cursor is
                ' reset.
                If Not e.RowIndex = -1 Then
                    Dim column As DataGridViewColumn = ItemsDataGridView.Columns(e.ColumnIndex)
                    Dim cell As DataGridViewCell = ItemsDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
                    If column.CellType = GetType(DataGridViewImageCell) AndAlso Not cell.Value Is Nothing Then
                        If Not e.Location.IsEmpty Then
                            ItemsDataGridView.Cursor = Cursors.Hand
                            cell.ToolTipText = bo.Σ()
                            Exit Try
                        End If
                    End If
                    ItemsDataGridView.Cursor = Cursors.Default
                    cell.ToolTipText = String.Empty
                Else
                    ItemsDataGridView.Cursor = Cursors.Default
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.Π(), bo.Τ(), ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' A click in the check column toggles that row; a click on a row's image opens the
        ''' failed-items dialog with that row's values.
        ''' </summary>
        Private Sub ItemsDataGridView_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ItemsDataGridView.CellContentClick

            Try
                Dim column As DataGridViewColumn = ItemsDataGridView.Columns(e.ColumnIndex)
                Dim row As DataGridViewRow = ItemsDataGridView.Rows(e.RowIndex)

                If column.CellType = GetType(DataGridViewCheckBoxCell) Then
                    Dim dataGridViewCheckBoxCell = CType(row.Cells(bo.Ζ()), DataGridViewCheckBoxCell)

                    ' The original state is stored only on the first click. For example, a row
                    ' that starts True and is clicked twice keeps True in the map, ends at True,
                    ' and is skipped by PopulateItemsToReimport.
                    If Not _changedRows.ContainsKey(CInt(row.Cells(bo.Θ()).Value)) Then
                        _changedRows.Add(CInt(row.Cells(bo.Θ()).Value), CBool(row.Cells(bo.Ζ()).Value))
                    End If

                    ' The cell alternates between the values from bo.Η() and bo.Ι(); the value is
                    ' compared as a string, ignoring case.
                    If String.Equals(CStr(dataGridViewCheckBoxCell.Value), bo.Η(), StringComparison.InvariantCultureIgnoreCase) Then
                        dataGridViewCheckBoxCell.Value = bo.Ι()
                    Else
                        dataGridViewCheckBoxCell.Value = bo.Η()
                    End If

                    ' When a row is left unchecked, HasAnyOneActivityUnChecked also sets
                    ' _hasAnyOneUnChecked. Unchecking SelectAll here therefore doesn't clear every
                    ' row. When all rows are checked, the box turns on and the handler only resets
                    ' the flag.
                    SelectAll.Checked = Not HasAnyOneActivityUnChecked()

                ElseIf column.CellType = GetType(DataGridViewImageCell) Then
                    ' ToString on an empty cell throws; the catch below logs the error and no
                    ' dialog opens.
                    Dim selectedSourceIndex As String = row.Cells(bo.Θ()).Value.ToString()
                    Dim sourcePath As String = row.Cells(bo.Κ()).Value.ToString()
                    Dim destinationPath As String = row.Cells(bo.Λ()).Value.ToString()
                    Dim errors As String = row.Cells(bo.Μ()).Value.ToString()
                    Dim completed As String = row.Cells(bo.Ξ()).Value.ToString()
                    Dim uncomplete As String = row.Cells(bo.Ο()).Value.ToString()

                    ShowSelectFailedItemsDialog(selectedSourceIndex, sourcePath, destinationPath, completed, errors, uncomplete)
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.Π(), bo.Ρ(), ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Checking the box ticks every row, recording each row's original state first. Clearing
        ''' the box unticks every row only when no row was already unchecked.
        ''' </summary>
        Private Sub SelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAll.CheckedChanged

            Cursor = Cursors.WaitCursor

            If SelectAll.Checked Then
                For Each row As DataGridViewRow In ItemsDataGridView.Rows
                    If Not String.Equals(CStr(row.Cells(bo.Ζ()).Value), bo.Η(), StringComparison.InvariantCultureIgnoreCase) Then
                        If Not _changedRows.ContainsKey(CInt(row.Cells(bo.Θ()).Value)) Then
                            _changedRows.Add(CInt(row.Cells(bo.Θ()).Value), CBool(row.Cells(bo.Ζ()).Value))
                        End If
                        row.Cells(bo.Ζ()).Value = bo.Η()
                    End If
                Next
                ' After every row is ticked, a later clear of the box is treated as the user's
                ' choice to untick all.
                _hasAnyOneUnChecked = False
            Else
                'If the Set is placed newly then to store all the CheckBoxColumn values as true for just once 
                If Not _hasAnyOneUnChecked Then
                    For Each row As DataGridViewRow In ItemsDataGridView.Rows
                        If Not String.Equals(CStr(row.Cells(bo.Ζ()).Value), bo.Ι(), StringComparison.InvariantCultureIgnoreCase) Then
                            If Not _changedRows.ContainsKey(CInt(row.Cells(bo.Θ()).Value)) Then
                                _changedRows.Add(CInt(row.Cells(bo.Θ()).Value), CBool(row.Cells(bo.Ζ()).Value))
                            End If
                            row.Cells(bo.Ζ()).Value = bo.Ι()
                        End If
                    Next
                End If
            End If

            Cursor = Cursors.Default

        End Sub

#End Region

#Region " Thread "

        ''' <summary>
        ''' Grid changes made from its process handlers go through Invoke on the grid.
        ''' </summary>
        Private WithEvents processStatusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(False, ProcessStartThreadUsage.NewThread)
        Private processCount As Integer, processIndex As Integer
        Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

            ' Reset on each process start, so a cancel during an earlier load doesn't stop the
            ' next one.
            _cancelLoad = False

            Select Case e.ProcessName

                Case bo.ΐ()
                    LoadItemsToReimportIntoDataGridView()

                Case bo.Α()
                    PopulateItemsToReimport()

                ' Clears the grid with a marquee status; MarqueeStyle is turned off in Finally
                ' even if the clear fails.
                Case bo.Β()

                    Try
                        processStatusUpdater.OnProcessStatusUpdate(bo.Γ())
                        processStatusUpdater.MarqueeStyle = True

                        ClearRows(ItemsDataGridView)

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.Δ(), bo.Ε(), bo.Β(), ex.Message)

                    Finally
                        processStatusUpdater.MarqueeStyle = False
                    End Try

            End Select

        End Sub

        Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel

            ' Read by the load loop after each row is added.
            _cancelLoad = True
            e.Cancel = False

        End Sub

#End Region

#Region " Methods "

        Private _cancelLoad As Boolean = False
        ''' <summary>
        ''' True once a loaded row is unchecked, or once HasAnyOneActivityUnChecked finds one; set
        ''' False after SelectAll ticks every row.
        ''' </summary>
        Private _hasAnyOneUnChecked As Object = False
        ''' <summary>
        ''' Works in two stages: first it fetches the table under a marquee status, then it fills
        ''' the grid row by row with a percentage status.
        ''' </summary>
        Private Sub LoadItemsToReimportIntoDataGridView()

            Dim _ReimportmentOfitemsDatatable As DataTable

            Try
                processStatusUpdater.OnProcessStatusUpdate(bo.γ())
                processStatusUpdater.MarqueeStyle = True

                _ReimportmentOfitemsDatatable = _taskSettings.ReimportItems.ReimportTable

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.ί(), bo.δ(), bo.ε(), ex.Message)

            Finally
                processStatusUpdater.MarqueeStyle = False
            End Try

            Try
                ' Grid repainting is locked here and released in Finally, whether or not the loop
                ' fails.
                LockWindowUpdate(ItemsDataGridView.Handle)

                ClearRows(ItemsDataGridView)

                ' Cancelling is allowed only while rows are being added.
                processStatusUpdater.CanCancel = True

                Dim index As Int32 = 0
                Dim rows = _ReimportmentOfitemsDatatable.Rows
                Dim totalRowsCount As Int32 = rows.Count

                If totalRowsCount > 0 Then

                    For Each row As DataRow In rows
                        Try
                            If Not Convert.ToBoolean(row.Item(bo.Ζ())) AndAlso Not _hasAnyOneUnChecked Then
                                _hasAnyOneUnChecked = True
                            End If

                            ' Values follow the grid's column order. The fourth value is Nothing
                            ' when both compared fields equal the value from bo.η(), and the
                            ' shared icon otherwise; AddRow styles that cell.
                            AddRow(ItemsDataGridView, _
                                   New Object() { _
                                    row.Item(bo.ζ()), _
                                    row.Item(bo.Θ()), _
                                    row.Item(bo.Ζ()), _
                                    IIf(String.Equals(row.Item(bo.Ξ()).ToString(), bo.η()) AndAlso String.Equals(row.Item(bo.θ()).ToString(), bo.η()), Nothing, _icon), _
                                    row.Item(bo.ι()), _
                                    row.Item(bo.κ()), _
                                    row.Item(bo.λ()), _
                                    row.Item(bo.Ξ()), _
                                    row.Item(bo.θ()), _
                                    row.Item(bo.Ο()), _
                                    row.Item(bo.μ())})

                            index += 1

                            ' Percent done, e.g. 3 of 12 rows gives 25, and 1 of 3 rounds 33.33 to
                            ' 33.
                            processStatusUpdater.OnProcessStatusUpdate(bo.ν(), CInt((index / totalRowsCount) * 100))

                            ' Checked after the current row is added, so a cancel keeps the rows
                            ' loaded so far.
                            If _cancelLoad Then Exit For

                        Catch ex As Exception
                            ' A failing row is logged and skipped, and the loop continues with the
                            ' next one.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.ί(), bo.δ(), bo.ξ(), ex.Message)
                        End Try

                    Next

                Else
                    ' An empty table gets a single placeholder row with one value.
                    AddEmptyRow(ItemsDataGridView, New Object() {bo.ο()})
                End If

                ' Reports 100 even after a cancel or skipped rows, so the status always ends
                ' complete.
                processStatusUpdater.OnProcessStatusUpdate(bo.ν(), 100)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.ί(), bo.δ(), ex.Message)

            Finally

                LockWindowUpdate(IntPtr.Zero)

                If Not _ReimportmentOfitemsDatatable Is Nothing Then
                    _ReimportmentOfitemsDatatable.Dispose()
                    _ReimportmentOfitemsDatatable = Nothing
                End If

            End Try

        End Sub

        ''' <summary>
        ''' Sends Update only for rows recorded in _changedRows whose current check differs from the
        ''' recorded one. Untouched rows and rows toggled back to their original state are left
        ''' alone.
        ''' </summary>
        Private Sub PopulateItemsToReimport()

            Try
                processStatusUpdater.OnProcessStatusUpdate(bo.α())
                processStatusUpdater.MarqueeStyle = True


                For Each row As DataGridViewRow In ItemsDataGridView.Rows

                    ' For example, a row with identifier 5 recorded as False and now True
                    ' qualifies; if it is now False again, it doesn't.
                    If _changedRows.ContainsKey(CInt(row.Cells(bo.Θ()).Value)) AndAlso Not _changedRows(CInt(row.Cells(bo.Θ()).Value)) = row.Cells(bo.Ζ()).Value Then

                        _taskSettings.ReimportItems.Update(Boolean.Parse(row.Cells(bo.Ζ()).Value.ToString()), row.Cells(bo.Θ()).Value.ToString(), row.Cells(bo.Λ()).Value.ToString, row.Cells(bo.Κ()).Value.ToString)

                    End If

                Next

                ' Marks the table's rows as unchanged after the updates above.
                _taskSettings.ReimportItems.ReimportTable.AcceptChanges() ' Accepted the Changes

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.ί(), bo.β(), ex.Message)

            Finally
                processStatusUpdater.MarqueeStyle = False
            End Try

        End Sub

        Private Sub ShowSelectFailedItemsDialog(ByVal selectedSourceIndex As String, ByVal sourcePath As String, ByVal destinationPath As String, ByVal completed As String, ByVal errors As String, ByVal uncomplete As String)

            ' The dialog is modal and is disposed when it closes.
            Using dialog As New SelectFailedItemsDialog(_taskType, _taskSettings, selectedSourceIndex, sourcePath, destinationPath, completed, errors, uncomplete)
                dialog.ShowDialog()
            End Using

        End Sub

        ''' <summary>
        ''' Stops at the first ticked row, so the counter is only ever 0 or 1. A cell value that
        ''' can't be parsed, including an empty one, ends the scan with a logged error and False.
        ''' </summary>
        Private Function HasAnyOneActivityChecked() As Boolean
            Dim isCoulmnChecked As Boolean = False
            Dim activecheckvalue As Integer = 0
            Try
                For Each row As DataGridViewRow In ItemsDataGridView.Rows
                    If Boolean.Parse(row.Cells(bo.Ζ()).Value.ToString()) Then
                        activecheckvalue += 1
                        Exit For
                    End If

                Next

                isCoulmnChecked = activecheckvalue > 0
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.ί(), bo.ΰ(), ex.Message)

            End Try

            Return isCoulmnChecked
        End Function

        ''' <summary>
        ''' Besides answering, this sets _hasAnyOneUnChecked when it finds an unchecked row;
        ''' SelectAll_CheckedChanged relies on that flag.
        ''' </summary>
        Private Function HasAnyOneActivityUnChecked() As Boolean
            Dim isCoulmnChecked As Boolean = False
            Dim activecheckvalue As Integer = 0
            Try
                For Each row As DataGridViewRow In ItemsDataGridView.Rows

                    If Not Boolean.Parse(row.Cells(bo.Ζ()).Value.ToString()) Then
                        activecheckvalue += 1
                        _hasAnyOneUnChecked = True
                        Exit For
                    End If

                Next

                isCoulmnChecked = activecheckvalue > 0
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.ί(), bo.ΰ(), ex.Message)

            End Try

            Return isCoulmnChecked
        End Function

        ''' <summary>
        ''' Scales the resource bitmap to the system small-icon size with bicubic interpolation,
        ''' then turns it into an icon. Clone gives the returned Icon its own copy, so the temporary
        ''' handle can be destroyed in Finally.
        ''' </summary>
        Private Function ResizeIcon() As Icon

            Dim iconSize As Size = SystemInformation.SmallIconSize

            Using newBmp As New Bitmap(iconSize.Width, iconSize.Height)
                Using g As Graphics = Graphics.FromImage(newBmp)
                    Using srcBmp As Bitmap = My.Resources.ITAGNDA

                        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                        g.DrawImage(srcBmp, New Rectangle(Point.Empty, iconSize))
                    End Using
                End Using
                ' GetHicon creates a new icon handle that this method must release itself.
                Dim hIcon As IntPtr = newBmp.GetHicon()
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

        Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

#End Region

#Region " Grid Methods "

        ''' <summary>
        ''' Builds the row with its cells off the grid, then adds it through Invoke on the grid's
        ''' thread. Any failure is swallowed, so that row is simply missing.
        ''' </summary>
        Private Sub AddRow(ByVal contentGridView As DataGridView, ByVal values() As Object)

            Try

                Dim dataGridViewRow As New DataGridViewRow
                dataGridViewRow.CreateCells(contentGridView, values)

                ' Cell 3 holds the icon or Nothing; a NullValue of Nothing keeps rows without an
                ' icon blank.
                dataGridViewRow.Cells(3).Style.NullValue = Nothing
                dataGridViewRow.Cells(3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {dataGridViewRow})

            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Same as AddRow but without image-cell styling, for the single placeholder row.
        ''' </summary>
        Private Sub AddEmptyRow(ByVal contentGridView As DataGridView, ByVal values() As Object)

            Try
                Dim dataGridViewRow As New DataGridViewRow
                dataGridViewRow.CreateCells(contentGridView, values)
                contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {dataGridViewRow})

            Catch ex As Exception
            End Try

        End Sub

        Private Sub ClearRows(ByVal contentGridView As DataGridView)

            ' Clearing goes through Invoke, like adding rows, so it runs on the grid's thread.
            contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))

        End Sub

        ''' <summary>
        ''' Chooses the cell template from ColumnType: check-box and image columns are centred and
        ''' can't be resized, and check-box columns are 30 px wide. The column is added through
        ''' Invoke.
        ''' </summary>
        Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal name As String, ByVal caption As String, ByVal type As ColumnType, Optional ByVal visible As Boolean = True)
            Dim column As New DataGridViewColumn()

            If type = ColumnType.Checked Then
                column.CellTemplate = New DataGridViewCheckBoxCell()
                column.DefaultCellStyle.NullValue = Nothing
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                column.Resizable = DataGridViewTriState.False
                column.Width = 30
            ElseIf type = ColumnType.Image Then
                Dim imageCell As New DataGridViewImageCell()
                ' Image cells treat their value as an Icon, matching the icon objects put in cell
                ' 3.
                imageCell.ValueIsIcon = True
                column.CellTemplate = imageCell
                column.DefaultCellStyle.NullValue = Nothing
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                column.Resizable = DataGridViewTriState.False
            Else
                column.CellTemplate = New DataGridViewTextBoxCell()
            End If

            column.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            column.Name = name
            column.HeaderText = caption
            column.Visible = visible
            Dim columnIndex As Integer = CInt(contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), New Object() {column}))
        End Sub

        Private Delegate Sub GeneralMethodCallBack()
        Private Delegate Sub GridViewMethodCallBack(ByVal contentGridView As DataGridView)
        Private Delegate Sub SortGridViewCallBack(ByVal contentGridView As DataGridView)
        ''' <summary>
        ''' These signatures match Columns.Add and Rows.Add for a single item, which return the new
        ''' index, so Invoke can call them directly.
        ''' </summary>
        Private Delegate Function AddGridViewColumnCallBack(ByVal column As DataGridViewColumn) As Integer
        Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer
        Private Delegate Sub ClearGridCallBack()
        Private Delegate Sub AddGriViewControlCallBack(ByVal control As Object)
        ''' <summary>
        ''' Selects the cell template used in AddColumn.
        ''' </summary>
        Public Enum ColumnType
            Normal
            Checked
            Image
        End Enum

#End Region

    End Class

End Namespace
