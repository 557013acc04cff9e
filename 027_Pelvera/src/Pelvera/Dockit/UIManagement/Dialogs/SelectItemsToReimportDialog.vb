' Shows the task's reimport items in a checkbox grid so the user can choose which to reimport,
' then writes each row's choice back to the task settings. Loading starts from the Shown handler:
' processStatusUpdater raises ProcessStart for _startProcessName, and that handler runs
' LoadItemsToReimportIntoDataGridView. The load builds the columns and rows through AddColumn and
' AddRow, which add to the grid only through Invoke. The cancel handler and the load loop share
' _cancelLoad, and on OK the grid's Select cells are read back with Boolean.Parse.
Imports Pelvera.Dockit.Importing
Imports Pelvera.DMS
Imports Pelvera.Windows.Application.Logging
Imports System.ComponentModel
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.Dockit.UIManagement.Dialogs
Friend Class SelectItemsToReimportDialog

#Region "Declarations"

    ''' <summary>
    ''' Compared with TaskTypeExport and TaskTypePromote to choose which row layout the load builds.
    ''' </summary>
    Private _taskType As String = ""
    Private _activityErrorsPath As String = ""
    Private _includeAllErrorActivity As Boolean = False

    ''' <summary>
    ''' Supplies the ReimportTable the grid is filled from, receives the selections in
    ''' PopulateItemsToReimport, and decides whether the move button is shown.
    ''' </summary>
    Private _taskSettings As Model.TaskSettings = Nothing

    ''' <summary>
    ''' Built once in the constructor, placed in the image column of rows with a positive attempt
    ''' count, and released in the Disposed handler.
    ''' </summary>
    Private _icon As Icon = Nothing

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Chooses the cell template AddColumn gives a column.
    ''' </summary>
    Public Enum ColumnType
        Normal = 0
        Checked = 1
        Image = 2
    End Enum

    ''' <summary>
    ''' Only stores the arguments and builds the icon; the rows are loaded later, once the dialog is
    ''' shown.
    ''' </summary>
    Public Sub New(ByVal taskType As String, ByVal settings As Model.TaskSettings, ByVal titleText As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        _taskType = taskType
        _taskSettings = settings

        TitleLabel.Text = titleText

        _icon = ResizeIcon()

    End Sub

#End Region

#Region "Private sub"

    ''' <summary>
    ''' Row values are matched to cells by position, not by name, so each AddRow array must follow
    ''' the order of these twelve AddColumn calls. The description and name columns are hidden but
    ''' are still read back on OK.
    ''' </summary>
    Private Sub LoadItemsToReimportIntoDataGridView()

        Dim table As DataTable = _taskSettings.ReimportItems.ReimportTable
        Try
            AddColumn(ReimportContentGridView, ColumnSerialNumber, SerialNumberHeading, ColumnType.Normal)
            AddColumn(ReimportContentGridView, ColumnActivityDescription, "", ColumnType.Normal, False)
            AddColumn(ReimportContentGridView, ColumnSelect, "", ColumnType.Checked)

            AddColumn(ReimportContentGridView, ColumnErrorStatusImage, "", ColumnType.Image)
            AddColumn(ReimportContentGridView, ColumnItemSource, ToReimportDescription, ColumnType.Normal)
            AddColumn(ReimportContentGridView, ColumnActivityName, "", ColumnType.Normal, False)
            AddColumn(ReimportContentGridView, ColumnDimension, ColumnTypeItemSource, ColumnType.Normal)
            AddColumn(ReimportContentGridView, ColumnAttempts, ColumnAttempts, ColumnType.Normal)
            AddColumn(ReimportContentGridView, ColumnActivityDuration, ColumnActivityDuration, ColumnType.Normal)
            AddColumn(ReimportContentGridView, ColumnDate, ColumnDate, ColumnType.Normal)
            AddColumn(ReimportContentGridView, ColumnStatus, TypeHeading, ColumnType.Normal)
            AddColumn(ReimportContentGridView, ImportActivitySenderType, ImportActivitySenderType, ColumnType.Normal)

            ' Paired with EndUpdate and LockWindowUpdate(IntPtr.Zero) in the Finally block, so the
            ' grid is released even when loading fails.
            GridView.LockWindowUpdate(ReimportContentGridView.Handle)
            GridView.BeginUpdate(ReimportContentGridView)

            ' ProcessStart turns cancelling off, and it is turned back on only here, after all
            ' columns exist.
            processStatusUpdater.CanCancel = True

            Dim processCounter As Integer = 0

            Dim processCount As Integer = table.Rows.Count
            Dim sNum As String = String.Empty
            Dim chkColumn As String = String.Empty
            Dim activityDescrip As String = String.Empty

            Dim under As String = String.Empty
            Dim errorDescrip As String = String.Empty
            Dim dimension As String = String.Empty
            Dim duration As String = String.Empty
            Dim attempts As String = String.Empty
            Dim activityDate As String = String.Empty
            Dim status As String = String.Empty
            Dim activityInfo As String = String.Empty

            Dim ActivityStatus As Boolean = False

            ' An empty table gives one placeholder row whose first three cells hold False, an
            ' empty text and NoActivityFoundKey.
            If processCount > 0 Then
                For Each dr As DataRow In table.Rows

                    ' An exception in one row is logged, that row is left out and the progress
                    ' counter does not advance for it.
                    Try

                        If _taskType = TaskTypeExport OrElse _taskType = TaskTypePromote Then

                            ReimportContentGridView.Columns(ColumnItemSource).Visible = False

                            ' TryParse accepts padded or leading-zero digits, so "007" gives "7",
                            ' while text that does not parse gives "0". A DBNull leaves sNum
                            ' holding the previous row's value.
                            If dr.Item(ColumnSerialNumber) IsNot DBNull.Value Then
                                Dim theValue As String = CStr(dr.Item(ColumnSerialNumber))
                                Dim rValue As Integer = 0
                                Integer.TryParse(theValue, rValue)
                                sNum = CStr(rValue)
                            End If
                            ' A missing selection counts as checked, so CStr(True) stores "True",
                            ' which Boolean.Parse reads back later.
                            chkColumn = CStr(IIf(dr.Item(ColumnSelect) Is DBNull.Value, True, dr.Item(ColumnSelect)))
                            activityDescrip = CStr(dr.Item(ColumnLocation))

                            ' The five values fill, in order, the serial, description, select,
                            ' image and item-source cells, and every later cell keeps its default.
                            errorDescrip = CStr(IIf(dr.Item(ColumnErrorOccurred) Is DBNull.Value, "", dr.Item(ColumnErrorOccurred)))

                            AddRow(ReimportContentGridView, New Object() {sNum, activityDescrip, chkColumn, "", errorDescrip}, ActivityAddedBackColor)
                        Else

                            ' Here every field goes through CStr, so a DBNull in any of them
                            ' throws. The per-row Catch then skips that row.
                            sNum = CStr(dr.Item(ColumnSerialNumber))
                            activityDescrip = CStr(dr.Item(ColumnActivityDescription))
                            chkColumn = CStr(dr.Item(ColumnSelect))

                            under = CStr(dr.Item(ColumnUnder))
                            errorDescrip = CStr(dr.Item(ColumnErrorOccurred))

                            dimension = CStr(dr.Item(ColumnDimension))
                            attempts = CStr(dr.Item(ColumnAttempts))
                            duration = CStr(dr.Item(ColumnActivityDuration))
                            activityDate = CStr(dr.Item(ColumnActivityDate))
                            status = CStr(dr.Item(ColumnActivityStatus))
                            activityInfo = CStr(dr.Item(ImportActivitySenderType))

                            ' The attempt text is parsed with the current culture: "2" shows the
                            ' icon and "0" leaves the cell empty, while text that is not numeric
                            ' skips the row.
                            ActivityStatus = Double.Parse(attempts) > 0

                            AddRow(ReimportContentGridView, New Object() {sNum, activityDescrip, chkColumn, If(ActivityStatus, _icon, Nothing), under, errorDescrip, dimension, attempts, duration, activityDate, status, activityInfo}, ActivityAddedBackColor)
                        End If

                        processCounter += 1
                        ' VB's / is floating division, so after 1 of 3 rows the value is
                        ' CInt(33.33), which is 33, and after 3 of 12 rows it is 25.
                        processStatusUpdater.OnProcessStatusUpdate(ProgressKey, CInt((processCounter / processCount) * 100))

                        ' _cancelLoad is raised by the ProcessCancel handler and checked only
                        ' after a row is added, so rows already shown stay in the grid.
                        If _cancelLoad = True Then
                            Exit For
                        End If

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(MeName, _MethodName, ex.Message)
                    End Try
                Next
            Else
                AddRow(ReimportContentGridView, New Object() {False, "", NoActivityFoundKey}, ActivityAddedBackColor)
            End If

            ' Also reported after a cancel or an empty table, so the progress always ends at 100.
            processStatusUpdater.OnProcessStatusUpdate(ProgressKey, 100)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MeName, _MethodName, ex.Message)
        Finally
            GridView.EndUpdate(ReimportContentGridView)
            GridView.LockWindowUpdate(IntPtr.Zero)
            ' The settings' ReimportTable is disposed once its rows have been copied into the
            ' grid.
            If table IsNot Nothing Then
                table.Dispose()
                table = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only after every grid row has been passed to ReimportItems.Update.
    ''' OK_Button_Click closes the dialog only on True.
    ''' </summary>
    Private Function PopulateItemsToReimport() As Boolean
        Try
            For Each row As DataGridViewRow In ReimportContentGridView.Rows
                ' Each item is matched by description, name and item source. Boolean.Parse needs
                ' the text True or False, and one failing row stops the loop, leaving earlier rows
                ' already updated; the failure is logged and shown, and False keeps the dialog open.
                _taskSettings.ReimportItems.Update(Boolean.Parse(row.Cells(ColumnSelect).Value.ToString()), row.Cells(ColumnActivityDescription).Value.ToString(), row.Cells(ColumnActivityName).Value.ToString(), row.Cells(ColumnItemSource).Value.ToString())
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MeName, _PopulateReimportMethodName, ex.Message)
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
        Return True
    End Function

    Private Function HasAnyOneActivityChecked() As Boolean
        Dim hasAnyChecked As Boolean = False
        Dim checkedCount As Integer = 0
        Try
            ' The grid is sorted by the serial column before the scan, and the new order stays on
            ' screen. The cells hold strings, so descending order puts "9" ahead of "10".
            ReimportContentGridView.Sort(ReimportContentGridView.Columns(0), ListSortDirection.Descending)
            For Each row As DataGridViewRow In ReimportContentGridView.Rows
                ' The scan stops at the first checked row, so checkedCount is only ever 0 or 1. A
                ' cell that Boolean.Parse rejects ends in the Catch and gives False.
                If (Boolean.Parse(row.Cells(ColumnSelect).Value.ToString())) Then
                    checkedCount += 1
                    Exit For
                End If
            Next
            hasAnyChecked = If(checkedCount > 0, True, False)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MeName, _HasAnyOneMethodName, ex.Message)
        End Try
        Return hasAnyChecked
    End Function

    ''' <summary>
    ''' Returns True as soon as one row is unchecked. A parse failure is logged and gives False,
    ''' which callers treat as every row being checked.
    ''' </summary>
    Private Function HasAnyOneActivityUnChecked() As Boolean
        Dim hasAnyUnChecked As Boolean = False
        Dim unCheckedCount As Integer = 0
        Try
            For Each row As DataGridViewRow In ReimportContentGridView.Rows
                If (Not Boolean.Parse(row.Cells(ColumnSelect).Value.ToString())) Then
                    unCheckedCount += 1
                    Exit For
                End If
            Next
            hasAnyUnChecked = If(unCheckedCount > 0, True, False)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MeName, _HasAnyOneMethodName, ex.Message)
        End Try
        Return hasAnyUnChecked
    End Function

    ''' <summary>
    ''' Scales the resource bitmap to the system small-icon size with bicubic filtering and turns it
    ''' into an icon handle. The bitmap can be disposed right after GetHicon because the handle
    ''' stands on its own.
    ''' </summary>
    Private Function ResizeIcon() As Icon
        Dim size As Size = SystemInformation.SmallIconSize
        Dim resizedBitmap As New Bitmap(size.Width, size.Height)
        Using g As Graphics = Graphics.FromImage(resizedBitmap)
            Dim bitmap As Bitmap = My.Resources.ITAGNDA
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(bitmap, New Rectangle(Point.Empty, size))
        End Using
        ' Icon.FromHandle does not own this handle, so Icon.Dispose does not free it; the Disposed
        ' handler frees it with DestroyIcon.
        Dim hIcon As IntPtr = resizedBitmap.GetHicon()
        resizedBitmap.Dispose()
        Return Icon.FromHandle(hIcon)
    End Function

    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    Private Sub SelectItemsToReimportDialog_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed
        If _icon IsNot Nothing Then
            ' The handle must be read before Dispose, because reading Icon.Handle on a disposed
            ' icon throws.
            Dim hIcon As IntPtr = _icon.Handle
            _icon.Dispose()
            Try
                DestroyIcon(hIcon)
            Catch ex As DllNotFoundException
                ' Without user32 (Mono) the handle is not a user32 icon and is left as it is.
            Catch ex As EntryPointNotFoundException
            End Try
            _icon = Nothing
        End If
    End Sub

#End Region

#Region "EventHandlers"

    ''' <summary>
    ''' At least one row must be checked. If writing the selections fails, the dialog stays open
    ''' with its DialogResult unchanged.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If HasAnyOneActivityChecked() Then
            If Not PopulateItemsToReimport() Then Return
            DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show(ShouldCheckAnyOneActivityKey, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Closes without calling PopulateItemsToReimport, so ReimportItems keeps its earlier
    ''' selections.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SelectItemsToReimportDialog_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' The move button is shown only for reimport tasks whose type is not export.
        MoveOptionButton.Visible = _taskSettings.IsTaskReimport And _taskSettings.TaskType <> TaskTypeExport

        ' Raises ProcessStart with _startProcessName, which is the one name that handler loads
        ' rows for.
        processStatusUpdater.StartProcess(Me, _startProcessName, Nothing)

        ReimportContentGridView.Columns(ColumnSerialNumber).Width = 50
        ' These widths replace the 30 pixels AddColumn gave the select and image columns.
        ReimportContentGridView.Columns(ColumnSelect).Width = 40
        ReimportContentGridView.Columns(ColumnErrorStatusImage).Width = 40
        ReimportContentGridView.Columns(ColumnItemSource).Width = 160
        ReimportContentGridView.Columns(ColumnSelect).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ReimportContentGridView.Columns(ColumnErrorStatusImage).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' The box is checked only when no row is unchecked. Setting it to True raises
        ' CheckedChanged, which writes CheckedValue to every row, while setting an unchecked box
        ' to False raises nothing.
        SelectAllCheckBox.Checked = Not HasAnyOneActivityUnChecked()
    End Sub

    Private Sub MoveOptionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveOptionButton.Click
        ' The move dialog gets the same settings object, and its result is not read here.
        Dim moveOptionDialog As New MoveItemsDialog(_taskSettings)
        moveOptionDialog.ShowDialog()
    End Sub

    Private Sub ReimportContentGridView_CellMouseMove(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ReimportContentGridView.CellMouseMove
        Try
            ' Index -1 is the row-header column, where the cursor is left as it is.
            If e.ColumnIndex <> -1 Then
                Dim colIndex As DataGridViewColumn = ReimportContentGridView.Columns(e.ColumnIndex)
                Dim cell As DataGridViewCell = ReimportContentGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
                ' Any non-Nothing value gets the hand cursor, including the empty text export rows
                ' put in the image cell.
                If colIndex.CellType Is GetType(DataGridViewImageCell) AndAlso cell.Value IsNot Nothing Then
                    ' e.Location is relative to the cell, so only its top-left point (0,0) falls
                    ' through to the default cursor.
                    If Not e.Location.IsEmpty Then
                        ReimportContentGridView.Cursor = Cursors.Hand
                        Exit Sub
                    End If
                End If
                ReimportContentGridView.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(CellMouseMoveClassName, CellMouseMoveMethod, ex.Message)
        End Try
    End Sub

    Private Sub SelectAllCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles SelectAllCheckBox.CheckedChanged
        ' Checking the box writes CheckedValue to every row. These values are read back later with
        ' Boolean.Parse by the checks and by PopulateItemsToReimport.
        If SelectAllCheckBox.Checked Then
            For Each row As DataGridViewRow In ReimportContentGridView.Rows
                row.Cells(ColumnSelect).Value = CheckedValue
            Next
        Else
            ' Unchecking clears the rows only when every row is checked, so clearing the box after
            ' one row was unchecked by hand leaves the rest as they are.
            If Not HasAnyOneActivityUnChecked() Then
                For Each row As DataGridViewRow In ReimportContentGridView.Rows
                    row.Cells(ColumnSelect).Value = UncheckedValue
                Next
            End If
        End If
    End Sub

#End Region

#Region "Background Task"

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive its ProcessStart and ProcessCancel
    ''' events.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True, ProcessStartThreadUsage.BackgroundThread)
    Private processCount As Integer
    Private processIndex As Integer
    ''' <summary>
    ''' Written by ProcessCancel and read by the load loop after each row. ProcessStart resets it to
    ''' False before every load.
    ''' </summary>
    Private _cancelLoad As Boolean = False

    ''' <summary>
    ''' Turns cancelling off until the load has added its columns, then dispatches by process name.
    ''' Any other name does nothing.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(sender As Object, e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        _cancelLoad = False
        processStatusUpdater.CanCancel = False
        Dim processName As String = e.ProcessName
        Select Case processName
            Case _startProcessName
                LoadItemsToReimportIntoDataGridView()
        End Select
    End Sub

    ''' <summary>
    ''' Only raises the flag, so the load loop stops after its current row.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessCancel(sender As Object, e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        _cancelLoad = True
        e.Cancel = False
    End Sub

#End Region

#Region "GridView implementation"

    ''' <summary>
    ''' Add row for GridView
    ''' </summary>
    Private Sub AddRow(ByVal contentGridView As DataGridView, ByVal values() As Object, Optional ByVal rowBackColor As String = "White", Optional ByVal boldFont As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleLeft)
        ' The row is built off the grid: CreateCells copies the grid's column templates and fills
        ' values by position, leaving trailing cells at their defaults. Only the final Rows.Add
        ' runs through Invoke on the grid's thread.
        Dim tempRow As New DataGridViewRow()
        tempRow.CreateCells(contentGridView, values)
        If boldFont Then
            tempRow.DefaultCellStyle.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Bold)
        End If
        If contentGridView.Columns.Contains(ColumnErrorStatusImage) Then
            Dim imageColumnIndex As Object = contentGridView.Columns(ColumnErrorStatusImage).Index
            tempRow.Cells(imageColumnIndex).ImageLayout.Alignment = DataGridViewContentAlignment.MiddleCenter
        End If
        ' Applied to the whole row, so each cell that sets no alignment of its own uses this one.
        tempRow.DefaultCellStyle.Alignment = alignment
        contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), tempRow)
    End Sub

    Private Sub ClearRows(ByVal contentGridView As DataGridView)
        contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))
    End Sub

    ''' <summary>
    ''' Checkbox and image columns get a fixed, non-resizable width of 30 pixels. Their NullValue is
    ''' set to Nothing so that empty cells draw nothing.
    ''' </summary>
    Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal name As String, ByVal caption As String, ByVal type As ColumnType, Optional ByVal visible As Boolean = True)
        Dim column As New DataGridViewColumn

        If (type = ColumnType.Checked) Then
            column.CellTemplate = New DataGridViewCheckBoxCell()
            column.DefaultCellStyle.NullValue = Nothing
            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            column.Resizable = DataGridViewTriState.False
            column.Width = 30
        ElseIf type = ColumnType.Image Then
            Dim imageCell = New DataGridViewImageCell()
            ' Makes the cell treat its value as an Icon, matching the _icon placed in it by the
            ' load.
            imageCell.ValueIsIcon = True
            column.CellTemplate = imageCell
            column.DefaultCellStyle.NullValue = Nothing
            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            column.Resizable = DataGridViewTriState.False
            column.Width = 30
        Else
            column.CellTemplate = New DataGridViewTextBoxCell()
        End If

        ' Turning auto-sizing off keeps the widths set here and in the Shown handler.
        column.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        column.Name = name
        column.HeaderText = caption
        column.Visible = visible
        ' Columns.Add runs on the grid's thread through Invoke, just as AddRow does with Rows.Add.
        contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), column)
    End Sub

#Region "Invoke Methods"

    Private Delegate Sub GridViewMethodCallBack(ByVal contentGridView As DataGridView)
    Private Delegate Sub GeneralMethodCallBack()
    ''' <summary>
    ''' These two signatures match Columns.Add(column) and Rows.Add(row), which both return the new
    ''' index, so the methods can be bound with AddressOf for Invoke.
    ''' </summary>
    Private Delegate Function AddGridViewColumnCallBack(ByVal column As DataGridViewColumn) As Integer
    Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer
    Private Delegate Sub ClearGridCallBack()

#End Region

#End Region

End Class
End Namespace
