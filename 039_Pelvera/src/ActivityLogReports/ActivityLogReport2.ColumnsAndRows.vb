' Reads activity-log records from an OLE DB database into a ReportBuilder page by page. It also
' handles grid events that show or hide the path, group and order columns and re-sort the rows,
' for the permGridHost and effPermGridHost grids and their combo boxes. LoadReportRows runs a
' count query, opens a reader, then calls OnPrepare, then OnBeginPage, AddRow and OnEndPage for
' each page, and OnEnd last. The row and column helpers build rows on the calling thread and pass
' the add, insert and clear calls through the grid's Invoke.
Imports System.Text
Imports System.Data.OleDb
Imports GridHosting

Namespace ActivityLogReports
Partial Public Class ActivityLogReport2

    Inherits Contracts.ReportBase

    ''' <summary>
    ''' Fills the builder from the database in two stages. The first Try opens the connection, reads
    ''' the row count and opens a reader. The second Try pages the reader's rows into the builder. A
    ''' failure in the first stage is only logged, and hasRec stays False, so the second stage then
    ''' writes the single no-records row instead of data.
    ''' </summary>
    Private Sub LoadReportRows(ByVal operation As ReportBuilder)
        Dim cn As OleDbConnection
        Dim dr As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim total As Long = 0
        Dim cmdTotCount As OleDbCommand
        Dim objConnStr As StringBuilder
        Dim hasRec As Boolean = False
        Dim password As String = ResourceStrings.ReportStrings.DbPassword()
        Try
            ' The database file path is ActivityLogPath with the resource file name appended, and
            ' it is passed with the resource password to the shared connection-string builder.
            objConnStr = New StringBuilder(Contracts.ConnectionStringBuilder.Build((ActivityLogPath + ResourceStrings.ReportStrings.DbFileName()), password))
            cn = New OleDbConnection(objConnStr.ToString())
            cn.Open()
            total = 0
            cmdTotCount = New OleDbCommand()
            cmdTotCount.Connection = cn
            cmdTotCount.CommandText = ResourceStrings.ReportStrings.CountQuery()
            ' The count is read before the reader opens, because it decides whether paging runs at
            ' all and becomes the builder's TotalRowCount.
            total = Convert.ToInt64(cmdTotCount.ExecuteScalar())
            cmd = New OleDbCommand(ResourceStrings.ReportStrings.SelectQuery(), cn)
            dr = cmd.ExecuteReader()
            ' hasRec becomes True only after every opening step has succeeded; any earlier
            ' exception jumps to the Catch with hasRec still False.
            hasRec = True
        Catch ex As Exception
            ' The exception is logged and not rethrown, so the method carries on and reports no
            ' records instead of failing the caller.
            Logging.LogService.GetInstance().WriteToLog(ResourceStrings.ReportStrings.LogSource(), ResourceStrings.ReportStrings.LoadRowsContext(), New Object() {ResourceStrings.ReportStrings.OpenFailedText(), ex.Message})
        Finally
            ' Only the commands are released here. The connection and reader must stay open for
            ' the read loop below, and the outer Finally at the end of the method closes them.
            If Not cmdTotCount Is Nothing Then
                cmdTotCount.Dispose()
                cmdTotCount = Nothing
            End If
            If Not cmd Is Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try
        Dim pageIndex As Long = 0
        ' pagesize starts as the total only so the check below can test for a non-empty result;
        ' each page then replaces it with the builder's PageRowCount.
        Dim pagesize As Long = total
        Try
            ' TotalRowCount is set before OnPrepare so the builder has the count when it prepares;
            ' the paging loop below also tests this property.
            operation.TotalRowCount = total
            operation.OnPrepare()
            ReportHost.ShowProgress(True)
            ' The three conditions mean the open succeeded, the count is positive and a reader
            ' exists. If any fails, the Else branch writes the no-records row. With And, all three
            ' are evaluated, which does no harm here.
            If hasRec And pagesize > 0 And Not dr Is Nothing Then
                ' The loop condition only ends paging when TotalRowCount reaches zero or a failed
                ' or cancelled page clears hasRec; running out of rows ends just the inner loop.
                While operation.TotalRowCount > 0 And hasRec
                    Try
                        operation.OnBeginPage()
                        ' The row index restarts at zero and the page size is read again from the
                        ' builder at the start of every page.
                        pageIndex = 0
                        pagesize = operation.PageRowCount
                        ' AndAlso keeps dr.Read from running once the page is full, so no row is
                        ' read and then dropped between pages. For example, with PageRowCount 100
                        ' the 101st Read happens only on the next page.
                        While pageIndex < (pagesize) AndAlso dr.Read()
                            ' Each id stays 0 when its column is null or when its text does not
                            ' parse as a number.
                            Dim curAscId As Double = 0
                            Dim relAscId As Double = 0
                            If dr(ResourceStrings.ReportStrings.CurrentIdColumn()) IsNot DBNull.Value Then
                                Double.TryParse(CStr(dr(ResourceStrings.ReportStrings.CurrentIdColumn())), curAscId)
                            End If
                            If dr(ResourceStrings.ReportStrings.RelatedIdColumn()) IsNot DBNull.Value Then
                                Double.TryParse(CStr(dr(ResourceStrings.ReportStrings.RelatedIdColumn())), relAscId)
                            End If
                            ' Builds one row of eleven values, with each null field replaced by an
                            ' empty string. The current-id field is the exception: when null it
                            ' gets DefaultCurrentId. The order of the array is the order the
                            ' builder receives. IIf evaluates both branches, which is harmless
                            ' here because both only read the same field or a constant.
                            operation.AddRow(New Object() {IIf(dr(ResourceStrings.ReportStrings.GroupKeyColumn()) Is DBNull.Value, "", dr(ResourceStrings.ReportStrings.GroupKeyColumn())), IIf(dr(ResourceStrings.ReportStrings.PathColumn1()) Is DBNull.Value, "", dr(ResourceStrings.ReportStrings.PathColumn1())), IIf(dr(ResourceStrings.ReportStrings.PathColumn2()) Is DBNull.Value, "", dr(ResourceStrings.ReportStrings.PathColumn2())), IIf(dr(ResourceStrings.ReportStrings.DetailColumn()) Is DBNull.Value, "", dr(ResourceStrings.ReportStrings.DetailColumn())), IIf(dr(ResourceStrings.ReportStrings.PathColumn3()) Is DBNull.Value, "", dr(ResourceStrings.ReportStrings.PathColumn3())), IIf(dr(ResourceStrings.ReportStrings.PathColumn4()) Is DBNull.Value, "", dr(ResourceStrings.ReportStrings.PathColumn4())), IIf(dr(ResourceStrings.ReportStrings.CurrentIdColumn()) Is DBNull.Value, ResourceStrings.ReportStrings.DefaultCurrentId(), dr(ResourceStrings.ReportStrings.CurrentIdColumn())), IIf(dr(ResourceStrings.ReportStrings.RelatedIdColumn()) Is DBNull.Value, "", dr(ResourceStrings.ReportStrings.RelatedIdColumn())), IIf(dr(ResourceStrings.ReportStrings.InfoColumn1()) Is DBNull.Value, "", dr(ResourceStrings.ReportStrings.InfoColumn1())), IIf(dr(ResourceStrings.ReportStrings.InfoColumn2()) Is DBNull.Value, "", dr(ResourceStrings.ReportStrings.InfoColumn2())), IIf(dr(ResourceStrings.ReportStrings.InfoColumn3()) Is DBNull.Value, "", dr(ResourceStrings.ReportStrings.InfoColumn3()))}, False, False, False)
                            pageIndex = pageIndex + 1
                            ' Progress is the share of the current page filled so far. For
                            ' example, row 50 of a 200-row page gives CInt(50 / 200 * 100) = 25.
                            ' The page size is at least 1 whenever this runs, because the loop
                            ' condition requires pageIndex to be below it.
                            ReportHost.UpdateProgress(operation.ProcessText, CInt((pageIndex / pagesize) * 100))
                            ' Clearing hasRec stops the outer loop too; Exit While leaves the inner
                            ' page loop, and the Finally below still calls OnEndPage.
                            If ReportHost.IsCancelled() Then hasRec = False : Exit While
                        End While
                    Catch ex As Exception
                        ' Clearing hasRec after a read failure ends the outer page loop, so a
                        ' failing reader is not read again on the next page.
                        hasRec = False
                        Logging.LogService.GetInstance().WriteToLog(ResourceStrings.ReportStrings.LogSource(), ResourceStrings.ReportStrings.LoadRowsContext(), New Object() {ResourceStrings.ReportStrings.ReadFailedText(), ex.Message})
                        ' The error is also shown to the user in a box owned by the host window,
                        ' titled with the builder's process text.
                        MessageBox.Show(ReportHost.GetOwnerWindow(), ex.Message, operation.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Finally
                        operation.OnEndPage()
                    End Try
                End While
            Else
                ' Reached when the open failed, the count was zero or no reader was created: the
                ' report gets a single one-cell row carrying the no-records text.
                operation.AddRow(New Object() {ResourceStrings.ReportStrings.NoRecordsText()}, False, False, False)
            End If
            ' The completed status is set whenever the loading finishes without an exception
            ' escaping, including after a cancel or a page read failure.
            ReportHost.UpdateProgress(ResourceStrings.ReportStrings.CompletedText(), 100)
        Catch ex As Exception
            Logging.LogService.GetInstance().WriteToLog(ResourceStrings.ReportStrings.LogSource(), ResourceStrings.ReportStrings.LoadRowsContext(), New Object() {ResourceStrings.ReportStrings.ReadFailedText(), ex.Message})
        Finally
            ' OnEnd always runs, even after an exception, and runs before the reader and
            ' connection are released. The reader is closed before the connection, which is closed
            ' only if its state is not already Closed.
            operation.OnEnd()
            If Not dr Is Nothing Then
                If Not dr.IsClosed Then dr.Close()
                dr = Nothing
            End If
            If Not cn Is Nothing Then
                If cn.State <> ConnectionState.Closed Then
                    cn.Close()
                End If
                cn.Dispose()
                cn = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Shows the details panel exactly when the details check box is ticked.
    ''' </summary>
    Private Sub UpdateDetailsVisibility(ByVal sender As Object, ByVal e As EventArgs)
        If chkShowDetails.Checked Then
            pnlDetails.Visible = True
        Else
            pnlDetails.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Makes the four path columns of the permGridHost grid match the path check box. The steps are
    ''' skipped when the grid is missing or has no columns yet. Any exception, including a failed
    ''' cast of the hosted view, is logged and not rethrown.
    ''' </summary>
    Private Sub ApplyColumnVisibility(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Both casts are DirectCast, so a hosted control that is not a DataGridView throws and
            ' ends in the Catch below.
            Dim dgv = DirectCast(DirectCast(permGridHost, HostGridControl).ContentView, DataGridView)
            If dgv IsNot Nothing AndAlso dgv.Columns.Count > 0 Then
                dgv.Columns(ResourceStrings.ReportStrings.PathColumn1()).Visible = chkShowPermPaths.Checked
                dgv.Columns(ResourceStrings.ReportStrings.PathColumn2()).Visible = chkShowPermPaths.Checked
                dgv.Columns(ResourceStrings.ReportStrings.PathColumn3()).Visible = chkShowPermPaths.Checked
                dgv.Columns(ResourceStrings.ReportStrings.PathColumn4()).Visible = chkShowPermPaths.Checked
            End If
        Catch ex As Exception
            Logging.LogService.GetInstance().WriteToLog(ResourceStrings.ReportStrings.LogSource(), ResourceStrings.ReportStrings.ColumnToggleContext(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' For the permGridHost grid, combo index 0 hides all four path columns and any other index
    ''' shows them. The body is the same as ToggleStatusColumnsOnSelect, which exists as a separate
    ''' handler.
    ''' </summary>
    Private Sub ToggleStatusColumns(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim dgv As DataGridView = DirectCast(DirectCast(permGridHost, HostGridControl).ContentView, DataGridView)
            Dim showFull As Boolean = cmbPermView.SelectedIndex = 0
            If dgv IsNot Nothing AndAlso dgv.Columns.Count > 0 Then
                If showFull Then
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn1()).Visible = False
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn2()).Visible = False
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn3()).Visible = False
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn4()).Visible = False
                Else
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn1()).Visible = True
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn2()).Visible = True
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn3()).Visible = True
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn4()).Visible = True
                End If
            End If
        Catch ex As Exception
            Logging.LogService.GetInstance().WriteToLog(ResourceStrings.ReportStrings.LogSource(), ResourceStrings.ReportStrings.ColumnToggleContext(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same logic as ToggleStatusColumns: index 0 of cmbPermView hides the four path columns, any
    ''' other index shows them; errors are logged only.
    ''' </summary>
    Private Sub ToggleStatusColumnsOnSelect(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim dgv As DataGridView = DirectCast(DirectCast(permGridHost, HostGridControl).ContentView, DataGridView)
            Dim showFull As Boolean = cmbPermView.SelectedIndex = 0
            If dgv IsNot Nothing AndAlso dgv.Columns.Count > 0 Then
                If showFull Then
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn1()).Visible = False
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn2()).Visible = False
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn3()).Visible = False
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn4()).Visible = False
                Else
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn1()).Visible = True
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn2()).Visible = True
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn3()).Visible = True
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn4()).Visible = True
                End If
            End If
        Catch ex As Exception
            Logging.LogService.GetInstance().WriteToLog(ResourceStrings.ReportStrings.LogSource(), ResourceStrings.ReportStrings.ColumnToggleContext(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same as ToggleStatusColumns, but for the effPermGridHost grid and its cmbEffPermView combo:
    ''' index 0 hides the path columns and other indexes show them.
    ''' </summary>
    Private Sub ToggleSecondaryStatusColumns(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim dgv As DataGridView = DirectCast(DirectCast(effPermGridHost, HostGridControl).ContentView, DataGridView)
            Dim showFull As Boolean = cmbEffPermView.SelectedIndex = 0
            If dgv IsNot Nothing AndAlso dgv.Columns.Count > 0 Then
                If showFull Then
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn1()).Visible = False
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn2()).Visible = False
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn3()).Visible = False
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn4()).Visible = False
                Else
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn1()).Visible = True
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn2()).Visible = True
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn3()).Visible = True
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn4()).Visible = True
                End If
            End If
        Catch ex As Exception
            Logging.LogService.GetInstance().WriteToLog(ResourceStrings.ReportStrings.LogSource(), ResourceStrings.ReportStrings.ColumnToggleContext(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same body as ToggleSecondaryStatusColumns, for a second event on the effPermGridHost grid;
    ''' errors are logged with the column-toggle context.
    ''' </summary>
    Private Sub ToggleSecondaryStatusColumnsOnSelect(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim dgv As DataGridView = DirectCast(DirectCast(effPermGridHost, HostGridControl).ContentView, DataGridView)
            Dim showFull As Boolean = cmbEffPermView.SelectedIndex = 0
            If dgv IsNot Nothing AndAlso dgv.Columns.Count > 0 Then
                If showFull Then
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn1()).Visible = False
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn2()).Visible = False
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn3()).Visible = False
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn4()).Visible = False
                Else
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn1()).Visible = True
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn2()).Visible = True
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn3()).Visible = True
                    dgv.Columns(ResourceStrings.ReportStrings.PathColumn4()).Visible = True
                End If
            End If
        Catch ex As Exception
            Logging.LogService.GetInstance().WriteToLog(ResourceStrings.ReportStrings.LogSource(), ResourceStrings.ReportStrings.ColumnToggleContext(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the column layout and sort order of the permGridHost grid from two combos. Here the
    ''' path columns show only when cmbPermView is at index 1, unlike the toggle handlers above.
    ''' Group-by index 0 shows the group column, hides the order column and sorts ascending by the
    ''' group key. Any other index shows the order column and sorts by it.
    ''' </summary>
    Private Sub ApplySortAndVisibility(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim dgv As DataGridView = DirectCast(DirectCast(permGridHost, HostGridControl).ContentView, DataGridView)
            Dim groupby As Boolean = cmbPermGroupBy.SelectedIndex = 0
            Dim showFull = cmbPermView.SelectedIndex = 1
            If dgv IsNot Nothing AndAlso dgv.Columns.Count > 0 Then
                dgv.Columns(ResourceStrings.ReportStrings.PathColumn1()).Visible = showFull
                dgv.Columns(ResourceStrings.ReportStrings.PathColumn2()).Visible = showFull
                dgv.Columns(ResourceStrings.ReportStrings.PathColumn3()).Visible = showFull
                dgv.Columns(ResourceStrings.ReportStrings.PathColumn4()).Visible = showFull
                If groupby Then
                    dgv.Columns(ResourceStrings.ReportStrings.OrderColumn()).Visible = False
                    dgv.Columns(ResourceStrings.ReportStrings.GroupColumn()).Visible = True
                    ' Sorting by the group key ascending puts rows with the same key next to each
                    ' other.
                    dgv.Sort(dgv.Columns(ResourceStrings.ReportStrings.GroupKeyColumn()), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    dgv.Columns(ResourceStrings.ReportStrings.OrderColumn()).Visible = True
                    dgv.Columns(ResourceStrings.ReportStrings.GroupColumn()).Visible = False
                    dgv.Sort(dgv.Columns(ResourceStrings.ReportStrings.OrderColumn()), System.ComponentModel.ListSortDirection.Ascending)
                End If
            End If
        Catch ex As Exception
            Logging.LogService.GetInstance().WriteToLog(ResourceStrings.ReportStrings.LogSource(), ResourceStrings.ReportStrings.SortContext(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same layout and sort as ApplySortAndVisibility, with two differences: it guards on
    ''' ColumnCount instead of Columns.Count, and it logs any failure under the sort-by-count
    ''' context.
    ''' </summary>
    Private Sub ApplySortAndVisibilityByCount(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim dgv As DataGridView = DirectCast(DirectCast(permGridHost, HostGridControl).ContentView, DataGridView)
            Dim groupby As Boolean = cmbPermGroupBy.SelectedIndex = 0
            Dim showFull As Boolean = cmbPermView.SelectedIndex = 1
            If dgv IsNot Nothing AndAlso dgv.ColumnCount > 0 Then
                dgv.Columns(ResourceStrings.ReportStrings.PathColumn1()).Visible = showFull
                dgv.Columns(ResourceStrings.ReportStrings.PathColumn2()).Visible = showFull
                dgv.Columns(ResourceStrings.ReportStrings.PathColumn3()).Visible = showFull
                dgv.Columns(ResourceStrings.ReportStrings.PathColumn4()).Visible = showFull
                If groupby Then
                    dgv.Columns(ResourceStrings.ReportStrings.OrderColumn()).Visible = False
                    dgv.Columns(ResourceStrings.ReportStrings.GroupColumn()).Visible = True
                    dgv.Sort(dgv.Columns(ResourceStrings.ReportStrings.GroupKeyColumn()), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    dgv.Columns(ResourceStrings.ReportStrings.OrderColumn()).Visible = True
                    dgv.Columns(ResourceStrings.ReportStrings.GroupColumn()).Visible = False
                    dgv.Sort(dgv.Columns(ResourceStrings.ReportStrings.OrderColumn()), System.ComponentModel.ListSortDirection.Ascending)
                End If
            End If
        Catch ex As Exception
            Logging.LogService.GetInstance().WriteToLog(ResourceStrings.ReportStrings.LogSource(), ResourceStrings.ReportStrings.SortByCountContext(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' For the effPermGridHost grid, only the group and order columns and the sort change; the path
    ''' columns keep their current visibility. Group-by index 0 sorts ascending by the group key,
    ''' and any other index sorts ascending by the order column.
    ''' </summary>
    Private Sub ApplySortByGroup(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim dgv As DataGridView = DirectCast(DirectCast(effPermGridHost, HostGridControl).ContentView, DataGridView)
            Dim groupBy = cmbEffPermGroupBy.SelectedIndex = 0
            If dgv IsNot Nothing AndAlso dgv.Columns.Count > 0 Then
                If groupBy Then
                    dgv.Columns(ResourceStrings.ReportStrings.OrderColumn()).Visible = False
                    dgv.Columns(ResourceStrings.ReportStrings.GroupColumn()).Visible = True
                    dgv.Sort(dgv.Columns(ResourceStrings.ReportStrings.GroupKeyColumn()), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    dgv.Columns(ResourceStrings.ReportStrings.OrderColumn()).Visible = True
                    dgv.Columns(ResourceStrings.ReportStrings.GroupColumn()).Visible = False
                    dgv.Sort(dgv.Columns(ResourceStrings.ReportStrings.OrderColumn()), System.ComponentModel.ListSortDirection.Ascending)
                End If
            End If
        Catch ex As Exception
            Logging.LogService.GetInstance().WriteToLog(ResourceStrings.ReportStrings.LogSource(), ResourceStrings.ReportStrings.GroupSortContext(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the effPermGridHost grid in a GridWriter with the effective-permissions title. It then
    ''' passes that writer and the two option check box states, in that order, to
    ''' FillFilteredReport.
    ''' </summary>
    Private Sub ExportPrimaryGrid(ByVal sender As Object, ByVal e As EventArgs)
        Dim beginOper As New GridWriter(Me, DirectCast(DirectCast(effPermGridHost, HostGridControl).ContentView, DataGridView), ResourceStrings.ReportStrings.EffPermTitle())
        FillFilteredReport(beginOper, chkEffPermOption1.Checked, chkEffPermOption2.Checked)
    End Sub
    ''' <summary>
    ''' Wraps the permGridHost grid in a GridWriter with the permissions title. It then passes the
    ''' writer and the four option check box states, in order, to FillReport.
    ''' </summary>
    Private Sub ExportSecondaryGrid(ByVal sender As Object, ByVal e As EventArgs)
        Dim beginOper As New GridWriter(Me, DirectCast(DirectCast(permGridHost, HostGridControl).ContentView, DataGridView), ResourceStrings.ReportStrings.PermTitle())
        FillReport(beginOper, chkPermOption1.Checked, chkPermOption2.Checked, chkPermOption3.Checked, chkPermOption4.Checked)
    End Sub

    ''' <summary>
    ''' Builds the row on the calling thread, using the grid's columns as cell templates, and only
    ''' the final Rows.Add goes through Invoke. Bold derives from the grid's default cell font. The
    ''' first cell's alignment overrides the row alignment, so a caller can align a label cell apart
    ''' from the rest of the row. Highlighted rows get red text.
    ''' </summary>
    Private Sub AddBoldRowSafe(ByVal dgv As DataGridView, ByVal values As Object(), Optional ByVal bold As Boolean = False, Optional ByVal highlight As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal firstCellAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)
        Dim row As New DataGridViewRow()
        row.CreateCells(dgv, values)
        If bold Then
            row.DefaultCellStyle.Font = New Font(dgv.DefaultCellStyle.Font, FontStyle.Bold)
        End If
        row.DefaultCellStyle.Alignment = alignment
        row.Cells(0).Style.Alignment = firstCellAlignment
        If highlight Then
            row.DefaultCellStyle.ForeColor = Color.Red
        End If
        ' Invoke runs the add on the grid's own thread and waits for it to finish before this
        ' method returns.
        dgv.Invoke(New AddRowDelegate(AddressOf dgv.Rows.Add), New Object() {row})
    End Sub

    ''' <summary>
    ''' Stores columnIndex in the row's Tag whether or not the row is highlighted. When highlight is
    ''' True, only that cell is underlined and coloured blue, so columnIndex must then be a valid
    ''' cell index for the values given.
    ''' </summary>
    Private Sub AddHighlightedRowSafe(ByVal dgv As DataGridView, ByVal values As Object(), ByVal highlight As Boolean, ByVal columnIndex As Integer)
        Dim row As New DataGridViewRow()
        row.CreateCells(dgv, values)
        row.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
        row.Tag = columnIndex
        If highlight Then
            row.Cells(columnIndex).Style.Font = New Font(dgv.DefaultCellStyle.Font, FontStyle.Underline)
            row.Cells(columnIndex).Style.ForeColor = Color.Blue
        End If
        dgv.Invoke(New AddRowDelegate(AddressOf dgv.Rows.Add), New Object() {row})
    End Sub

    ''' <summary>
    ''' Inserts a prepared row at the given position, or appends it when the position is at or past
    ''' the end. For example, with 3 rows, index 0 puts the row on top and index 5 appends it. The
    ''' default index 0 places new rows first.
    ''' </summary>
    Private Sub InsertRowSafe(ByVal dgv As DataGridView, ByVal values As Object(), Optional ByVal index As Integer = 0, Optional ByVal bold As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)
        Dim row As New DataGridViewRow()
        row.CreateCells(dgv, values)
        If bold Then
            row.DefaultCellStyle.Font = New Font(dgv.DefaultCellStyle.Font, FontStyle.Bold)
        End If
        row.DefaultCellStyle.Alignment = alignment
        If index < dgv.Rows.Count Then
            dgv.Invoke(New InsertRowDelegate(AddressOf dgv.Rows.Insert), New Object() {index, row})
        Else
            dgv.Invoke(New AddRowDelegate(AddressOf dgv.Rows.Add), New Object() {row})
        End If
    End Sub

    ''' <summary>
    ''' Clears every row through Invoke, so the clear happens on the grid's thread before this
    ''' method returns.
    ''' </summary>
    Private Sub ClearRowsSafe(ByVal dgv As DataGridView)
        dgv.Invoke(New ClearRowsDelegate(AddressOf dgv.Rows.Clear))
    End Sub

    ''' <summary>
    ''' Setting Fill lays the columns out across the grid's width. Switching straight back to None
    ''' keeps those widths as a starting point but stops tying them to the grid's width.
    ''' AdjustColumnWidths then works from that layout.
    ''' </summary>
    Private Sub ResetColumnSizing(ByVal dgv As DataGridView)
        dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        Contracts.ComInterop.AdjustColumnWidths(dgv)
    End Sub

    ''' <summary>
    ''' Adds a link-style column on the calling thread, without Invoke, and sets the value type
    ''' through the index that Columns.Add returns.
    ''' </summary>
    Private Sub AddLinkColumn(ByVal dgv As DataGridView, ByVal columnName As String, ByVal headerText As String, ByVal valueType As Type)
        Dim col As New DataGridViewLinkColumn()
        col.Name = columnName
        col.HeaderText = headerText
        Dim index As Integer = dgv.Columns.Add(col)
        dgv.Columns(index).ValueType = valueType
    End Sub

    ''' <summary>
    ''' The add runs through Invoke, and its boxed return value is the new column's index, converted
    ''' with CInt. The value type is then set on that column from the calling thread.
    ''' </summary>
    Private Sub AddColumnSafe(ByVal dgv As DataGridView, ByVal columnName As String, ByVal headerText As String, ByVal valueType As Type)
        Dim index As Integer
        index = CInt(dgv.Invoke(New AddColumnDelegate(AddressOf dgv.Columns.Add), New Object() {columnName, headerText}))
        dgv.Columns(index).ValueType = valueType
    End Sub
End Class
End Namespace
