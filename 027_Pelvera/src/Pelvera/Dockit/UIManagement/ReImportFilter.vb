' A Windows Forms dialog lets the user choose which items of an earlier task run to re-import,
' then writes that choice and the task's activity file back into the task settings. The
' constructor prepares the row icon and the optional validation panel. The Load handler derives
' the re-import file names from the history folder, lays out the grid and starts the "Load Items
' to Re-Import" process, whose ProcessStart handler fills the grid from the settings' re-import
' table. Checkbox clicks and the header SelectAll box record each row's original include state in
' _changedRows. Save runs the "Populate Re-Import Items" process so only rows whose state really
' changed are written back, then copies the activity CSV and saves. Grid changes go through Invoke
' so they reach the grid on its own thread, whichever thread the process handlers run on.
Imports System.Windows.Forms
Imports Pelvera.Dockit.Importing.Model
Imports System.IO
Imports System.Xml
Imports Pelvera.DMS
Imports Pelvera.Dockit.UIManagement
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports System.Threading
Imports System.Linq
Imports System.Runtime.InteropServices

Namespace Pelvera.Dockit.UIManagement

Public Class ReImportFilter

#Region "DgvMethodCallBacks"

    Private Delegate Sub AddGriViewControlCallBack(ByVal control As Object)

    Private Delegate Sub GridViewMethodCallBack(ByVal contentGridView As DataGridView)

    Private Delegate Sub SortGridViewCallBack(ByVal contentGridView As DataGridView)

    Private Delegate Sub GeneralMethodCallBack()

    ''' <summary>
    ''' The signature matches Columns.Add, which returns the new column's index, so AddressOf can
    ''' bind the grid's own Add method and hand it to Control.Invoke.
    ''' </summary>
    Private Delegate Function AddGridViewColumnCallBack(ByVal column As DataGridViewColumn) As Integer

    ''' <summary>
    ''' The signature matches Rows.Add, which returns the new row's index, so AddRow and AddEmptyRow
    ''' can marshal the add through Invoke.
    ''' </summary>
    Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer

    ''' <summary>
    ''' Matches Rows.Clear, so ClearRows can marshal the clear through Invoke.
    ''' </summary>
    Private Delegate Sub ClearGridCallBack()

#End Region

    ''' <summary>
    ''' Chooses the cell template that AddColumn builds: a fixed-width checkbox, an icon image or
    ''' plain text.
    ''' </summary>
    Enum ColumnType
        Normal
        [Checked]
        Image
    End Enum

    ''' <summary>
    ''' History folder passed to the constructor. Load appends a separator and derives the item XML
    ''' and activity CSV paths from it, so Save relies on Load having run first.
    ''' </summary>
    Private _activityErrorsFilePath As String = String.Empty
    Private _taskSettings As TaskSettings
    Private _taskType As String = String.Empty
    Private _readerSettings As XmlReaderSettings
    Private _isEnabled As Boolean = False
    Private _isTimeStampFolderCreation As Boolean = False
    Private _targetLocation As String = String.Empty
    ''' <summary>
    ''' Small copy of the resource icon shown in the view column. Its unmanaged handle is destroyed
    ''' in the Disposed handler.
    ''' </summary>
    Private _icon As Drawing.Icon = Nothing
    ''' <summary>
    ''' Keyed by a row's index cell. It holds the include value the row had before its first toggle,
    ''' and later toggles keep that first value for PopulateItemsToReimport to compare against.
    ''' </summary>
    Private _changedRows As New Dictionary(Of Integer, Boolean)

#Region "ValidationSourceRead"
    ''' <summary>
    ''' Results of the last validation run, filled either from the saved settings in LoadValidation
    ''' or from the validation dialog in cmdValidation_Click.
    ''' </summary>
    Private _taskName As String
    Private _startTime As String
    Private _endTime As String
    Private _remarks As String
    Private _historyPath As String
    Private _elaspedTime As TimeSpan
    ''' <summary>
    ''' Number of rows in the re-import table, set during loading and shown in the NoOfItems label.
    ''' </summary>
    Private ItemsCount As Integer

