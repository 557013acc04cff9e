' Shows the failed items recorded for one source index in a grid, with a summary label above it.
' When the dialog is shown it fills the path boxes and starts a ProcessStatusUpdater process named
' SourceLoading. The updater's ProcessStart handler then runs the loader, which reads every row of
' the reimport activity file through OLE DB into an in-memory DataTable, filters it by the source
' index and appends matching rows to the grid. Grid work goes through Control.Invoke with the
' delegate types below. A cancel request only sets a flag, which the loading loop checks after
' each row.
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.XPlica.Utility
Imports Pelvera.XPlica.Converter
Imports System.IO
Imports System.Text
Imports System.Data.OleDb

Namespace Pelvera.XPlica.UIManagement.Dialogs
''' <summary>
''' All display values come in through the constructor; nothing is read from disk until the Shown
''' event starts the load.
''' </summary>
Friend Class FailedItemsDialog
    Private processCount As Integer
    Private processIndex As Integer

#Region "Delegates"
    ''' <summary>
    ''' These signatures match the grid members handed to Control.Invoke, so AddRow, ClearRows,
    ''' ResizeGridView and AddColumn run their grid changes on the thread that owns the grid.
    ''' </summary>
    Private Delegate Sub GeneralMethodCallBack()
    Private Delegate Sub ClearGridCallBack()
    Private Delegate Function AddGridViewColumnCallBack(ByVal name As String, ByVal caption As String) As Integer
    Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer
    Private Delegate Sub GridViewMethodCallBack(ByVal contentGridView As DataGridView)
#End Region

#Region "Private Fields"
    ''' <summary>
    ''' Set by the ProcessCancel handler, reset at each ProcessStart, and checked by the loading
    ''' loop after each row it adds.
    ''' </summary>
    Private _cancelLoad As Boolean = False
    Private _taskType As String = ""
    ''' <summary>
    ''' Taken from TaskSettings.ReimportActivityFileName; if no file exists there, the loader logs
    ''' it and works with an empty table.
    ''' </summary>
    Private _activityErrorsPath As String = ""
    Private _includeAllErrorActivity As Boolean = False
    Private _taskSettings As TaskSettings = Nothing
    ''' <summary>
    ''' Compared against rows in the DataTable.Select filter, with single quotes doubled before it
    ''' is inserted.
    ''' </summary>
    Private _sourceIndexToView As String = String.Empty
    Private _sourcePath As String = String.Empty
    Private _destinationPath As String = String.Empty
    ''' <summary>
    ''' These three strings are pasted unchanged into the count label text, so they are expected to
    ''' be already formatted.
    ''' </summary>
    Private _completed As String = String.Empty
    Private _errors As String = String.Empty
    Private _unCompleted As String = String.Empty
#End Region

#Region "Constructor"
    Public Sub New(ByVal taskType As String, ByVal settings As TaskSettings, ByVal sourceIndexToView As String, ByVal sourcePath As String, ByVal destinationPath As String, ByVal completed As String, ByVal errors As String, ByVal uncompleted As String)
        InitializeComponent()
        _taskType = taskType
        _taskSettings = settings
        ' settings must not be Nothing, because its file name is read straight away.
        _activityErrorsPath = _taskSettings.ReimportActivityFileName
        _sourceIndexToView = sourceIndexToView
        _sourcePath = sourcePath
        _destinationPath = destinationPath
        _completed = completed
        _errors = errors
        _unCompleted = uncompleted
    End Sub
#End Region

