' Supports the activity log report's UI and storage. It adds typed columns to result grids and
' intercepts navigations in the embedded browser to open mapping viewers instead. It builds the
' report database over OleDb and opens files or folders named in grid cells.
' InsertRecordForMigrationDB drives the database build: it hands one connection string to a series
' of row writers, passes each writer to one report-building method, and disposes it before
' creating the next. The grid handlers share the LeftMouseDown flag, which Grid_MouseDown sets;
' the double-click handlers act only when the last press was the left button.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports Pelvera.XPlica.Exporting.Model
Imports ExportWizard
Imports GridControls
Imports MetadataViewer

Namespace ActivityLogExport
Partial Public Class ActivityLogReport : Inherits AppHost.ExportTaskBase

    ''' <summary>
    ''' Adds the link column directly on the calling thread. The value type is set through the index
    ''' that Columns.Add returns, so it applies to the column as it sits in the grid.
    ''' </summary>
    Private Sub AddLinkColumn(ByVal grid As DataGridView, ByVal columnName As String, ByVal headerText As String, ByVal valueType As Type)
        Dim linkColumn As New DataGridViewLinkColumn()
        linkColumn.Name = columnName
        linkColumn.HeaderText = headerText
        Dim columnIndex As Integer = grid.Columns.Add(linkColumn)
        grid.Columns(columnIndex).ValueType = valueType
    End Sub

    ''' <summary>
    ''' Adds either a fixed-size icon column or a text column. Both are inserted through
    ''' grid.Invoke, so this may be called from a worker thread while the column is still added on
    ''' the grid's UI thread.
    ''' </summary>
    Private Sub AddDataColumn(ByVal grid As DataGridView, ByVal columnName As String, ByVal headerText As String, ByVal valueType As Type, Optional ByVal isIconColumn As Boolean = False)
        If isIconColumn Then
            Dim imageColumn As New DataGridViewImageColumn()
            imageColumn.Name = columnName
            imageColumn.HeaderText = headerText
            ' The icon column is held at 70 pixels: auto-size is off and resizing is disabled
            ' below. Its cell values are drawn as Icon objects rather than Images.
            imageColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            imageColumn.Width = 70
            imageColumn.ValuesAreIcons = True
            ' A null NullValue makes empty icon cells draw nothing instead of the image column's
            ' default placeholder image.
            imageColumn.DefaultCellStyle.NullValue = Nothing
            imageColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            imageColumn.Resizable = DataGridViewTriState.False
            ' Control.Invoke returns the delegate's result as Object, here the new column index
            ' from Columns.Add, hence the CInt.
            Dim imageIndex As Integer = CInt(grid.Invoke(New AddColumnCallback(AddressOf grid.Columns.Add), New Object() {imageColumn}))
        Else
            Dim textColumn As New DataGridViewTextBoxColumn()
            textColumn.Name = columnName
            textColumn.DefaultCellStyle.NullValue = Nothing
            textColumn.HeaderText = headerText
            Dim textIndex As Integer = CInt(grid.Invoke(New AddColumnCallback(AddressOf grid.Columns.Add), New Object() {textColumn}))
            ' The text column's value type is set through the index returned by the marshalled
            ' Add.
            grid.Columns(textIndex).ValueType = valueType
        End If
    End Sub

    ''' <summary>
    ''' Handles the embedded browser's Navigating event. Paths matching one of three page pairs (a
    ''' plain page and its batches variant) are cancelled and replaced by a modal
    ''' MetadataBrowserForm; any other path navigates normally. Each branch builds fresh task
    ''' settings from the settings file under ActivityLogPath and loads them, so the viewer shows
    ''' the settings as read from that file.
    ''' </summary>
    Private Sub BtnMigration_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)
        Dim xsTempTaskSettings As TaskSettings = Nothing
        Try
            If e.Url.AbsolutePath = Strings2.MetadataMappingPage() OrElse e.Url.AbsolutePath = Strings2.BatchesMetadataMappingPage() Then
                ' Cancelled before any other work, so the browser stays on its current page even
                ' if loading the settings fails below.
                e.Cancel = True
                Using xsMetadataMapping As New MetadataBrowserForm
                xsTempTaskSettings = TaskSettings.NewInstance(TaskName, TaskType, ActivityLogPath & Strings2.SettingsFileName())
                xsTempTaskSettings.LoadSettings(True)
                xsMetadataMapping.Source = xsTempTaskSettings.GetLookup()
                xsMetadataMapping.HasTotalRowCount = True
                xsMetadataMapping.IsCompactView = True
                ' The owner window is read late-bound from the page view, using the property name
                ' that Strings2.WindowMemberName() supplies, so the dialog is modal to that
                ' window.
                xsMetadataMapping.ShowDialog(CType(CallByName(CType(PageControl, ActivityPage).View, Strings2.WindowMemberName(), CallType.Get), IWin32Window))
                End Using
            ElseIf e.Url.AbsolutePath = Strings2.MigrationMappingPage() OrElse e.Url.AbsolutePath = Strings2.BatchesMigrationMappingPage() Then
                e.Cancel = True
                Using xsMigrationMapping As New MetadataBrowserForm
                xsTempTaskSettings = TaskSettings.NewInstance(TaskName, TaskType, ActivityLogPath & Strings2.SettingsFileName())
                xsTempTaskSettings.LoadSettings(True)
                ' If the metadata file is missing, no viewer opens and only a warning naming the
                ' path is shown.
                If File.Exists(xsTempTaskSettings.Lookup.MetadataFile) Then
                    ' Points the lookup at the metadata file and sheet before handing it over.
                    ' Unlike the other branches, the Lookup object itself is passed rather than
                    ' GetLookup(), and the view is not compact.
                    xsTempTaskSettings.Lookup.FileName = xsTempTaskSettings.Lookup.MetadataFile
                    xsTempTaskSettings.Lookup.SheetName = xsTempTaskSettings.Lookup.MetadataSheet
                    xsMigrationMapping.Source = xsTempTaskSettings.Lookup
                    xsMigrationMapping.HasTotalRowCount = True
                    xsMigrationMapping.IsCompactView = False
                    xsMigrationMapping.ShowDialog(CType(CallByName(CType(PageControl, ActivityPage).View, Strings2.WindowMemberName(), CallType.Get), IWin32Window))
                Else
                    MessageBox.Show(String.Format(Strings2.FileNotFoundFormat(), xsTempTaskSettings.Lookup.MetadataFile), _
                                    Strings2.MetadataMessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                End Using

            ElseIf e.Url.AbsolutePath = Strings2.BatchUploadingPage() OrElse e.Url.AbsolutePath = Strings2.BatchesBatchUploadingPage() Then
                e.Cancel = True
                Using xsMigrationMapping As New MetadataBrowserForm
                xsTempTaskSettings = TaskSettings.NewInstance(TaskName, TaskType, ActivityLogPath & Strings2.SettingsFileName())
                xsTempTaskSettings.LoadSettings(True)
                ' This viewer is set to show every column of the batch file.
                xsMigrationMapping.ShowAllColumns = True
                If File.Exists(xsTempTaskSettings.BatchOptions.BatchFileName) Then
                    ' Redirects the lookup to the batch file and sheet, so GetLookup() below is
                    ' built from the batch data.
                    xsTempTaskSettings.Lookup.FileName = xsTempTaskSettings.BatchOptions.BatchFileName
                    xsTempTaskSettings.Lookup.SheetName = xsTempTaskSettings.BatchOptions.BatchSheetName
                    xsMigrationMapping.Source = xsTempTaskSettings.GetLookup()
                    xsMigrationMapping.HasTotalRowCount = True
                    xsMigrationMapping.IsCompactView = True
                    xsMigrationMapping.ShowDialog(CType(CallByName(CType(PageControl, ActivityPage).View, Strings2.WindowMemberName(), CallType.Get), IWin32Window))
                Else
                    MessageBox.Show(String.Format(Strings2.FileNotFoundFormat(), xsTempTaskSettings.BatchOptions.BatchFileName), _
                                   Strings2.LookupMessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                End Using

            End If
        Catch ex As Exception
            ' Failures are only logged and the user sees no message. If the path had already
            ' matched, the navigation stays cancelled.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.NavigationLogSource(), Strings2.NavigationLogMessage(), ex.Message)
        Finally
            xsTempTaskSettings = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds the report database at the path PropSQLConnection. The connection string is the
    ''' Strings2 prefix, then the path, then the suffix. One command connection runs the setup SQL,
    ''' while each writer opens its own connection from the same string. Tasks whose type contains
    ''' the online marker get two writers; all others get seven writers interleaved with three SQL
    ''' statements. Progress is reported as 0 at the start and 100 on success.
    ''' </summary>
    Private Sub InsertRecordForMigrationDB(ByVal PropSQLConnection As String)
        Dim command As OleDbCommand = Nothing
        Dim SQlConnection As OleDbConnection = Nothing
        Try
            ProgressReporter.ReportProgress(Strings2.CreatingDatabaseStatus(), 0)

            ' Starting without a file means rows from an earlier run at this path cannot remain.
            If File.Exists(PropSQLConnection) Then File.Delete(PropSQLConnection)

            Dim SQLConnectionString As StringBuilder = New StringBuilder(Strings2.JetConnectionPrefix())
            SQLConnectionString.Append(PropSQLConnection)
            SQLConnectionString.Append(Strings2.JetConnectionSuffix())
            SQlConnection = New OleDbConnection(SQLConnectionString.ToString)
            SQlConnection.Open()
            command = New OleDbCommand()
            command.Connection = SQlConnection
            ' This uses Contains, so any task type that includes the marker takes the short path;
            ' ExecuteApiQuery compares with = instead.
            If Not TaskType.Contains(Strings2.SharePointOnlineTaskType()) Then
                ' Runs before any writer is created, so its effects are in place when the first
                ' writer's OnPrepare fills its adapter.
                command.CommandText = Strings2.CreateBatchTableSql()
                command.ExecuteNonQuery()
                ' Each writer is created, passed to one report method, then disposed before the
                ' next, which releases its connection and DataSet. The order of these blocks is
                ' the order in which the tables are written.
                Dim LibraryDT As New LibraryDataTable(Me, SQLConnectionString.ToString)
                BuildSummaryRows(LibraryDT)
                LibraryDT.Dispose()

                ' BeforeLoadSql runs after the library table is written and before the batch
                ' library, list and page writers.
                command.CommandText = Strings2.BeforeLoadSql()
                command.ExecuteNonQuery()
                Dim CommonLibraryDT As New CommonBatchLibraryDataTable(Me, SQLConnectionString.ToString)
                BuildReport(CommonLibraryDT)
                CommonLibraryDT.Dispose()
                Dim ListDT As New ListPageWriter(Me, SQLConnectionString.ToString)
                LoadActivityRows(ListDT, True, True)
                ListDT.Dispose()
                ' The second and third list writers take explicit table names; the first uses the
                ' two-argument constructor.
                Dim SecondListDT As New ListPageWriter(Me, SQLConnectionString.ToString, Strings2.SecondListTableName())
                LoadAllActivityRows(SecondListDT)
                SecondListDT.Dispose()
                Dim ThirdListDT As New ListPageWriter(Me, SQLConnectionString.ToString, Strings2.ThirdListTableName())
                FillReport(ThirdListDT)
                ThirdListDT.Dispose()
                Dim PageDT As New PageWriter(Me, SQLConnectionString.ToString)
                PopulateReport(PageDT, True, True, True, True)
                PageDT.Dispose()

                ' AfterLoadSql runs after the page writer is disposed and before the last writer,
                ' which targets Strings2.BatchTableName() instead of the default batch library
                ' table.
                command.CommandText = Strings2.AfterLoadSql()
                command.ExecuteNonQuery()
                Dim BatchLibraryDT As New CommonBatchLibraryDataTable(Me, SQLConnectionString.ToString, Strings2.BatchTableName())
                BuildComparisonReport(BatchLibraryDT)
                BatchLibraryDT.Dispose()
            Else
                ' The short path fills its tables through two writers only, with no setup SQL.
                Dim SiteDT As New IPagedReportSink(Me, SQLConnectionString.ToString)
                FillReportWithOptions(SiteDT, True, True, True, True)
                SiteDT.Dispose()

                Dim WebDT As New PagedReportBuilder(Me, SQLConnectionString.ToString)
                FillReport(WebDT, True, True)
                WebDT.Dispose()
            End If
            ' Reached only if every step succeeded; on failure, progress is left where it was.
            ProgressReporter.ReportProgress(Strings2.CreatingDatabaseStatus(), 100)
        Catch ex As Exception
            ' Any exception aborts the remaining steps. It is logged with a label and the message,
            ' then shown over the progress reporter's owner window.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.ExceptionLogSource(), Strings2.CreateTablesLogMessage(), _
                        New Object() {Strings2.ExceptionMessageLabel(), ex.Message})
            MessageBox.Show(CType(ProgressReporter.GetOwnerWindow(), IWin32Window), ex.Message, Strings2.CannotCreateTablesCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on both success and failure; the connection is closed first if it is still
            ' open, then disposed.
            If command IsNot Nothing Then
                command.Dispose()
                command = Nothing
            End If
            If SQlConnection IsNot Nothing Then
                If SQlConnection.State <> ConnectionState.Closed Then
                    SQlConnection.Close()
                End If
                SQlConnection.Dispose()
                SQlConnection = Nothing
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Runs the single non-query statement PropAPIQuery on a fresh OleDb connection built from
    ''' PropSAPConnectionString. Returns True when ExecuteNonQuery completes without throwing.
    ''' Returns False after any exception, once it has been logged with the query text and shown to
    ''' the user.
    ''' </summary>
    Private Function ExecuteApiQuery(ByVal PropSAPConnectionString As String, ByVal PropAPIQuery As String) As Boolean
        Dim objCMd As OleDbCommand = Nothing
        Dim objCn As OleDbConnection = Nothing
        Dim blnResult As Boolean = True
        Try
            ProgressReporter.ReportProgress(Strings2.ExecutingQueriesStatus(), 0)
            objCn = New OleDbConnection(PropSAPConnectionString)
            objCn.Open()
            objCMd = New OleDbCommand()
            objCMd.Connection = objCn
            If TaskType = Strings2.SharePointOnlineTaskType() Then
                objCMd.CommandText = PropAPIQuery
                objCMd.ExecuteNonQuery()
            Else
                objCMd.CommandText = PropAPIQuery
                objCMd.ExecuteNonQuery()
            End If
            blnResult = True
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.ExceptionLogSource(), Strings2.ExecuteSqlLogMessage(), New Object() {PropAPIQuery, ex.Message})
            MessageBox.Show(CType(ProgressReporter.GetOwnerWindow(), IWin32Window), ex.Message, Strings2.CannotExecuteSqlCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            blnResult = False
        Finally
            If objCMd IsNot Nothing Then
                objCMd.Dispose()
                objCMd = Nothing
            End If
            If objCn IsNot Nothing Then
                If objCn.State <> ConnectionState.Closed Then
                    objCn.Close()
                End If
                objCn.Dispose()
                objCn = Nothing
            End If
        End Try
        ' Returned after the Finally block, so the connection is already closed and disposed when
        ' the caller sees the result.
        Return blnResult
    End Function

    ''' <summary>
    ''' Copies values into a new row by position and appends it in the Added state. Nothing reaches
    ''' the database until the owning writer's adapter Update runs. values must not have more
    ''' entries than the table has columns, or setting ItemArray throws.
    ''' </summary>
    Private Sub XPlicaAddRowToDataTable(ByVal table As DataTable, ByVal values As Object())
        Dim row As DataRow = table.NewRow()
        row.ItemArray = values
        table.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Opens the current row's file only when the last mouse press recorded by Grid_MouseDown was
    ''' the left button.
    ''' </summary>
    Private Sub FileGrid_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        If LeftMouseDown Then
            OpenCurrentRowFile(CType(sender, DataGridView))
        End If
    End Sub

    ''' <summary>
    ''' Same left-button gate, opening the path in the current cell instead.
    ''' </summary>
    Private Sub PathGrid_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        If LeftMouseDown Then
            OpenCurrentCellPath(CType(sender, DataGridView))
        End If
    End Sub

    ''' <summary>
    ''' Same left-button gate, routed through OpenSelectedCellPath.
    ''' </summary>
    Private Sub DetailGrid_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        If LeftMouseDown Then
            OpenSelectedCellPath(CType(sender, DataGridView))
        End If
    End Sub

    Private Sub FileGrid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Only a bare Enter opens the file. Marking the key handled stops the grid from also
        ' moving to the next row.
        If e.KeyCode = Keys.Return And Not e.Alt And Not e.Control And Not e.Shift Then
            OpenCurrentRowFile(CType(sender, DataGridView))
            e.Handled = True
        End If
    End Sub

    Private Sub Grid_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Records for the double-click handlers whether this press was the left button; any other
        ' button clears the flag.
        LeftMouseDown = (e.Button = MouseButtons.Left)
    End Sub

    Private Sub Grid_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
        Dim grid As DataGridView = CType(sender, DataGridView)
        ' Only icon cells get a tooltip, copied from the cell's Tag each time the cell is
        ' formatted for display.
        If e.Value IsNot Nothing AndAlso e.Value.GetType() Is GetType(Icon) Then
            grid.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = CStr(grid.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag)
        End If
    End Sub

    ''' <summary>
    ''' The row's Tag holds the index of the column that contains the file path, and rows with no
    ''' Tag are ignored. An existing file is opened with Process.Start, which hands it to its
    ''' associated program. A missing file produces an information message, and errors such as a
    ''' non-numeric Tag are only logged.
    ''' </summary>
    Private Sub OpenCurrentRowFile(ByVal grid As DataGridView)
        Dim currentRow As DataGridViewRow = Nothing
        Try
            currentRow = grid.CurrentRow
            If currentRow IsNot Nothing AndAlso currentRow.Tag IsNot Nothing Then
                Dim fileName As String = CStr(currentRow.Cells(CInt(currentRow.Tag)).Value)
                If File.Exists(fileName) Then
                    Process.Start(fileName)
                Else
                    MessageBox.Show(Strings2.FileNotFoundPrefix() & fileName & Strings2.NotFoundSuffix(), Strings2.ApplicationCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.OpenPathLogSource(), Strings2.OpenPathLogMessage(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Routes on the current cell's column: column 2 holds a folder, columns 3 and 4 a file, and
    ''' other columns do nothing. A file cell whose text starts with the information prefix is shown
    ''' as a message instead. For example, such text in column 4 that is not an existing file
    ''' displays the text itself rather than a not-found notice.
    ''' </summary>
    Private Sub OpenCurrentCellPath(ByVal grid As DataGridView)
        Try
            ' If there is no current cell this throws, and the catch below only logs it, so
            ' nothing is shown.
            Dim cellText As String = CStr(grid.CurrentCell.Value)
            If grid.CurrentCell.ColumnIndex = 2 Then
                If Directory.Exists(cellText) Then
                    Process.Start(cellText)
                Else
                    MessageBox.Show(Strings2.FolderNotFoundPrefix() & cellText & Strings2.NotFoundSuffix(), Strings2.ApplicationCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf grid.CurrentCell.ColumnIndex = 3 Or grid.CurrentCell.ColumnIndex = 4 Then
                If File.Exists(cellText) Then
                    Process.Start(cellText)
                ElseIf cellText.StartsWith(Strings2.InformationTextPrefix()) Then
                    MessageBox.Show(cellText, Strings2.ApplicationCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(Strings2.FileNotFoundPrefix() & cellText & Strings2.NotFoundSuffix(), Strings2.ApplicationCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.OpenPathLogSource(), Strings2.OpenPathLogMessage(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same column routing as OpenCurrentCellPath, reading the grid's current cell.
    ''' </summary>
    Private Sub OpenSelectedCellPath(ByVal grid As DataGridView)
        Try
            Dim cellText As String = CStr(grid.CurrentCell.Value)
            If grid.CurrentCell.ColumnIndex = 2 Then
                If Directory.Exists(cellText) Then
                    Process.Start(cellText)
                Else
                    MessageBox.Show(Strings2.FolderNotFoundPrefix() & cellText & Strings2.NotFoundSuffix(), Strings2.ApplicationCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf grid.CurrentCell.ColumnIndex = 3 Or grid.CurrentCell.ColumnIndex = 4 Then
                If File.Exists(cellText) Then
                    Process.Start(cellText)
                ElseIf cellText.StartsWith(Strings2.InformationTextPrefix()) Then
                    MessageBox.Show(cellText, Strings2.ApplicationCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(Strings2.FileNotFoundPrefix() & cellText & Strings2.NotFoundSuffix(), Strings2.ApplicationCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.OpenPathLogSource(), Strings2.OpenPathLogMessage(), ex.Message)
        End Try
    End Sub

End Class
End Namespace
