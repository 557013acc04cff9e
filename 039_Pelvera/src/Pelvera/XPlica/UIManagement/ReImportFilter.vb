' Shows a dialog that lets the user pick which activities from an earlier run are re-imported, and
' saves that choice into the task's own folder. The constructor stores the task settings and
' history base path and builds one small icon. On load the form builds the reimport file paths,
' sizes the grid, puts the SelectAll box over a header cell and asks the ProcessStatusUpdater to
' run "LoadItemReImport", whose ProcessStart handler copies ReimportItems.ContentTable into grid
' rows. Check box clicks and SelectAll record each row's first include value in _changedRows,
' keyed by the Index cell. OK calls Save, which runs "SaveItemReImport" to write changed rows back
' through ReimportItems.Update, then copies the activity errors file and saves items and settings.
Imports Pelvera.XPlica.Exporting.Model
Imports System.Drawing.Drawing2D
Imports System.IO
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.TaskScheduler.Model
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Xplica.Report
Imports Pelvera.Windows.Application.Xplica.Report
Imports Pelvera.XPlica.UIManagement.Dialogs
Imports System.Xml
Imports Pelvera.Windows.GridView

Namespace Pelvera.XPlica.UIManagement
''' <summary>
''' Grid rows mirror rows of ReimportItems.ContentTable; the DoesInclude cell holds the stored value
''' after loading and the strings "true" or "false" once the user changes it.
''' </summary>
Public Class ReImportFilter
#Region " * Enums * "
    ''' <summary>
    ''' Picks the cell template AddColumn gives a new column: a check box for Checked, an icon image
    ''' for Image, a text box for Normal.
    ''' </summary>
    Public Enum ColumnType
        Normal = 0
        Checked = 1
        Image = 2
    End Enum
#End Region