#Region "Private Methods"
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the path boxes before starting the load, so they are visible while the grid fills; the
    ''' SourceLoading name is the case the ProcessStart handler dispatches on.
    ''' </summary>
    Private Sub SelectFailedItemsDialog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        txtSource.Text = _sourcePath
        txtDestination.Text = _destinationPath
        processStatusUpdater.StartProcess(Me, DialogState.SourceLoading, Nothing)
    End Sub

    Private Sub LoadSelectedErrorItemsToFixOnReimportTable()
        Dim dtActivityErrors As New DataTable
        ' Six string columns; their DialogState names are also the keys used to copy reader values
        ' in and to read rows back out below.
        dtActivityErrors.Columns.Add(New DataColumn(DialogState.SourceIndex, GetType(String)))
        dtActivityErrors.Columns.Add(New DataColumn(DialogState.Source, GetType(String)))
        dtActivityErrors.Columns.Add(New DataColumn(DialogState.Destination, GetType(String)))
        dtActivityErrors.Columns.Add(New DataColumn(DialogState.Version, GetType(String)))
        dtActivityErrors.Columns.Add(New DataColumn(DialogState.Remarks, GetType(String)))
        dtActivityErrors.Columns.Add(New DataColumn(DialogState.Status, GetType(String)))
        Try
            Try
                ' A missing file is only logged; the table stays empty, so the filter finds no
                ' rows and the label shows TotalItemsLabelFirstContent.
                If Not File.Exists(_activityErrorsPath) Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DialogState.SelectActivitiesDialogTitle, DialogState.InitializeAllListCacheErrors, DialogState.Error, String.Format(DialogState.ErrorMessageFileNotAvailable, _activityErrorsPath))
                Else
                    Dim cnErrors As OleDbConnection = Nothing
                    Dim drErrors As OleDbDataReader = Nothing
                    Dim sbConstring As StringBuilder = Nothing

                    Dim cmdString As String = DialogState.DatabaseErrorOnOpeningInitialDBMessage
                    Dim errorReadQuery As String = String.Empty

                    ' FileInfoFetcher builds the OLE DB connection string from the file path and a
                    ' DialogState value.
                    sbConstring = New StringBuilder(FileInfoFetcher.GenerateConnectionString(_activityErrorsPath, cmdString))

                    cnErrors = New OleDbConnection(sbConstring.ToString())
                    Try
                        cnErrors.Open()
                        errorReadQuery = DialogState.ErrorReadQuery
                        Dim cmdErrors As OleDbCommand = New OleDbCommand(errorReadQuery, cnErrors)
                        drErrors = cmdErrors.ExecuteReader()

                        While (drErrors.Read())
                            ' A row that fails to copy is logged and skipped, and the remaining
                            ' rows are still read.
                            Try
                                Dim drActivityErrors As DataRow = dtActivityErrors.NewRow()

                                ' The first three fields are read by literal column names, the
                                ' rest by the same DialogState names used for the table columns.
                                drActivityErrors(DialogState.SourceIndex) = drErrors("SourceIndex")
                                drActivityErrors(DialogState.Source) = drErrors("Source")
                                drActivityErrors(DialogState.Destination) = drErrors("Destination")
                                drActivityErrors(DialogState.Version) = drErrors(DialogState.Version)
                                drActivityErrors(DialogState.Remarks) = drErrors(DialogState.Remarks)
                                drActivityErrors(DialogState.Status) = drErrors(DialogState.Status)

                                dtActivityErrors.Rows.Add(drActivityErrors)
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("FailedItemsDialog", DialogState.SearchData, DialogState.Error, ex.Message)
                            End Try
                        End While

                        If Not drErrors Is Nothing Then
                            If drErrors.IsClosed = False Then
                                drErrors.Close()
                            End If
                            drErrors = Nothing
                        End If
                    Finally
                        ' The connection is disposed even if the query throws; the outer Catch
                        ' logs the error, and filtering then runs on whatever rows were already
                        ' loaded.
                        cnErrors.Dispose()
                    End Try
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("FailedItemsDialog", DialogState.SearchData, DialogState.Error, ex.Message)
            End Try

            ' The filter is prefix, escaped index, then suffix; for example, an index of O'Neil
            ' becomes O''Neil, so it stays one string literal in the Select expression.
            Dim dvItems As DataRow() = dtActivityErrors.Select(DialogState.SearchQueryByParentSourceIndex & Replace(_sourceIndexToView, "'", "''") & DialogState.SearchQuerySourceIndexBracketEnding)

            If Not dvItems Is Nothing Then
                If dvItems.Length > 0 Then
                    ' The label starts with the number of matching rows, followed by the
                    ' completed, error and uncompleted values passed to the constructor.
                    ErrorItemsCountLabel.Text = dvItems.Length & DialogState.FailedItemsLabelMidContent & _completed & DialogState.FailedItemsLabelMidContent1 & _errors & DialogState.FailedItemsLabelMidContent2 & _unCompleted & DialogState.ReimportTaskWatcherTotalItemsTextBoxEndText
                Else
                    ErrorItemsCountLabel.Text = DialogState.TotalItemsLabelFirstContent
                End If
            End If

            ' Stops the grid repainting while it is cleared and filled; the Finally block releases
            ' the lock with IntPtr.Zero, so the grid repaints even after an error.
            GridView.LockWindowUpdate(ContentGridView.Handle)
            ClearRows(ContentGridView)

            ContentGridView.Invoke(New GridViewMethodCallBack(AddressOf ResizeGridView), New Object() {ContentGridView})
            ' Cancel is allowed only once the grid is cleared and resized; ProcessStart had turned
            ' it off.
            processStatusUpdater.CanCancel = True
            Dim count As Integer = 0
            Dim total As Integer = dvItems.Length
            Dim sourceIndex As String = String.Empty
            Dim source As String = String.Empty
            Dim destination As String = String.Empty
            Dim version As String = String.Empty
            Dim remarks As String = String.Empty
            Dim status As String = String.Empty
            If total > 0 Then
                For Each dr As DataRow In dvItems
                    ' DBNull becomes an empty string; IIf evaluates both branches, and here both
                    ' branches are plain reads.
                    sourceIndex = IIf(dr(DialogState.SourceIndex) Is DBNull.Value, "", dr(DialogState.SourceIndex))
                    source = IIf(dr(DialogState.Source) Is DBNull.Value, "", dr(DialogState.Source))
                    destination = IIf(dr(DialogState.Destination) Is DBNull.Value, "", dr(DialogState.Destination))
                    remarks = IIf(dr(DialogState.Remarks) Is DBNull.Value, "", dr(DialogState.Remarks))
                    status = IIf(dr(DialogState.Status) Is DBNull.Value, "", dr(DialogState.Status))
                    ' The Source column is hidden only for the PeopleExport task type; it is set
                    ' again on every row with the same result.
                    If _taskType = TaskType.PeopleExport Then
                        ContentGridView.Columns("Source").Visible = False
                    Else
                        ContentGridView.Columns("Source").Visible = True
                    End If

                    Me.AddRow(ContentGridView, New Object() {sourceIndex, source, destination, remarks, status})
                    count += 1
                    ' Progress is count/total*100 rounded to Integer; for example, 3 of 8 gives
                    ' 37.5, which rounds to 38.
                    processStatusUpdater.OnProcessStatusUpdate(DialogState.ReimportTotalItems, CType(CType(count, Double) / CType(total, Double) * 100, Integer))
                    ' Cancellation is checked after a row is added, so at least one matching row
                    ' is shown before the loop stops.
                    If _cancelLoad Then
                        Exit For
                    End If
                Next
            Else
                Me.AddRow(ContentGridView, New Object() {False, DialogState.LabelNoItemsAvailable, DialogState.LabelNoItemsAvailable})
            End If
            ' A final 100 is reported whether the loop finished, was cancelled or had nothing to
            ' show.
            processStatusUpdater.OnProcessStatusUpdate(DialogState.ReimportTotalItems, 100)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("FailedItemsDialog", DialogState.SearchData, ex.Message)

        Finally
            GridView.LockWindowUpdate(IntPtr.Zero)
            If Not dtActivityErrors Is Nothing Then
                dtActivityErrors.Dispose()
                dtActivityErrors = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sorts the grid by its first column in descending order so that True values come first, then
    ''' checks only the top row: the result is True when its Include cell parses as True. An empty
    ''' grid gives False, and a parse error is logged and also gives False. The sort also changes
    ''' the order the user sees.
    ''' </summary>
    Private Function HasAnyOneActivityChecked() As Boolean
        Dim hasAnyActivityChecked As Boolean = False
        Dim count As Integer = 0
        Try
            ContentGridView.Sort(ContentGridView.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For Each row As System.Windows.Forms.DataGridViewRow In ContentGridView.Rows
                If Not CType(Boolean.Parse(row.Cells(DialogState.Include).Value.ToString()), Boolean) Then
                    Exit For
                End If
                count += 1
                Exit For
            Next
            hasAnyActivityChecked = (count > 0)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(DialogState.SelectActivitiesDialogTitle, DialogState.SelectingItemsFailures, ex.Message)
        End Try

        Return hasAnyActivityChecked
    End Function
#End Region

#Region "ProcessStatusUpdater"
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to the updater's ProcessStart and
    ''' ProcessCancel events.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True, ProcessStartThreadUsage.UseExisting)

    ''' <summary>
    ''' Clears the cancel flag and disables cancelling before dispatching on the process name; only
    ''' SourceLoading has a case, so any other name does nothing.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        _cancelLoad = False
        processStatusUpdater.CanCancel = False
        Dim processName As String = e.ProcessName
        Select Case processName
            Case DialogState.SourceLoading
                LoadSelectedErrorItemsToFixOnReimportTable()
        End Select
    End Sub

    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        _cancelLoad = True
        e.Cancel = False
    End Sub
#End Region

#Region "Helper method"
    ''' <summary>
    ''' Builds the row with CreateCells so its cells match the grid's columns, and derives any bold
    ''' font from the grid's default font; only the final Rows.Add goes through Invoke.
    ''' </summary>
    Private Sub AddRow(ByVal contentGridView As DataGridView, ByVal values As Object(), Optional ByVal boldFont As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)
        Dim row As New DataGridViewRow()
        row.CreateCells(contentGridView, values)
        If boldFont Then
            row.DefaultCellStyle.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Bold)
        End If
        row.DefaultCellStyle.Alignment = alignment
        contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {row})
    End Sub

    Private Sub ClearRows(ByVal contentGridView As DataGridView)
        contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))
    End Sub

    Private Sub ResizeGridView(ByVal contentGridView As DataGridView)
        ' Switching to Fill and then back to None sizes the columns to the grid width once and
        ' then leaves them free. The first column is 101 wide while GridView.ResizeGridView runs
        ' and is set to 20 afterwards.
        contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        contentGridView.Columns(0).Width = 101
        GridView.ResizeGridView(contentGridView)
        contentGridView.Columns(0).Width = 20

    End Sub

    Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal name As String, ByVal caption As String, ByVal type As Type)
        ' Columns.Add(name, caption) runs through Invoke and returns the new column's index, which
        ' is then used to set its ValueType.
        Dim columnIndex As Integer = CType(contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), New Object() {name, caption}), Integer)
        contentGridView.Columns(columnIndex).ValueType = type
    End Sub

    Private Sub PopulateItems(Optional ByVal include As Boolean = True)
        ' SetValues with a single value fills only the first cell of each row, so every row gets
        ' the same include value in its first column.
        For Each crmContentRow As DataGridViewRow In ContentGridView.Rows
            crmContentRow.SetValues(include)
        Next
    End Sub

#End Region

End Class
End Namespace