#End Region

    ''' <summary>
    ''' Order matters: the form is centred at its designer height, then shrunk by the hidden panel's
    ''' height. LoadValidation adds that height back only when a previous validation run exists.
    ''' </summary>
    Sub New(settings As TaskSettings, HistoryPath As String)
        InitializeComponent()
        _taskSettings = settings
        _taskType = _taskSettings.TaskType
        _icon = ResizeIcon()
        _readerSettings = New XmlReaderSettings
        _readerSettings.IgnoreComments = True
        _readerSettings.IgnoreProcessingInstructions = True
        _readerSettings.IgnoreWhitespace = True
        _activityErrorsFilePath = HistoryPath
        CenterMe()
        Me.Height = Me.Height - ViewResultPanel.Height
        ViewResultPanel.Visible = False
        cmdViewResult.Visible = False
        ViewResultLabel.Visible = False
        LastValidationLabel.Visible = False
        LoadValidation()
    End Sub

    ''' <summary>
    ''' Runs after the constructor, so the paths and column layout set here are in place before
    ''' items load and before Save can run.
    ''' </summary>
    Private Sub ReImportFilterForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            GridView.LockWindowUpdate(IntPtr.Zero)
            Me.Refresh()

            ' With the separator appended, the file names below can be joined directly to the
            ' folder.
            _activityErrorsFilePath += "\"
            _taskSettings.ReimportItemsFileName = _activityErrorsFilePath + "ItemDetails.xml"
            _taskSettings.ReimportActivityFileName = _activityErrorsFilePath + "\ReimportActivity.csv"
            _taskSettings.ReimportErrorActivityFileName = _activityErrorsFilePath + "\ReimportErrorActivity.csv"
            ItemsDataGridView.Columns("SerialColumn").Width = 45
            ItemsDataGridView.Columns("DoesIncludeColumn").Width = 40
            ItemsDataGridView.Columns("ViewIconColumn").Width = 70
            ItemsDataGridView.Columns("SettingsColumn").Width = 160
            ItemsDataGridView.Columns("DoesIncludeColumn").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ItemsDataGridView.Columns("ViewIconColumn").DefaultCellStyle.NullValue = Nothing
            ItemsDataGridView.Columns("ViewIconColumn").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ItemsDataGridView.Columns("TotalColumn").Width = 70
            ItemsDataGridView.Columns("Completed").Width = 65
            ItemsDataGridView.Columns("Errors").Width = 65
            ItemsDataGridView.Columns("UnprocessedColumn").Width = 65
            ItemsDataGridView.Columns("TotalSizeColumn").Width = 70

            ' Workspace-settings tasks show only serial, include and destination, filling the grid
            ' width. Every other type keeps the fixed widths set above.
            If (_taskType.Equals("ImportWorkspaceSettings") OrElse _taskType.Equals("ExportWorkspaceSettings")) Then
                ItemsDataGridView.Columns("SerialColumn").Width = 45
                ItemsDataGridView.Columns("DoesIncludeColumn").Width = 40
                ItemsDataGridView.Columns("ViewIconColumn").Visible = False
                ItemsDataGridView.Columns("SettingsColumn").Visible = False
                ItemsDataGridView.Columns("DoesIncludeColumn").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ItemsDataGridView.Columns("ViewIconColumn").DefaultCellStyle.NullValue = Nothing
                ItemsDataGridView.Columns("ViewIconColumn").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ItemsDataGridView.Columns("TotalColumn").Visible = False
                ItemsDataGridView.Columns("Completed").Visible = False
                ItemsDataGridView.Columns("Errors").Visible = False
                ItemsDataGridView.Columns("UnprocessedColumn").Visible = False
                ItemsDataGridView.Columns("TotalSizeColumn").Visible = False
                ItemsDataGridView.Columns("Destination").Visible = True
                ItemsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            End If

            ' Row index -1 asks for the header cell of column 2, the include column in AddRow's
            ' value order, so the SelectAll box sits over that header. Adding it to the grid's
            ' Controls makes it move and paint with the grid.
            Dim headerrect As Rectangle = ItemsDataGridView.GetCellDisplayRectangle(2, -1, False)
            SelectAll.Location = New Point(headerrect.Location.X + 5, headerrect.Location.Y + 8)
            ItemsDataGridView.Controls.Add(SelectAll)

            ' Raises ProcessStart with this name, which routes to
            ' LoadItemsToReimportIntoDataGridView.
            Me.processStatusUpdater.StartProcess(Me, "Load Items to Re-Import", Nothing)
            ' If this changes Checked, SelectAll_CheckedChanged runs. When a row is excluded, the
            ' flag is True and the handler's guard stops it from clearing every row; when none is
            ' excluded, it finds nothing to change.
            SelectAll.Checked = Not _hasAnyOneUnChecked
            NoOfItems.Text = "No of Items: " & ItemsCount
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportFilterForm_Load", "Re-import filters window", ex.Message)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Fills the grid in two stages. The first fetches the table under a marquee; the second clears
    ''' the grid and adds one row per table row with a progress percentage. If the fetch fails,
    ''' reimportTable stays Nothing and the second stage's access to its rows lands in its own
    ''' Catch, leaving the grid cleared and empty.
    ''' </summary>
    Private Sub LoadItemsToReimportIntoDataGridView()

        Dim reimportTable As DataTable
        Try
            processStatusUpdater.OnProcessStatusUpdate("Loading items, Please Wait..")
            processStatusUpdater.MarqueeStyle = True
            reimportTable = _taskSettings.ReimportItems.ReimportTable

        Catch ex As Exception
            Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(_moduleName, "PopulateReimportItems", "Failure in Loading Item(s) from Re-importing Items table. ", ex.Message)
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try

        Try
            ' Paired with the IntPtr.Zero call in Finally, so the lock taken on the grid handle
            ' here is released even when loading fails.
            GridView.LockWindowUpdate(ItemsDataGridView.Handle)

            ClearRows(ItemsDataGridView)
            processStatusUpdater.CanCancel = True
            Dim itemCounter As Integer = 0
            Dim table As DataTable = reimportTable
            Dim row As DataRowCollection = table.Rows
            Dim count As Integer = row.Count
            ' Counts every table row, including any left out when loading is cancelled.
            ItemsCount = row.Count

            If count > 0 Then
                For Each reimportRow As DataRow In row
                    Try
                        ' Remembers whether any row starts excluded, so Load can leave the
                        ' SelectAll box unchecked.
                        If (Not Convert.ToBoolean(reimportRow(_includeColumn)) AndAlso Not _hasAnyOneUnChecked) Then
                            _hasAnyOneUnChecked = True
                        End If
                        ' Values are in grid column order. The fourth value, the view icon, is
                        ' Nothing when both completed and errors read "--NA--", so only rows with
                        ' recorded results get a clickable icon.
                        AddRow(ItemsDataGridView, New Object() {reimportRow(_serialNoColumn), reimportRow(_indexColumn), reimportRow(_includeColumn), IIf(String.Equals(reimportRow(_completedColumn).ToString(), "--NA--") AndAlso String.Equals(reimportRow(_errorsColumn).ToString(), "--NA--"), Nothing, _icon), reimportRow(_settingsColumn), reimportRow(_DestinationColumn), reimportRow(_TotalColumn), reimportRow(_completedColumn), reimportRow(_errorsColumn), reimportRow(_unprocessedColumn), reimportRow(_sizeColumn)})
                        itemCounter += 1
                        ' Example: after the 3rd of 12 rows, the bar shows CInt(3 / 12 * 100) =
                        ' 25.
                        processStatusUpdater.OnProcessStatusUpdate("Loading items, Please Wait..", CInt((itemCounter / count) * 100))
                        ' Set by the cancel handler and checked after each row, so rows already
                        ' added stay in the grid.
                        If _cancelLoad Then
                            Exit For
                        End If
                    Catch ex As Exception
                        Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(_moduleName, "PopulateReimportItems", "Failure in Loading Item(s) from Re-importing Items table - for loop. ", ex.Message)
                    End Try
                Next
            Else
                ' A single value fills only the first column and serves as a placeholder message.
                AddEmptyRow(ItemsDataGridView, New Object() {"No Item(s) Available ..."})
            End If
            processStatusUpdater.OnProcessStatusUpdate("Loading items, Please Wait..", 100)

        Catch ex As Exception
            Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(_moduleName, "PopulateReimportItems", ex.Message)
        Finally
            GridView.LockWindowUpdate(IntPtr.Zero)
            ' Nothing here when the fetch in the first stage failed.
            If Not (reimportTable Is Nothing) Then
                reimportTable.Dispose()
                reimportTable = Nothing
            End If
            ' Restores fill sizing if the grid was left with no auto-size mode.
            If ItemsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None Then
                ItemsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes back only rows whose include state now differs from the value recorded before their
    ''' first toggle. Example: a row loaded as True and clicked twice is True again, equals its
    ''' recorded value and is skipped. Workspace-import tasks call Update without the settings
    ''' column, which is hidden for them.
    ''' </summary>
    Private Sub PopulateItemsToReimport()
        Try
            processStatusUpdater.OnProcessStatusUpdate("Populating items, Please Wait..")
            processStatusUpdater.MarqueeStyle = True
            For Each row As DataGridViewRow In ItemsDataGridView.Rows
                ' Not binds looser than =, so this reads as "the recorded value differs from the
                ' current cell value".
                If _changedRows.ContainsKey(row.Cells(_indexColumn).Value) AndAlso _
                Not _changedRows(row.Cells(_indexColumn).Value) = row.Cells(_includeColumn).Value Then
                    If _taskType <> "ImportWorkspaceSettings" Then
                        _taskSettings.ReimportItems.Update(Boolean.Parse(row.Cells(_includeColumn).Value.ToString), row.Cells(_indexColumn).Value.ToString, row.Cells("Destination").Value.ToString, row.Cells("SettingsColumn").Value.ToString)
                    Else
                        _taskSettings.ReimportItems.Update(Boolean.Parse(row.Cells(_includeColumn).Value.ToString), row.Cells(_indexColumn).Value.ToString, row.Cells("Destination").Value.ToString)

                    End If
                End If
            Next
            ' Marks all the updates above as accepted in the table before Save writes the items
            ' out.
            _taskSettings.ReimportItems.ReimportTable.AcceptChanges()
        Catch ex As Exception
            Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(_moduleName, "PopulateItemsToReImport", ex.Message)
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

    ''' <summary>
    ''' Opens the failed-items dialog modally for one row; the Using block disposes it once closed.
    ''' </summary>
    Private Sub ShowSelectFailedItemsDialog(ByVal selectedSourceIndex As String, ByVal sourcePath As String, ByVal destinationPath As String, ByVal completed As String, ByVal errors As String, ByVal uncomplete As String)
        Using dialog As New SelectFailedItemsDialog(_taskType, _taskSettings, selectedSourceIndex, sourcePath, destinationPath, completed, errors, uncomplete)
            dialog.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Stops at the first included row. Cells may hold Booleans or the "True"/"False" strings the
    ''' click handlers write, and ToString lets both parse. A cell that cannot be read, such as an
    ''' empty one, is logged, and the result is False.
    ''' </summary>
    Private Function HasAnyOneActivityChecked() As Boolean
        Dim hasAnyItemIncluded = False
        Dim isChecked = 0
        Try
            For Each row As DataGridViewRow In ItemsDataGridView.Rows
                If Boolean.Parse(row.Cells(_includeColumn).Value.ToString) Then
                    isChecked += 1
                    Exit For
                End If
            Next
            hasAnyItemIncluded = isChecked > 0

        Catch ex As Exception
            Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(_moduleName, "HasAnyOneActivityChecked", ex.Message)
        End Try
        Return hasAnyItemIncluded
    End Function

    ''' <summary>
    ''' Same scan, but for the first excluded row. It also sets _hasAnyOneUnChecked when it finds
    ''' one, but never clears it; clearing happens in SelectAll_CheckedChanged.
    ''' </summary>
    Private Function HasAnyOneActivityUnChecked() As Boolean
        Dim hasAnyItemIncluded = False
        Dim isChecked = 0
        Try
            For Each row As DataGridViewRow In ItemsDataGridView.Rows
                If Not Boolean.Parse(row.Cells(_includeColumn).Value.ToString) Then
                    isChecked += 1
                    _hasAnyOneUnChecked = True
                    Exit For
                End If
            Next
            hasAnyItemIncluded = isChecked > 0
        Catch ex As Exception
            Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(_moduleName, "HasAnyOneActivityChecked", ex.Message)
        End Try
        Return hasAnyItemIncluded
    End Function

    ''' <summary>
    ''' Scales the resource bitmap to the system small-icon size with bicubic interpolation and
    ''' turns it into an icon. GetHicon makes a separate unmanaged handle, so the bitmap can be
    ''' disposed at once. Icon.FromHandle does not own that handle, which is why the Disposed
    ''' handler calls DestroyIcon.
    ''' </summary>
    Private Function ResizeIcon() As Drawing.Icon
        Dim sz As Size = SystemInformation.SmallIconSize
        Dim smallIcon_Bitmap As Bitmap = New Bitmap(sz.Width, sz.Height)
        Using g As Graphics = Graphics.FromImage(smallIcon_Bitmap)
            Dim largeIcon_Bitmap As Bitmap = My.Resources.ITAGNDA
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(largeIcon_Bitmap, New Rectangle(Point.Empty, sz))
        End Using
        Dim hIcon As IntPtr = smallIcon_Bitmap.GetHicon()
        smallIcon_Bitmap.Dispose()
        Return Drawing.Icon.FromHandle(hIcon)
    End Function

    <DllImport("user32.dll")>
    Private Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' The handle is captured first because it is destroyed only after the managed Icon is
    ''' disposed.
    ''' </summary>
    Private Sub ReImportFilter_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        If _icon IsNot Nothing Then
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

    ''' <summary>
    ''' Builds the row on the calling thread, then marshals Rows.Add through Invoke. Cell 3 is the
    ''' view-icon cell; a Nothing NullValue shows a blank there instead of the image cell's default
    ''' missing-image picture. Any failure, including Invoke before the grid has a handle, drops the
    ''' row silently.
    ''' </summary>
    Private Sub AddRow(ByVal contentGridView As DataGridView, ByVal values() As Object)
        Try
            Dim row As DataGridViewRow = New DataGridViewRow()
            row.CreateCells(contentGridView, values)
            row.Cells(3).Style.NullValue = Nothing
            row.Cells(3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), row)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same as AddRow but without the image-cell styling, for the placeholder row.
    ''' </summary>
    Private Sub AddEmptyRow(ByVal contentGridView As DataGridView, ByVal values() As Object)
        Try
            Dim row As DataGridViewRow = New DataGridViewRow()
            row.CreateCells(contentGridView, values)
            contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), row)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears through Invoke so it works from whichever thread runs the load. Unlike AddRow,
    ''' failures here propagate to the caller's Catch.
    ''' </summary>
    Private Sub ClearRows(ByVal contentGridView As DataGridView)
        contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))
    End Sub

    ''' <summary>
    ''' Centres on the primary screen. The division is floating-point and converted back with
    ''' banker's rounding: a 1920-pixel screen and an 801-pixel form give 1119 / 2 = 559.5, placed
    ''' at 560.
    ''' </summary>
    Private Sub CenterMe()
        Dim screenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim screenHeight As Integer = Screen.PrimaryScreen.Bounds.Height
        Dim widthDiff As Integer = screenWidth - Width
        Dim heightDiff As Integer = screenHeight - Height
        Location = New Point(widthDiff / 2, heightDiff / 2)
    End Sub

    ''' <summary>
    ''' Builds a column whose cell template follows the type. Checkbox columns are 30 pixels wide
    ''' and fixed; image columns take Icon values such as _icon and show a blank when empty. Each
    ''' column opts out of auto-sizing and is added through Invoke.
    ''' </summary>
    Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal name As String, ByVal caption As String, ByVal type As ColumnType, Optional ByVal visible As Boolean = True)
        Dim newColumn As DataGridViewColumn = New DataGridViewColumn()
        If type = ColumnType.Checked Then
            newColumn.CellTemplate = New DataGridViewCheckBoxCell
            newColumn.DefaultCellStyle.NullValue = Nothing
            newColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            newColumn.Resizable = DataGridViewTriState.[False]
            newColumn.Width = 30
        ElseIf type = ColumnType.Image Then
            Dim imageCell As DataGridViewImageCell = New DataGridViewImageCell()
            imageCell.ValueIsIcon = True
            newColumn.CellTemplate = imageCell
            newColumn.DefaultCellStyle.NullValue = Nothing
            newColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            newColumn.Resizable = DataGridViewTriState.[False]
        Else
            newColumn.CellTemplate = New DataGridViewTextBoxCell
        End If
        newColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        newColumn.Name = name
        newColumn.HeaderText = caption
        newColumn.Visible = visible
        contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), newColumn)
    End Sub

    ''' <summary>
    ''' Proceeds only when the table has rows and at least one row is included; otherwise it
    ''' explains and returns False. It then writes changed rows back, marks the settings as a
    ''' re-import, copies the activity CSV into the settings folder, and saves the items and then
    ''' the settings. Any exception shows a message and returns False, so the dialog stays open.
    ''' </summary>
    Public Function Save() As Boolean
        Try
            If _taskSettings.ReimportItems.ReimportTable.Rows.Count = 0 Then
                MessageBox.Show("There are no activities to re-import. Please select another filter file, re-filter the tasks and try re-importing.", "Re-Import Filter", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            Else
                If HasAnyOneActivityChecked() Then
                    ' Raises ProcessStart, which runs PopulateItemsToReimport.
                    Me.processStatusUpdater.StartProcess(Me, "Populate Re-Import Items", Nothing)
                Else
                    MessageBox.Show("There are no activities to re-import. Please select another filter file, re-filter the tasks and try re-importing.", "Re-Import Filter", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
            End If
            If Not Directory.Exists(_taskSettings.TaskSettingsFolderPath) Then
                Directory.CreateDirectory(_taskSettings.TaskSettingsFolderPath)
            End If

            _taskSettings.IsTaskReimport = True

            _taskSettings.CreatedThroughReimportFeature = True

            _taskSettings.ReimportItems.ReimportItemPath = _taskSettings.TaskSettingsReimportCSVFile
            ' Workspace-import tasks carry the error activity file; all other types carry the full
            ' activity file. The old copy is deleted first because File.Copy with overwrite False
            ' throws when the target exists. If that delete fails, the copy throws into the outer
            ' Catch.
            If _taskType = "ImportWorkspaceSettings" Then
                Try
                    If System.IO.File.Exists(_taskSettings.TaskSettingsFolderPath & "\ReimportErrorActivity.csv") Then
                        System.IO.File.Delete(_taskSettings.TaskSettingsFolderPath & "\ReimportErrorActivity.csv")
                    End If
                Catch exe As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportFilter",
                                                                                                "Re_ImportFilter_Delete file", exe.Message)

                End Try
                File.Copy(_taskSettings.ReimportErrorActivityFileName, _taskSettings.TaskSettingsFolderPath & "\ReimportErrorActivity.csv", False)

            Else

                Try
                    If System.IO.File.Exists(_taskSettings.TaskSettingsFolderPath & "\ReimportActivity.csv") Then
                        System.IO.File.Delete(_taskSettings.TaskSettingsFolderPath & "\ReimportActivity.csv")
                    End If
                Catch exe As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportFilter",
                                                                                            "Re_ImportFilter_Delete file", exe.Message)
                End Try
                File.Copy(_taskSettings.ReimportActivityFileName, _taskSettings.TaskSettingsFolderPath & "\ReimportActivity.csv", False)


            End If
            ' Items are saved first, then the settings carrying the re-import flags set above.
            _taskSettings.ReimportItems.Save()

            _taskSettings.Save(False)
        Catch ex As Exception
            MessageBox.Show("Failed to save re-import settings", "Error Saving")
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Shows a hand cursor and the View Exceptions tooltip only over image cells that hold an icon,
    ''' so rows without results give no hint. Elsewhere, and over headers (row -1), the default
    ''' cursor comes back.
    ''' </summary>
    Private Sub ItemsDataGridView_CellMouseMove(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ItemsDataGridView.CellMouseMove
        Try
            If (e.RowIndex <> -1) Then
                Dim column As DataGridViewColumn = ItemsDataGridView.Columns(e.ColumnIndex)
                Dim cell As DataGridViewCell = ItemsDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If column.CellType = GetType(DataGridViewImageCell) AndAlso Not cell.Value Is Nothing Then
                    ' A location of (0,0) within the cell counts as empty and falls through to the
                    ' default cursor.
                    If (Not e.Location.IsEmpty) Then
                        ItemsDataGridView.Cursor = Cursors.Hand
                        cell.ToolTipText = "View Exceptions"
                        Exit Sub
                    End If
                End If
                ItemsDataGridView.Cursor = Cursors.[Default]
                cell.ToolTipText = ""

            Else
                ItemsDataGridView.Cursor = Cursors.[Default]
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ImportHistory_DataGridView",
                                                                                        "ImportHistory_DataGridView_CellMouseMove ex", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Checkbox clicks toggle the include value; image clicks open the failed-items dialog for that
    ''' row.
    ''' </summary>
    Private Sub ItemsDataGridView_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ItemsDataGridView.CellContentClick
        Try
            Dim column As DataGridViewColumn = ItemsDataGridView.Columns(e.ColumnIndex)
            Dim row As DataGridViewRow = ItemsDataGridView.Rows(e.RowIndex)
            If column.CellType = GetType(DataGridViewCheckBoxCell) Then
                Dim cell As DataGridViewCheckBoxCell = CType(row.Cells(_includeColumn), DataGridViewCheckBoxCell)
                ' Records the value before the first toggle only, so repeated clicks keep the
                ' original for PopulateItemsToReimport.
                If Not _changedRows.ContainsKey(row.Cells(_indexColumn).Value) Then _changedRows.Add(row.Cells(_indexColumn).Value, row.Cells(_includeColumn).Value)
                ' Values are written as strings. The case-insensitive compare matches both these
                ' strings and Boolean cells converted by CStr.
                If String.Equals(CStr(cell.Value), "True", StringComparison.InvariantCultureIgnoreCase) = True Then
                    cell.Value = "False"
                Else
                    cell.Value = "True"
                End If
                ' HasAnyOneActivityUnChecked sets _hasAnyOneUnChecked before Checked changes, so
                ' an unchecking SelectAll does not clear the other rows. When every row is
                ' included, the handler runs with Checked True and resets the flag.
                SelectAll.Checked = Not HasAnyOneActivityUnChecked()
            ElseIf column.CellType = GetType(DataGridViewImageCell) Then


                ' Row cells are read by name or column constant; a row with an empty cell throws
                ' on ToString, and the exception is logged.
                Dim selectedSourceIndex As String = row.Cells(_indexColumn).Value.ToString()
                Dim sourcePath As String = row.Cells("SettingsColumn").Value.ToString()
                Dim destinationPath As String = row.Cells("Destination").Value.ToString()
                Dim completed As String = row.Cells(_completedColumn).Value.ToString()
                Dim errors As String = row.Cells("Errors").Value.ToString()
                Dim uncomplete As String = row.Cells(_unprocessedColumn).Value.ToString()

                ShowSelectFailedItemsDialog(selectedSourceIndex, sourcePath, destinationPath, completed, errors, uncomplete)
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ImportHistory_DataGridView",
                                                                                       "ImportHistory_DataGridView_CellContentClick ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checking includes every row. Unchecking excludes every row only when the flag says none was
    ''' already excluded, that is, when the user cleared the box rather than code reacting to one
    ''' excluded row. Each row's prior value is recorded in _changedRows before it is overwritten.
    ''' </summary>
    Private Sub SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles SelectAll.CheckedChanged
        Me.Cursor = Cursors.WaitCursor
        If SelectAll.Checked = True Then
            For Each row As DataGridViewRow In ItemsDataGridView.Rows
                If Not String.Equals(CStr(row.Cells(_includeColumn).Value), "True", StringComparison.InvariantCultureIgnoreCase) Then
                    If Not _changedRows.ContainsKey(row.Cells(_indexColumn).Value) Then _changedRows.Add(row.Cells(_indexColumn).Value, row.Cells(_includeColumn).Value)
                    row.Cells(_includeColumn).Value = "True"
                End If
            Next
            ' Every row is included now, so the guard flag is cleared.
            _hasAnyOneUnChecked = False
        Else
            If Not _hasAnyOneUnChecked Then
                For Each row As DataGridViewRow In ItemsDataGridView.Rows
                    If Not String.Equals(CStr(row.Cells(_includeColumn).Value), "False", StringComparison.InvariantCultureIgnoreCase) Then
                        If Not _changedRows.ContainsKey(row.Cells(_indexColumn).Value) Then _changedRows.Add(row.Cells(_indexColumn).Value, row.Cells(_includeColumn).Value)
                        row.Cells(_includeColumn).Value = "False"
                    End If
                Next
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs named processes and raises ProcessStart and ProcessCancel, which the handlers below use
    ''' to dispatch work and to stop loading.
    ''' </summary>
    Private WithEvents processStatusUpdater As New Windows.Application.UI.ProcessStatusUpdater(False, Windows.Application.UI.ProcessStartThreadUsage.Auto)
    Private processCount As Integer
    Private processIndex As Integer
    ''' <summary>
    ''' Set by ProcessCancel and read by the load loop; reset at the start of every process.
    ''' </summary>
    Private _cancelLoad As Boolean = False

    ''' <summary>
    ''' Dispatches by process name; the names must match the strings passed to StartProcess in the
    ''' Load handler and in Save.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        _cancelLoad = False
        Select Case e.ProcessName
            Case "Load Items to Re-Import"
                LoadItemsToReimportIntoDataGridView()
            Case "Populate Re-Import Items"
                PopulateItemsToReimport()
            ' This case only clears the grid rows under a marquee.
            Case "Check/Uncheck All"

                Try
                    processStatusUpdater.OnProcessStatusUpdate("Checking/Unchecking, Please Wait")
                    processStatusUpdater.MarqueeStyle = True
                    ClearRows(ItemsDataGridView)
                Catch ex As Exception
                    Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(_moduleName, "CheckUncheckAll", "Check/Uncheck All", ex.Message)
                Finally
                    processStatusUpdater.MarqueeStyle = False
                End Try

        End Select

    End Sub

    ''' <summary>
    ''' The load loop sees this flag at its next row check and stops.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessCancel(sender As Object, e As Windows.Application.UI.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        _cancelLoad = True
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' On failure, the dialog stays open with focus on Cancel; setting DialogResult closes a modal
    ''' form.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If Not Save() Then
            cmdCancel.Focus()
        Else
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' True when at least one row is excluded. It guards SelectAll_CheckedChanged so a code-driven
    ''' uncheck does not clear every row. Declared As Object, so Not on it is late-bound.
    ''' </summary>
    Dim _hasAnyOneUnChecked As Object = False

    ''' <summary>
    ''' Saves first so the validator reads the current choice; a failed save stops here.
    ''' </summary>
    Private Sub cmdValidation_Click(sender As Object, e As EventArgs) Handles ValidateSettingsButton.Click
        If Not Save() Then
            cmdCancel.Focus()
            Return
        End If
        Dim taskValidator As New TaskValidationToolDialog(_taskSettings)
        _taskSettings.IsTaskReimportPreValidation = True
        If taskValidator.InitializeTaskValidator(_taskSettings.TaskName, _taskSettings.TaskType) Then
            Dim result As DialogResult = taskValidator.ShowDialog()
            If result = DialogResult.OK Then
                _taskName = taskValidator.TaskName
                ' Overwrites the stored task type, which later Save and populate calls branch on.
                _taskType = taskValidator.TaskType
                _startTime = taskValidator.StartTime
                _endTime = taskValidator.EndTime
                _elaspedTime = taskValidator.EndTime.Subtract(taskValidator.StartTime)
                _remarks = taskValidator.TaskRunningRemarks
                _historyPath = taskValidator.HistoryPath
                Dim validationRun As DateTime = DateTime.Now
                DateTime.TryParse(_startTime, validationRun)
                ' Only the start time is kept as the last run and shown in the panel.
                _taskSettings.ValidationLastRun = _startTime
                ' Grows the form only when the panel was hidden, so repeated runs do not add its
                ' height twice.
                If Not ViewResultPanel.Visible Then
                    Me.Height = Me.Height + ViewResultPanel.Height
                End If
                ViewResultPanel.Visible = True
                cmdViewResult.Visible = True
                ViewResultLabel.Visible = True
                LastValidationLabel.Visible = True
                LastRunTimeStamp.Text = _taskSettings.ValidationLastRun
            End If
        End If
    End Sub

    Private Sub cmdViewResult_Click(sender As Object, e As EventArgs) Handles cmdViewResult.Click

    End Sub

    ''' <summary>
    ''' Called from the constructor after the panel was hidden and the form shrunk. When the
    ''' settings hold a previous validation run, it shows the panel, restores that height and
    ''' rebuilds the history path as the task's folder under TasksFolderPath.
    ''' </summary>
    Private Sub LoadValidation()
        Try
            If Not _taskSettings Is Nothing AndAlso Not String.IsNullOrEmpty(_taskSettings.ValidationLastRun) Then
                LastValidationLabel.Visible = True
                LastRunTimeStamp.Visible = True
                LastRunTimeStamp.Text = _taskSettings.ValidationLastRun
                ViewResultLabel.Visible = True
                If Not ViewResultPanel.Visible Then
                    Me.Height = Me.Height + ViewResultPanel.Height
                End If
                ViewResultPanel.Visible = True
                cmdViewResult.Visible = True
                _taskName = _taskSettings.TaskName
                _taskType = _taskSettings.TaskType
                _startTime = _taskSettings.ValidationLastRun
                _historyPath = String.Format("{0}\{1}", TaskManager.TasksFolderPath, _taskName)
            End If


        Catch ex As Exception
            Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("LoadValidation Settings in Window4valid", "Re-import filters window", ex.Message)
        End Try
    End Sub


End Class
End Namespace