#Region " * Private CallbackMethods *"
    ''' <summary>
    ''' Delegate types whose signatures match DataGridView collection methods, so those methods can
    ''' be passed to Control.Invoke and run on the grid's thread; the row and column adds return the
    ''' new index.
    ''' </summary>
    Private Delegate Function AddGridViewColumnCallBack(ByVal column As DataGridViewColumn) As Integer
    Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer
    Private Delegate Sub ClearGridCallBack()
    Private Delegate Sub GeneralMethodCallBack()
    Private Delegate Sub GridViewMethodCallBack(ByVal contentGridView As DataGridView)
    Private Delegate Sub SortGridViewCallBack(ByVal contentGridView As DataGridView)
    Private Delegate Sub AddGriViewControlCallBack(ByVal control As Object)
#End Region

#Region " * Private Variables *"
    ''' <summary>
    ''' Specifies the variable which stores the activity errors file path
    ''' </summary>
    ''' <remarks></remarks>

    Dim _activityErrorsFilePath As String = String.Empty

    ''' <summary>
    ''' Specifies the variable which represents the task settings object
    ''' </summary>
    ''' <remarks></remarks>

    Dim _taskSettings As TaskSettings
    ''' <summary>
    ''' Specifies the variable which stores the task type
    ''' </summary>
    ''' <remarks></remarks>

    Dim _taskType As String = String.Empty
    ''' <summary>
    ''' Specifies the variable which represents xml reader settings object
    ''' </summary>
    ''' <remarks></remarks>

    Dim _readerSettings As XmlReaderSettings

    ''' <summary>
    ''' Specifies wheter control is enabled or disabled
    ''' </summary>
    ''' <remarks></remarks>

    Dim _isEnabled As Boolean = False

    ''' <summary>
    ''' Specifies whether the TimeStamp folder is created
    ''' </summary>
    ''' <remarks></remarks>

    Dim _isTimeStampFolderCreation As Boolean = False
    ''' <summary>
    ''' Specifies the variable which represents the target location
    ''' </summary>
    ''' <remarks></remarks>

    Dim _targetLocation As String = String.Empty
    ''' <summary>
    ''' Specifies the icon file
    ''' </summary>
    ''' <remarks></remarks>

    Dim _icon As Icon = Nothing

    ''' <summary>
    ''' Specifies the dictionary which represents the changed rows
    ''' </summary>
    ''' <remarks></remarks>
    Private _changedRows As New Dictionary(Of Integer, Boolean)

    ''' <summary>
    ''' Specifies the process status updater
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater = _
        New ProcessStatusUpdater(False, ProcessStartThreadUsage.MainThread)
    ''' <summary>
    ''' Specifies the variable which represents the process count
    ''' </summary>
    ''' <remarks></remarks>

    Private processCount As Integer

    ''' <summary>
    ''' Specifies the variable which represents the PROCESS index
    ''' </summary>
    ''' <remarks></remarks>
    Private processIndex As Integer

    ''' <summary>
    ''' specifies the boolean value whether the cancel load
    ''' </summary>
    ''' <remarks></remarks>
    Private _cancelLoad As Boolean = False

    ''' <summary>
    ''' Specifies the object which represents indicator if any one activity is unchecked
    ''' </summary>
    ''' <remarks></remarks>
    Private _hasAnyOneUnChecked = False

#End Region

#Region " * Constructor * "
    ''' <summary>
    ''' Creates the instance of the re-import filter dialog
    ''' </summary>
    ''' <param name="settings"></param>
    ''' <param name="HistoryPath"></param>
    ''' <remarks></remarks>

    Sub New(ByVal settings As TaskSettings, ByVal HistoryPath As String)
        InitializeComponent()
        _taskSettings = settings
        _taskType = _taskSettings.TaskType
        ' Built once and shared by every row whose Completed or Errors text is not empty.
        _icon = ResizeIcon()
        _readerSettings = New XmlReaderSettings()
        _readerSettings.IgnoreComments = True
        _readerSettings.IgnoreProcessingInstructions = True
        _readerSettings.IgnoreWhitespace = True
        ' Kept only as a prefix; the Load handler adds the history folder name and file names to
        ' it by plain string concatenation, so no separator is inserted between the parts.
        _activityErrorsFilePath = HistoryPath
    End Sub
#End Region

#Region " * Public Methods *"
    ''' <summary>
    ''' Occurs when the ReImportFilter Form is loaded
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ReImportFilterForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Loads the selection history
        Try
            ' A zero handle is the same call the loader's Finally uses to release its lock on the
            ' grid, so painting is allowed before the form refreshes.
            GridView.LockWindowUpdate(IntPtr.Zero)
            Refresh()
            ' The field is changed in place, so the constructor's path plus HistoryFolderName
            ' becomes the folder both reimport file names below are built on.
            _activityErrorsFilePath += _taskSettings.HistoryFolderName

            ' Appends the ReimportItemFileName to the activity errors file name 
            _taskSettings.ReimportItemsFileName = _activityErrorsFilePath + _taskSettings.ReimportCsvFileName

            ' Appends the reimport Activity errors file path to activity errors file path 
            _taskSettings.ReimportActivityFileName = _activityErrorsFilePath + _taskSettings.ReimportActivityErrorsFileName
            ' Save copies this file into the task's staging area; it is the file named on the line above.
            _taskSettings.ReimportActivity = _taskSettings.ReimportActivityFileName

            ' Set the width of dataGridViews
            ItemsDataGridView.Columns(SNo.Name).Width = 45
            ItemsDataGridView.Columns(DoesInclude.Name).Width = 40
            ItemsDataGridView.Columns(ViewIcon.Name).Width = 70
            ItemsDataGridView.Columns(Source.Name).Width = 160
            ItemsDataGridView.Columns(Destination.Name).Width = 160

            ' Aligns the column contents
            ItemsDataGridView.Columns(DoesInclude.Name).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' With NullValue set to Nothing, rows that carry no icon show an empty cell rather
            ' than the grid's default missing-image picture.
            ItemsDataGridView.Columns(ViewIcon.Name).DefaultCellStyle.NullValue = Nothing
            ItemsDataGridView.Columns(ViewIcon.Name).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ItemsDataGridView.Columns(TotalWebs.Name).Width = 70
            ItemsDataGridView.Columns(TotalLists.Name).Width = 70
            ItemsDataGridView.Columns(TotalItems.Name).Width = 70
            ItemsDataGridView.Columns(Completed.Name).Width = 140
            ItemsDataGridView.Columns(Errors.Name).Width = 140
            ItemsDataGridView.Columns(Unprocessed.Name).Width = 140
            ItemsDataGridView.Columns(TotalSize.Name).Width = 70

            ' Adds the selecction in head
            Dim rec As Rectangle = ItemsDataGridView.GetCellDisplayRectangle(2, -1, False)
            ' Row -1 gives the header cell of column index 2, the position that the row arrays
            ' built by the loader fill with the DoesInclude value; the box is placed 5 and 8
            ' pixels inside it and added to the grid's own controls so it is drawn over that
            ' header.
            SelectAll.Location = New Point(rec.Location.X + 5, rec.Location.Y + 8)
            Me.ItemsDataGridView.Controls.Add(SelectAll)
            ' The updater was created with ProcessStartThreadUsage.MainThread; the next line reads
            ' _hasAnyOneUnChecked, which the loader sets while it fills rows.
            processStatusUpdater.StartProcess(Me, "LoadItemReImport", Nothing)
            ' Setting this raises SelectAll_CheckedChanged. When every row is included the checked
            ' branch finds no row to change, since CStr of Boolean True is "True" and matches
            ' "true" ignoring case; when some row is excluded the flag is True, so the uncheck-all
            ' branch is skipped and the loaded flags stay as they are.
            SelectAll.Checked = Not _hasAnyOneUnChecked
        Catch ex As Exception
            ' Any load failure is only logged; the form still opens with whatever rows were added.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportFilter", "LoadForm", ex.Message)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Occurs when LoadItemsToReimportIntoDataGridView
    ''' </summary>
    ''' <remarks></remarks>

    Private Sub LoadItemsToReimportIntoDataGridView()
        ' Left Nothing if reading the content table throws, so the second Try then fails on
        ' ReImportTable.Rows and its Catch logs the error.
        Dim ReImportTable As DataTable
        Try

            ' The marquee style is on only while the table is fetched; the Finally turns it off so
            ' the per-row percentage updates below show a normal bar.
            processStatusUpdater.OnProcessStatusUpdate("Reading ReImport Table...")
            processStatusUpdater.MarqueeStyle = True
            ReImportTable = _taskSettings.ReimportItems.ContentTable
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportFilter", "LoadItemsToDataGridView", "OnProcessStatusUpdate : Reading ReImport Table...", ex.Message)
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try

        Try
            ' Lock dataGridView for Updates
            GridView.LockWindowUpdate(ItemsDataGridView.Handle)

            ' Clears the selected dataGridView items
            ClearRows(ItemsDataGridView)

            ' Lets the user cancel; processStatusUpdater_ProcessCancel then sets _cancelLoad,
            ' which the loop checks after each row.
            processStatusUpdater.CanCancel = True

            ' New Integer starts the counter at zero.
            Dim counter As New Integer
            Dim rows As DataRowCollection = ReImportTable.Rows
            Dim totalRows As Integer = rows.Count
            ' Adds the activity which will go in next REIMPORT
            If totalRows > 0 Then
                For Each row As DataRow In rows
                    Try
                        ' Only the first excluded row sets the flag. Convert.ToBoolean takes
                        ' Boolean values and "True" or "False" text; a DBNull value throws, so the
                        ' inner Catch logs it and Continue For skips that row without adding it.
                        If Not Convert.ToBoolean(row.Item(DoesInclude.Name)) AndAlso _
                            Not _hasAnyOneUnChecked Then
                            _hasAnyOneUnChecked = True
                        End If
                        ' CreateCells fills cells by position, so this order must match the grid's
                        ' column order: SNo, Index, DoesInclude, icon, Source, Destination, the
                        ' three totals, Completed, Errors, Unprocessed, TotalSize. The icon is
                        ' Nothing only when both Completed and Errors are empty. Source,
                        ' Destination and TotalSize are read from the table by the grid's
                        ' HeaderText, the rest by column Name.
                        AddRow(ItemsDataGridView, New Object() { _
                           row.Item(SNo.Name), _
                           row.Item(Index.Name), _
                           row.Item(DoesInclude.Name), _
                           IIf(String.Equals(row.Item(Completed.Name).ToString(), String.Empty) _
                           AndAlso String.Equals(row.Item(Errors.Name).ToString(), String.Empty), _
                           Nothing, _icon), _
                           row.Item(Source.HeaderText), _
                           row.Item(Destination.HeaderText), _
                           row.Item(TotalWebs.Name), _
                           row.Item(TotalLists.Name), _
                           row.Item(TotalItems.Name), _
                           row.Item(Completed.Name), _
                           row.Item(Errors.Name), _
                           row.Item(Unprocessed.Name), _
                           row.Item(TotalSize.HeaderText)})
                        ' AddRow swallows its own exceptions, so a row that fails to add is still
                        ' counted here.
                        counter += 1
                        ' The / operator divides as Double before CInt rounds, so row 3 of 8 gives
                        ' 37.5, which CInt rounds to the even 38.
                        processStatusUpdater.OnProcessStatusUpdate("Selecting Activities For ReImport : Loading items to ReImport Activity grid.", CInt((counter / totalRows) * 100))
                        ' Checked after the row is added, so a cancel still leaves the rows loaded
                        ' so far; the 100 percent update after the loop runs either way.
                        If _cancelLoad Then Exit For
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportFilter", "LoadItemsToDataGridView", "Selecting Activities : Populate values in the grid", ex.Message)
                        Continue For
                    End Try
                Next

            Else
                ' A single cell in the first column carries the message. Save returns before
                ' scanning the grid when the table has no rows, so this row's empty include cell
                ' is never parsed there.
                AddEmptyRow(ItemsDataGridView, New Object() {"No items found."})
            End If
            ' Completes the process
            processStatusUpdater.OnProcessStatusUpdate("Selecting Activities For ReImport : Loading items to ReImport Activity grid.", 100)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportFilter", "LoadItemsToDataGridView", ex.Message)
        Finally
            ' Unlock the datagridView for display updates
            GridView.LockWindowUpdate(IntPtr.Zero)
            ' Runs only when the table was read; the reference is cleared after Dispose.
            If ReImportTable IsNot Nothing Then
                ReImportTable.Dispose()
                ReImportTable = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Occurs when PopulateItemsToReimport
    ''' </summary>
    ''' <remarks></remarks>

    Private Sub PopulateItemsToReimport()
        Try
            processStatusUpdater.OnProcessStatusUpdate("Fetching Included Items...")
            processStatusUpdater.MarqueeStyle = True

            ' Update is called only for rows whose Index was recorded in _changedRows and whose
            ' current DoesInclude value differs, by a late-bound =, from the recorded first value.
            ' A row toggled twice back to where it started is skipped.
            For Each row As DataGridViewRow In ItemsDataGridView.Rows
                If _changedRows.ContainsKey(row.Cells(Index.Name).Value) AndAlso
                    Not _changedRows(row.Cells(Index.Name).Value) = row.Cells(DoesInclude.Name).Value Then
                    _taskSettings.ReimportItems.Update( _
                       Boolean.Parse(row.Cells(DoesInclude.Name).Value.ToString()), _
                       row.Cells(Index.Name).Value.ToString(), _
                       row.Cells(Destination.Name).Value.ToString(), _
                       row.Cells(Source.Name).Value.ToString())
                End If
            Next
            ' Marks every row of the content table as unchanged after the updates above.
            _taskSettings.ReimportItems.ContentTable.AcceptChanges()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportFilter", "PopulateItemsToReimport", ex.Message)
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

    ''' <summary>
    ''' Occurs when ShowSelectFailedItemsDialog
    ''' </summary>
    ''' <param name="selectedSourceIndex"></param>
    ''' <param name="sourcePath"></param>
    ''' <param name="destinationPath"></param>
    ''' <param name="completedText"></param>
    ''' <param name="errorsText"></param>
    ''' <param name="uncomplete"></param>

    Private Sub ShowSelectFailedItemsDialog(ByVal selectedSourceIndex As String, ByVal sourcePath As String,
                                                 ByVal destinationPath As String, ByVal completedText As String,
                                                 ByVal errorsText As String, ByVal uncomplete As String)
        ' The Using block disposes the dialog once its modal ShowDialog returns; all values come
        ' from the clicked row's cells.
        Using selectFailedItems As New FailedItemsDialog(_taskType, _taskSettings, selectedSourceIndex, sourcePath, destinationPath, completedText, errorsText, uncomplete)
            selectFailedItems.ShowDialog()
        End Using
    End Sub


    ''' <summary>
    ''' Occurs when HasAnyOneActivityChecked
    ''' </summary>
    ''' <returns></returns>

    Private Function HasAnyOneActivityChecked() As Boolean
        ' Stops at the first included row. A Nothing cell makes ToString throw, and text that
        ' Boolean.Parse rejects throws too; both are logged and give False, which Save reports as
        ' nothing included.
        Dim areOneActivitiesChecked As Boolean = False
        Dim totalselectedRows As Integer = 0
        Try
            For Each row As DataGridViewRow In ItemsDataGridView.Rows
                If Boolean.Parse(row.Cells(DoesInclude.Name).Value.ToString()) = True Then
                    totalselectedRows += 1
                    Exit For
                End If
            Next
            areOneActivitiesChecked = totalselectedRows > 0
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportFilter", "HasAnyOneActivityChecked", ex.Message)
        End Try

        Return areOneActivitiesChecked
    End Function

    ''' <summary>
    ''' Occurs when HasAnyOneActivityUnChecked
    ''' </summary>
    ''' <returns></returns>
    Private Function HasAnyOneActivityUnChecked() As Boolean
        ' Stops at the first excluded row and also sets _hasAnyOneUnChecked; it never clears that
        ' flag, which the checked branch of SelectAll_CheckedChanged resets.
        Dim areOneActivitiesChecked As Boolean = False
        Dim totalselectedRows As Integer = 0
        Try
            For Each row As DataGridViewRow In ItemsDataGridView.Rows
                If Boolean.Parse(row.Cells(DoesInclude.Name).Value.ToString()) = False Then
                    totalselectedRows += 1
                    _hasAnyOneUnChecked = True
                    Exit For
                End If
            Next
            areOneActivitiesChecked = totalselectedRows > 0
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportFilter", "HasAnyOneActivityChecked", ex.Message)
        End Try

        Return areOneActivitiesChecked
    End Function

    ''' <summary>
    ''' Occurs when Resize Icon
    ''' </summary>
    ''' <returns></returns>
    Private Function ResizeIcon() As Icon
        ' The resource image is drawn with bicubic scaling into a new bitmap the size of a system
        ' small icon, then turned into an icon handle.
        Dim iconSize As Size = SystemInformation.SmallIconSize
        Dim dest As New Bitmap(iconSize.Width, iconSize.Height)

        Using graphic As Graphics = Graphics.FromImage(dest)
            Dim sourceImage As Bitmap = My.Resources.ITAGNDA

            graphic.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            graphic.DrawImage(sourceImage, New Rectangle(Point.Empty, iconSize))
        End Using
        ' An Icon made by Icon.FromHandle does not own the handle from GetHicon, so disposing the
        ' Icon does not destroy that handle; the Disposed handler below destroys it.
        Dim hIcon As IntPtr = dest.GetHicon
        ' The bitmap can be released here because GetHicon has already made a separate icon handle
        ' from it.
        dest.Dispose()
        Return Icon.FromHandle(hIcon)
    End Function

    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    Private Sub ReImportFilter_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed
        If _icon IsNot Nothing Then
            ' The handle is read before Dispose, because Icon.Handle throws
            ' ObjectDisposedException on a disposed icon.
            Dim hIcon As IntPtr = _icon.Handle
            _icon.Dispose()
            Try
                DestroyIcon(hIcon)
            Catch ex As DllNotFoundException
                ' Without user32 (Mono) the handle is not a user32 icon and is left as it is.
            Catch ex As EntryPointNotFoundException
            End Try
            ' Clearing the field makes a second Disposed event skip the block instead of
            ' destroying the handle again.
            _icon = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Occurs when AddRow To  DatagridView
    ''' </summary>
    ''' <param name="contentGridView"></param>
    ''' <param name="values"></param>

    Private Sub AddRow(ByVal contentGridView As DataGridView, ByVal values As Object())
        ' CreateCells builds cells from the grid's column templates and fills them in order. Cell
        ' 3, the icon position, gets its own blank NullValue and centering. Invoke runs Rows.Add
        ' on the grid's thread and waits for it, and any exception here is swallowed without
        ' logging.
        Try
            ' Creates the instance of the data grid view row
            Dim gridRow As New DataGridViewRow()
            gridRow.CreateCells(contentGridView, values)
            gridRow.Cells(3).Style.NullValue = Nothing
            gridRow.Cells(3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add),
                                    New Object() {gridRow})
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Occurs when AddEmptyRow
    ''' </summary>
    ''' <param name="contentGridView"></param>
    ''' <param name="values"></param>
    ''' <remarks></remarks>

    Private Sub AddEmptyRow(ByVal contentGridView As DataGridView, ByVal values As Object())
        ' Same as AddRow, without the icon styling, used for the single message row.
        Try
            ' Creates the instance of the data grid view row
            Dim gridRow As New DataGridViewRow()
            gridRow.CreateCells(contentGridView, values)
            contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add),
                                    New Object() {gridRow})
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Occurs when ClearRows 
    ''' </summary>
    ''' <param name="contentGridView"></param>
    ''' <remarks></remarks>

    Private Sub ClearRows(ByVal contentGridView As DataGridView)
        ' Rows.Clear is run through Invoke so it executes on the grid's thread.
        contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))
    End Sub

    ''' <summary>
    ''' Occurs when  AddColumn  
    ''' </summary>
    ''' <param name="contentGridView"></param>
    ''' <param name="type"></param>
    ''' <param name="columnName"></param>
    ''' <param name="caption"></param>
    ''' <param name="isVisible"></param>
    ''' <remarks></remarks>

    Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal columnName As String, ByVal caption As String,
                              ByVal type As ColumnType, Optional isVisible As Boolean = True)
        ' Check box columns are fixed at 30 pixels and not resizable; image columns set
        ' ValueIsIcon so Icon values such as _icon display. AutoSizeMode None keeps the set
        ' widths, and Invoke adds the column on the grid's thread.
        Dim gridColumn As New DataGridViewColumn()
        If type = ColumnType.Checked Then
            Dim checkBoxCell As New DataGridViewCheckBoxCell()
            gridColumn.CellTemplate = checkBoxCell
            gridColumn.DefaultCellStyle.NullValue = Nothing
            gridColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            gridColumn.Resizable = DataGridViewTriState.[False]
            gridColumn.Width = 30
        ElseIf type = ColumnType.Image Then
            Dim iconColumn As New DataGridViewImageCell()
            iconColumn.ValueIsIcon = True
            gridColumn.CellTemplate = iconColumn
            gridColumn.DefaultCellStyle.NullValue = Nothing
            gridColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            gridColumn.Resizable = DataGridViewTriState.[False]
        Else
            gridColumn.CellTemplate = New DataGridViewTextBoxCell()
        End If
        gridColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        gridColumn.Name = columnName
        gridColumn.HeaderText = caption
        gridColumn.Visible = isVisible

        contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add),
                               New Object() {gridColumn})
    End Sub

    ''' <summary>
    ''' Occurs when  Save the selected items for re import 
    ''' </summary>
    ''' <returns></returns>

    Public Function Save() As Boolean
        Try
            ' An empty content table stops here with a message before the grid is scanned.
            If _taskSettings.ReimportItems.ContentTable.Rows.Count = 0 Then
                MessageBox.Show("No report items were found to ReImport.", "ReImportFilter",
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            If HasAnyOneActivityChecked() Then
                ' Runs "SaveItemReImport", whose ProcessStart handler writes the user's changed
                ' rows back through PopulateItemsToReimport.
                processStatusUpdater.StartProcess(Me, "SaveItemReImport", Nothing)
            Else
                MessageBox.Show("No report items were included for ReImport.", "ReImportFilter",
                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            If Not Directory.Exists(_taskSettings.TaskSettingsFolderPath + _taskSettings.ReImportStagingAreaFolderName) Then
                Directory.CreateDirectory(_taskSettings.TaskSettingsFolderPath + _taskSettings.ReImportStagingAreaFolderName)
            End If
            _taskSettings.IsTaskReimport = True
            _taskSettings.CreatedThroughReimportFeature = True
            ' Points the items file at the task's own CSV, so ReimportItems.Save below writes
            ' there.
            _taskSettings.ReimportItems.FileName = _taskSettings.TaskSettingsReimportCSVFile
            Try
                ' File.Copy below is called without overwrite and throws when the target exists,
                ' so the old copy is deleted first; a failed delete is only logged, and the copy
                ' then throws into the outer Catch.
                If File.Exists(_taskSettings.TaskSettingsFolderPath + _taskSettings.ReimportActivityErrorsFolderName) Then File.Delete(_taskSettings.TaskSettingsFolderPath + _taskSettings.ReimportActivityErrorsFolderName)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportFilter", "Delete", ex.Message)
            End Try
            File.Copy(_taskSettings.ReimportActivity, _taskSettings.TaskSettingsFolderPath + _taskSettings.ReimportActivityErrorsFolderName, False)
            _taskSettings.ReimportItems.Save()

            _taskSettings.Save(False, False, False)
        Catch ex As Exception
            ' Any exception in the steps above, whatever its cause, shows this access message and
            ' returns False; steps already done, such as the created folder and the task flags,
            ' are kept.
            MessageBox.Show("You do not have the required access to write data to the target location. Please check your access with the Server Administrator.", "")
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Occurs when the cell  mouse moves
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>

    Private Sub ItemsDataGridView_CellMouseMove(ByVal sender As Object,
                                           ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) _
                                           Handles ItemsDataGridView.CellMouseMove
        Try
            ' Row -1 is the header. The hand cursor and tooltip appear only over image cells
            ' holding an icon; other cells get the default cursor and an empty tooltip.
            If Not (e.RowIndex = -1) Then
                Dim gridColumn As DataGridViewColumn = ItemsDataGridView.Columns(e.ColumnIndex)
                Dim gridCell As DataGridViewCell = ItemsDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If (gridColumn.CellType = GetType(DataGridViewImageCell)) AndAlso (gridCell.Value IsNot Nothing) AndAlso
                    Not e.Location.IsEmpty Then
                    ItemsDataGridView.Cursor = Cursors.Hand
                    gridCell.ToolTipText = "Click here to view failed items."
                Else
                    ItemsDataGridView.Cursor = Cursors.Default
                    gridCell.ToolTipText = ""
                End If
            Else
                ItemsDataGridView.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportFilter", "CellMouseMove", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Occurs when the cell  content  clicks
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>

    Private Sub ItemsDataGridView_CellContentClick(ByVal sender As Object,
                                         ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                         Handles ItemsDataGridView.CellContentClick
        Try
            Dim gridColumn As DataGridViewColumn = ItemsDataGridView.Columns(e.ColumnIndex)
            Dim gridRow As DataGridViewRow = ItemsDataGridView.Rows(e.RowIndex)
            If gridColumn.CellType = GetType(DataGridViewCheckBoxCell) Then
                Dim checkBoxCell As DataGridViewCheckBoxCell = DirectCast(gridRow.Cells(DoesInclude.Name), DataGridViewCheckBoxCell)
                ' Only the first click on a row records its value, so _changedRows keeps the value
                ' from before any change made in this dialog.
                If Not _changedRows.ContainsKey(gridRow.Cells(Index.Name).Value) Then
                    _changedRows.Add(gridRow.Cells(Index.Name).Value, gridRow.Cells(DoesInclude.Name).Value)
                End If
                ' The cell's value is compared as text and replaced by the string "true" or
                ' "false"; CStr of Boolean True is "True", which matches ignoring case.
                If String.Equals(CStr(checkBoxCell.Value), "true", StringComparison.InvariantCultureIgnoreCase) Then
                    checkBoxCell.Value = "false"
                Else
                    checkBoxCell.Value = "true"
                End If
                ' With three included rows, unchecking one finds an excluded row and sets the
                ' flag, so SelectAll turns off and its uncheck-all branch is skipped. Checking it
                ' again finds none, so SelectAll turns on, its checked branch changes nothing and
                ' the flag is reset.
                SelectAll.Checked = Not HasAnyOneActivityUnChecked()
            ElseIf gridColumn.CellType = GetType(DataGridViewImageCell) Then
                ' The clicked row's texts are passed to the failed items dialog; a Nothing cell
                ' makes ToString throw, which the Catch logs.
                Dim selectedIndex As String = gridRow.Cells(Index.Name).Value.ToString()
                Dim sourcePath As String = gridRow.Cells(Source.Name).Value.ToString()
                Dim destinationPath As String = gridRow.Cells(Destination.Name).Value.ToString()
                Dim errorsText As String = gridRow.Cells(Errors.Name).Value.ToString()
                Dim completedText As String = gridRow.Cells(Completed.Name).Value.ToString()
                Dim unprocessedText As String = gridRow.Cells(Unprocessed.Name).Value.ToString()
                ShowSelectFailedItemsDialog(selectedIndex, sourcePath, destinationPath, completedText, errorsText, unprocessedText)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportFilter", "CellContentClick", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Occurs when the selection is changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>

    Private Sub SelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles SelectAll.CheckedChanged
        Cursor = Cursors.WaitCursor
        If SelectAll.Checked Then
            ' Each row not already "true" is recorded in _changedRows, set to "true" and written
            ' to ReimportItems at once, not only at Save.
            For Each row As DataGridViewRow In ItemsDataGridView.Rows
                If Not String.Equals(CStr(row.Cells(DoesInclude.Name).Value), "true", StringComparison.InvariantCultureIgnoreCase) Then
                    If Not _changedRows.ContainsKey(row.Cells(Index.Name).Value) Then
                        _changedRows.Add(row.Cells(Index.Name).Value, row.Cells(DoesInclude.Name).Value)
                    End If
                    row.Cells(DoesInclude.Name).Value = "true"
                    _taskSettings.ReimportItems.Update(
                        Boolean.Parse(row.Cells(DoesInclude.Name).Value.ToString()),
                        row.Cells(Index.Name).Value.ToString(),
                        row.Cells(Destination.Name).Value.ToString(),
                        row.Cells(Source.Name).Value.ToString())
                End If
            Next
            _hasAnyOneUnChecked = False
        ElseIf Not _hasAnyOneUnChecked Then
            For Each row As DataGridViewRow In ItemsDataGridView.Rows
                If Not String.Equals(CStr(row.Cells(DoesInclude.Name).Value), "false", StringComparison.InvariantCultureIgnoreCase) Then
                    If Not _changedRows.ContainsKey(row.Cells(Index.Name).Value) Then
                        _changedRows.Add(row.Cells(Index.Name).Value, row.Cells(DoesInclude.Name).Value)
                    End If
                    row.Cells(DoesInclude.Name).Value = "false"
                    _taskSettings.ReimportItems.Update(
                         Boolean.Parse(row.Cells(DoesInclude.Name).Value.ToString()),
                        row.Cells(Index.Name).Value.ToString(),
                         row.Cells(Destination.Name).Value.ToString(),
                         row.Cells(Source.Name).Value.ToString())
                End If
            Next
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Occurs that process has been started
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, _
    ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' Reset at each start so a cancel of an earlier run does not stop this one. The names
        ' matched below are the strings passed to StartProcess.
        _cancelLoad = False
        Select Case e.ProcessName
            Case "LoadItemReImport"
                LoadItemsToReimportIntoDataGridView()
            Case "SaveItemReImport"
                PopulateItemsToReimport()
            ' Clears the grid under a marquee status; the marquee is turned off in the Finally
            ' even if clearing fails.
            Case "PopulatingList"
                Try
                    processStatusUpdater.OnProcessStatusUpdate("Refreshing the Items Grid...")
                    processStatusUpdater.MarqueeStyle = True
                    ClearRows(ItemsDataGridView)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportFilter", "processStatusUpdater_ProcessStart", "PopulatingList", ex.Message)
                Finally
                    processStatusUpdater.MarqueeStyle = False
                End Try
        End Select
    End Sub
    ''' <summary>
    ''' Occurs that the process has cancelled
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>

    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) _
        Handles processStatusUpdater.ProcessCancel
        ' Sets the flag the loader's row loop checks after each added row.
        _cancelLoad = True
        e.Cancel = False
    End Sub
    ''' <summary>
    ''' Occurs that the click event is called
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks> </remarks>

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' When Save fails the dialog stays open with focus on Cancel; setting DialogResult to OK
        ' closes a form shown with ShowDialog.
        If Not Save() Then
            cmdCancel.Focus()
            Exit Sub
        End If

        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ReImportFilter_Scroll(sender As Object, e As ScrollEventArgs) Handles Me.Scroll

    End Sub

#End Region

End Class
End Namespace
